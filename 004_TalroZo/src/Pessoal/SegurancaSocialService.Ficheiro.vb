Imports InovarDal
Imports InovarDal.DALPESSOAL
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOs

Namespace Pessoal
''' <summary>
''' The Social Security file's lines (one per Social Security line of the month's payslips) and the
''' employer's totals by rate and funding source that the payroll sheets are checked against.
''' </summary>
Partial Public Class SegurancaSocialService

    ''' <summary>
    ''' The school's Social Security file of the month: the stored one, or (month not closed) one made now
    ''' from the payslips and stored; its lines always worked out from the payslips.
    ''' </summary>
    Public Function DaFicheiroSS(ByVal IDEscola As Integer, ByVal Ano As Integer, ByVal Mes As Integer, ByVal MesBloqueado As Boolean, ByVal TratarDiasHorarioIncompleto As Boolean,
                                 ByVal LogUtilizadorIP As String, ByVal Angola As Boolean) As DTOFicheiroSS
        Dim Linhas As List(Of DTOLinhaFicheiroSS) = CalculaValoresFicheiroSS(IDEscola, Ano, Mes, TratarDiasHorarioIncompleto, Angola)
        Dim ID As Integer = DaIDFicheiroSS(IDEscola, Ano, Mes)
        If ID = 0 AndAlso Not MesBloqueado AndAlso Linhas.Count > 0 Then ID = GravaFicheiroSS(0, IDEscola, Ano, Mes, Linhas, LogUtilizadorIP)
        Linhas.ForEach(Sub(l) l.FK_FicheiroSS = ID)
        Return New DTOFicheiroSS With {.PK_FicheiroSS = ID, .FK_Escola = IDEscola, .Ano_Ficheiro = Ano, .Mes_Ficheiro = Mes, .FicheiroSS_Valores = Linhas}
    End Function

    ''' <summary>
    ''' One line per Social Security line of the month's payslips: the person, reference month, nature of
    ''' the pay (its code), days, the pay in the column of the payslip's funding source (111, 123, 242) and
    ''' in the total, the worker's and the employer's rates. TratarDiasHorarioIncompleto: a part-time
    ''' payslip declares its days in proportion to its weekly hours (30 days for full time).
    ''' </summary>
    Public Function CalculaValoresFicheiroSS(ByVal IDEscola As Integer, ByVal Ano As Integer, ByVal Mes As Integer, ByVal TratarDiasHorarioIncompleto As Boolean, ByVal Angola As Boolean) As List(Of DTOLinhaFicheiroSS)
        Dim V As String = Tables.Vencimento, P As String = Tables.Pessoal, SS As String = Tables.VencimentosDescontosSegSocial
        Dim S As String = "SELECT " & V & "." & Vencimento.Columns.Pk_Vencimento & " AS FK_Vencimento, " & V & "." & Vencimento.Columns.Fk_Pessoal & " AS FK_Pessoal, " & V & "." & Vencimento.Columns.FonteFinanciamento & " AS FF, " &
                          V & "." & Vencimento.Columns.TaxaEntidadeSS & " AS TaxaEntidade, " & V & "." & Vencimento.Columns.HorarioSemanal & " AS Horario, " & V & "." & Vencimento.Columns.HorarioCompleto & " AS HorarioCompleto, " &
                          P & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Numproc & " AS Numproc, " & P & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Nome & " AS Nome, " & P & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Data_Nas & " AS DataNascimento, " &
                          SS & "." & VencimentosDescontosSegSocial.Columns.AnoMesReferencia & " AS AnoMes, " & SS & "." & VencimentosDescontosSegSocial.Columns.TipoRemuneracao & " AS Tipo, " &
                          SS & "." & VencimentosDescontosSegSocial.Columns.NumeroDias & " AS Dias, " & SS & "." & VencimentosDescontosSegSocial.Columns.ValorAbono & " AS Valor, " &
                          SS & "." & VencimentosDescontosSegSocial.Columns.SinalRemun & " AS Sinal, " & SS & "." & VencimentosDescontosSegSocial.Columns.TaxaAplicada & " AS Taxa" &
                          " FROM " & V & " INNER JOIN " & SS & " ON " & SS & "." & VencimentosDescontosSegSocial.Columns.Fk_Vencimento & " = " & V & "." & Vencimento.Columns.Pk_Vencimento &
                          " INNER JOIN " & P & " ON " & P & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Pk_Pessoal & " = " & V & "." & Vencimento.Columns.Fk_Pessoal &
                          " WHERE (" & V & "." & Vencimento.Columns.Fk_Escola & " = @IDEscola) AND (" & V & "." & Vencimento.Columns.Ano & " = @Ano) AND (" & V & "." & Vencimento.Columns.Mes & " = @Mes) ORDER BY Nome"
        Dim T As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, S, SQL.Parameter("IDEscola", IDEscola), SQL.Parameter("Ano", Ano), SQL.Parameter("Mes", Mes))
        Dim FF111 As Integer = GLOBAL_.FFService.GetFF_111(Ano), FF123 As Integer = GLOBAL_.FFService.GetFF_123(Ano, Mes)
        Dim Lista As New List(Of DTOLinhaFicheiroSS)
        For Each R As DataRow In T.Rows
            Dim FF As Integer = R.Try("FF", 0)
            Dim Valor As Double = R.Try(Of Double)("Valor", 0)
            Dim Dias As Double = R.Try(Of Double)("Dias", 0)
            If TratarDiasHorarioIncompleto AndAlso R.Try(Of Double)("HorarioCompleto", 0) > 0 AndAlso R.Try(Of Double)("Horario", 0) < R.Try(Of Double)("HorarioCompleto", 0) Then
                Dias = Math.Round(Dias * R.Try(Of Double)("Horario", 0) / R.Try(Of Double)("HorarioCompleto", 0))
            End If
            Dim TaxaEnt As Double = R.Try(Of Double)("TaxaEntidade", 0)
            If TaxaEnt <= 1 Then TaxaEnt *= 100
            Dim Tipo As String = R.Try(Of String)("Tipo", "")
            If Tipo = "" OrElse Tipo = "0" Then Tipo = "P"
            Dim Sinal As String = R.Try(Of String)("Sinal", "+")
            If Sinal = "" Then Sinal = "+"
            Lista.Add(New DTOLinhaFicheiroSS(0, 0, R.Try("FK_Vencimento", 0), R.Try("FK_Pessoal", 0), R.Try("Numproc", 0), R.Try("Nome", ""), DataNascimentoFicheiroSS(R),
                                             DescontosService.DaNumeroDescontoPessoal(R.Try("FK_Pessoal", 0), DTOVencimentoDesconto.eTipoDesconto.SeguracaSocial),
                                             R.Try(Of String)("AnoMes", ""), Tipo, Tipo, Sinal, Dias, CStr(FF),
                                             If(FF = FF111, Valor, 0), If(FF = FF123 AndAlso FF <> FF111, Valor, 0), If(FF <> FF111 AndAlso FF <> FF123, Valor, 0), Valor,
                                             R.Try(Of Double)("Taxa", 0), TaxaEnt, False, False))
        Next
        Return Lista
    End Function

    ''' <summary>
    ''' A line's birth date as the file's writer reads it into the record's yyyyMMdd (dd-MM-yyyy, 1 January
    ''' 1900 when the record holds none, as the insurance file's lines give it).
    ''' </summary>
    Friend Shared Function DataNascimentoFicheiroSS(ByVal R As DataRow) As String
        Return Extensions.Dates.To_ddmmyyyy_ZeroPadded(R.Try("DataNascimento", New DateTime(1900, 1, 1)))
    End Function

    ''' <summary>Stores the file's header and a line per person; returns the header's key.</summary>
    Public Function GravaFicheiroSS(ByVal PKFicheiroSS As Integer, ByVal IDEscola As Integer, ByVal Ano As Integer, ByVal Mes As Integer, ByVal Linhas As List(Of DTOLinhaFicheiroSS), ByVal LogUtilizadorIP As String) As Integer
        Dim F As New Ficheiross(PKFicheiroSS)
        F.Fk_Escola = IDEscola
        F.Ano = Ano
        F.Mes = Mes
        F.Save(LogUtilizadorIP)
        For Each L As DTOLinhaFicheiroSS In Linhas
            Dim V As New FicheiroSSValore(L.PK_LinhaFicheiroSS)
            V.Fk_FicheiroSS = F.Pk_FicheiroSS
            V.Fk_Pessoal = L.FK_Pessoal
            V.Save(LogUtilizadorIP)
        Next
        Return F.Pk_FicheiroSS
    End Function

    ''' <summary>
    ''' The file's pay grouped for the rates' grid: items 0, 1 and 2 hold, under the code of the funding
    ''' source 111, 123 and 242, the employer's total of that source; item 3 holds, under each employer rate
    ''' (GetValorTaxaDoubleGridTaxasSS reads it back), the signed pay of the lines of source FF (0: all).
    ''' </summary>
    Public Function GetDicionariosValoresGridTaxasSS_Ficheiro(ByVal Ano As Integer, ByVal Mes As Integer, ByVal Linhas As List(Of DTOLinhaFicheiroSS), ByVal FF As Integer) As List(Of Dictionary(Of String, List(Of Double)))
        Dim Sinal = Function(l As DTOLinhaFicheiroSS) If(l.Sinal_Remuneracao = "-", -1.0, 1.0)
        Dim Fontes As New List(Of Tuple(Of Integer, Func(Of DTOLinhaFicheiroSS, Double))) From {
            Tuple.Create(Of Integer, Func(Of DTOLinhaFicheiroSS, Double))(GLOBAL_.FFService.GetFF_111(Ano), Function(l) l.Remuneracao_111),
            Tuple.Create(Of Integer, Func(Of DTOLinhaFicheiroSS, Double))(GLOBAL_.FFService.GetFF_123(Ano, Mes), Function(l) l.Remuneracao_123),
            Tuple.Create(Of Integer, Func(Of DTOLinhaFicheiroSS, Double))(UtilVencimentosService.GetFF242(Ano), Function(l) l.Remuneracao_242)}
        Dim Res As New List(Of Dictionary(Of String, List(Of Double)))
        For Each F In Fontes
            Dim Total As Double = GLOBAL_.UtilService.Arredonda(Linhas.Sum(Function(l) Sinal(l) * F.Item2(l) * l.Taxa_Entidade / 100), 2)
            Res.Add(New Dictionary(Of String, List(Of Double)) From {{CStr(F.Item1), New List(Of Double) From {Total}}})
        Next
        Dim PorTaxa As New Dictionary(Of String, List(Of Double))
        For Each L As DTOLinhaFicheiroSS In Linhas.Where(Function(x) FF = 0 OrElse x.Fonte_Financiamento = CStr(FF))
            Dim Chave As String = L.Taxa_Entidade.ToString(Globalization.CultureInfo.InvariantCulture)
            If Not PorTaxa.ContainsKey(Chave) Then PorTaxa.Add(Chave, New List(Of Double))
            PorTaxa(Chave).Add(Sinal(L) * L.Remuneracao_Final)
        Next
        Res.Add(PorTaxa)
        Return Res
    End Function

    ''' <summary>The employer rate a grid key holds (a percentage) and its caption.</summary>
    Public Function GetValorTaxaDoubleGridTaxasSS(ByVal Chave As String) As Tuple(Of Double, String)
        Dim Taxa As Double = 0
        Double.TryParse(Chave, Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture, Taxa)
        Return Tuple.Create(Taxa, "Taxa " & Taxa.ToString("0.00") & "%")
    End Function

End Class
End Namespace
