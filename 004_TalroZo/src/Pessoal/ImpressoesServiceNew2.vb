Imports InovarDal
Imports InovarDal.DALPESSOAL
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOsPESSOAL

Namespace Pessoal
''' <summary>The payroll prints' newer pieces: the payslip's IRS lines, back-pay notes, holidays marked, and the manual sheets' map.</summary>
Public Class ImpressoesServiceNew2

    ''' <summary>
    ''' From the November 2024 IRS rules the IRS withheld on back pay ('IRS_Retro' rows: Pk_Vencimento, Valor) is
    ''' shown within the payslip's IRS line: each retro value is added to the IRS line of its payslip in the
    ''' deductions table; a payslip without an IRS line gets the retro row as its own line when
    ''' AcrescentaSemLinhaIRS; LinhasSeparadas keeps every retro row as a line of its own instead.
    ''' </summary>
    Public Sub CheckReciboVencimentoDescontosIRS(ByVal Ano As Integer, ByVal Descontos As DataTable, ByVal IRSRetro As DataTable, ByVal AcrescentaSemLinhaIRS As Boolean, ByVal LinhasSeparadas As Boolean)
        If Descontos Is Nothing OrElse IRSRetro Is Nothing Then Exit Sub
        Dim ColPK As String = Vencimento.Columns.Pk_Vencimento
        For Each R As DataRow In IRSRetro.Rows
            Dim PK As Integer = R.Try(ColPK, 0)
            Dim Valor As Double = R.Try(Of Double)("Valor", 0)
            If Valor = 0 Then Continue For
            Dim LinhaIRS As DataRow = Nothing
            If Not LinhasSeparadas Then
                LinhaIRS = Descontos.Rows.Cast(Of DataRow).FirstOrDefault(Function(d) d.RowState <> DataRowState.Deleted AndAlso d.Try(ColPK, 0) = PK AndAlso
                                                                             Trim(d.Try("Desconto", "")).ToUpperInvariant() = "IRS")
            End If
            If LinhaIRS IsNot Nothing Then
                LinhaIRS("Valor") = GLOBAL_.UtilService.Arredonda(LinhaIRS.Try(Of Double)("Valor", 0) + Valor, 2)
            ElseIf AcrescentaSemLinhaIRS OrElse LinhasSeparadas Then
                Dim N As DataRow = Descontos.NewRow()
                For Each C As DataColumn In Descontos.Columns
                    If IRSRetro.Columns.Contains(C.ColumnName) AndAlso Not IsDBNull(R(C.ColumnName)) Then
                        Try
                            N(C.ColumnName) = R(C.ColumnName)
                        Catch ex As ArgumentException
                            ' A column of another type in the deductions table keeps its default.
                        End Try
                    End If
                Next
                If Descontos.Columns.Contains("Desconto") AndAlso Not LinhasSeparadas Then N("Desconto") = "IRS"
                Descontos.Rows.Add(N)
            End If
        Next
    End Sub

    ''' <summary>
    ''' The note a payslip's IRS allowance line gets when the payslip pays back pay for a change of pay position
    ''' (VencimentosBaseRetroAltPosRemun): the months it refers to; "" when none.
    ''' </summary>
    Public Function CheckReciboVencimentoRetroativosAltPosRemun(ByVal PKVencimento As Integer, ByVal Ano As Integer, ByVal Mes As Integer) As String
        Dim RA As String = Tables.VencimentosBaseRetroAltPosRemun, VB As String = Tables.VencimentosBase
        Dim T As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal,
                                   "SELECT DISTINCT " & RA & "." & VencimentosBaseRetroAltPosRemun.Columns.AnoDoRetroativo & " AS A, " & RA & "." & VencimentosBaseRetroAltPosRemun.Columns.MesDoRetroativo & " AS M FROM " & RA &
                                   " INNER JOIN " & VB & " ON " & VB & "." & VencimentosBase.Columns.Pk_VencimentoBase & " = " & RA & "." & VencimentosBaseRetroAltPosRemun.Columns.Fk_VencimentoBase &
                                   " WHERE (" & VB & "." & VencimentosBase.Columns.Fk_Vencimento & " = @PK) AND (" & RA & "." & VencimentosBaseRetroAltPosRemun.Columns.DeletedOn & " IS NULL) ORDER BY A, M",
                                   SQL.Parameter("PK", PKVencimento))
        If T.Rows.Count = 0 Then Return ""
        Return " (retroativos de alteração de posicionamento remuneratório: " & String.Join(", ", T.Rows.Cast(Of DataRow).Select(Function(r) r.Try("M", 0).ToString("00") & "/" & r.Try("A", 0))) & ")"
    End Function

    ''' <summary>
    ''' Writes into the holidays map's rows (column FeriasMarcadas, added when missing) the days of holiday (absence
    ''' type 45) the person has marked in the year, leaving out weekends and the year's holidays given.
    ''' </summary>
    Public Sub GetFeriasMarcadas_P085(ByVal Mapa As DataTable, ByVal FKPessoal As Integer, ByVal AnoCivil As Integer, ByVal Feriados As List(Of DTOFeriado))
        If Mapa Is Nothing Then Exit Sub
        Dim T As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal,
                                   "SELECT " & FaltasFuncionario.Columns.Data_Falta & " AS D FROM " & Tables.FaltasFuncionario & " WHERE (" & FaltasFuncionario.Columns.Id_Funcionario & " = @FKPessoal) AND (" &
                                   FaltasFuncionario.Columns.Id_Falta & " = 45) AND (YEAR(" & FaltasFuncionario.Columns.Data_Falta & ") = @Ano) ORDER BY " & FaltasFuncionario.Columns.Data_Falta,
                                   SQL.Parameter("FKPessoal", FKPessoal), SQL.Parameter("Ano", AnoCivil))
        Dim DiasFeriado As New HashSet(Of Date)(If(Feriados, New List(Of DTOFeriado)).Select(Function(f) f._DataFeriadoDate.Date))
        Dim Dias = T.Rows.Cast(Of DataRow).Where(Function(r) Not IsDBNull(r("D"))).Select(Function(r) CDate(r("D")).Date) _
                    .Where(Function(d) d.DayOfWeek <> DayOfWeek.Saturday AndAlso d.DayOfWeek <> DayOfWeek.Sunday AndAlso Not DiasFeriado.Contains(d)).Distinct()
        If Not Mapa.Columns.Contains("FeriasMarcadas") Then Mapa.Columns.Add("FeriasMarcadas", GetType(String))
        Dim Texto As String = String.Join(", ", Dias.Select(Function(d) d.ToString("dd-MM")))
        For Each R As DataRow In Mapa.Rows
            If Not Mapa.Columns.Contains("PKPessoal") OrElse R.Try("PKPessoal", 0) = FKPessoal OrElse R.Try("PKPessoal", 0) = 0 Then R("FeriasMarcadas") = Texto
        Next
    End Sub

    ''' <summary>
    ''' The map of a manual pay sheet: the payslips of the sheet's month, funding source and bond (the bond it is
    ''' named after; all when it names none), one row per payslip with the Mapa 026 columns.
    ''' </summary>
    Public Function ImprimirMapa026_FM(ByVal PKFolhaVencDescricao As Integer) As DataTable
        Dim dt As New DataTable
        For Each C In {"Numero", "NIF", "Nome"}
            dt.Columns.Add(C, GetType(String))
        Next
        dt.Columns.Add("ValorBruto", GetType(Double))
        dt.Columns.Add("TotalDescontos", GetType(Double))
        dt.Columns.Add("ValorLiquido", GetType(Double))
        dt.Columns.Add("Actividade", GetType(Integer))
        For Each C In {"Grupo", "Indice", "Tipo", "Observacoes"}
            dt.Columns.Add(C, GetType(String))
        Next
        Dim D As New FolhasVencimentosDescricao(PKFolhaVencDescricao)
        If D.IsNew Then Return dt
        Dim F As New FolhasVencimento(D.Fk_FolhaVencimentos)
        Dim IDVinculo As Integer = (New UtilVencimentosFolhas).GetPKVinculoPelaDescricaoFolha(D.Descricao)
        Dim V As String = Tables.Vencimento, P As String = Tables.Pessoal
        Dim S As String = "SELECT " & P & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Numproc & " AS Numproc, " & P & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Cf & " AS CF, " & V & "." & Vencimento.Columns.Nome & " AS Nome, " &
                          V & "." & Vencimento.Columns.TotalAbonos & " AS Bruto, " & V & "." & Vencimento.Columns.TotalDescontos & " AS Descontos, " & V & "." & Vencimento.Columns.TotalReceber & " AS Liquido, " &
                          V & "." & Vencimento.Columns.Actividade & " AS Actividade, " & P & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Gr & " AS Grupo, " & V & "." & Vencimento.Columns.Indice & " AS Indice, " &
                          P & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Docente & " AS Docente, " & V & "." & Vencimento.Columns.Observacoes & " AS Observacoes FROM " & V &
                          " INNER JOIN " & P & " ON " & P & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Pk_Pessoal & " = " & V & "." & Vencimento.Columns.Fk_Pessoal &
                          " WHERE (" & V & "." & Vencimento.Columns.Fk_Escola & " = @IDEscola) AND (" & V & "." & Vencimento.Columns.Ano & " = @Ano) AND (" & V & "." & Vencimento.Columns.Mes & " = @Mes) AND (" &
                          V & "." & Vencimento.Columns.FonteFinanciamento & " = @FF) AND (@IDVinculo = 0 OR " & V & "." & Vencimento.Columns.Fk_Vinculo & " = @IDVinculo) ORDER BY " & V & "." & Vencimento.Columns.Nome
        Dim T As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, S, SQL.Parameter("IDEscola", F.Fk_Escola), SQL.Parameter("Ano", F.Ano), SQL.Parameter("Mes", F.Mes),
                                   SQL.Parameter("FF", CInt(Val(F.FonteFinanciamento))), SQL.Parameter("IDVinculo", IDVinculo))
        For Each R As DataRow In T.Rows
            dt.Rows.Add(CStr(R.Try("Numproc", 0)), CStr(R.Try(Of Double)("CF", 0)), R.Try("Nome", ""), R.Try(Of Double)("Bruto", 0), R.Try(Of Double)("Descontos", 0), R.Try(Of Double)("Liquido", 0),
                        R.Try("Actividade", 0), R.Try("Grupo", ""), CStr(R.Try(Of Double)("Indice", 0)), If(Trim(R.Try("Docente", "")) = "S", "Pessoal Docente", "Pessoal Não Docente"), R.Try("Observacoes", ""))
        Next
        Return dt
    End Function

End Class
End Namespace
