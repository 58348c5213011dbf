' Builds the DataTables behind printed staff reports: absence lists and monthly absence summaries
' from the FaltasFuncionario records, and payroll maps built from Vencimento totals, rubrics and
' grouped discounts. Each function first declares its result columns, then queries the Pessoal
' connection, either through SubSonic query builders or through SQL text passed to SQL.Q, and
' converts each fetched row into a report row. Absence handling splits on the Docente flag:
' teaching staff ("S") are counted in Tempo units, while everyone else is counted in Horas, half
' days (MeioDia) or whole days. Two payroll paths hand the work to ImpressoesServiceNew or
' ImpressoesServiceNew2 under specific inputs. The functions share no state, and each one creates
' its own UtilService.
Imports System.Data
Imports System.Data.SqlClient
Imports TalroZo.GLOBAL_
Imports TalroZo.VENCIMENTOS

Imports SubSonic
Imports TalroZo.DALDTOs
Imports MilaLia.Core.Extensions
Imports InovarDal
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data

Namespace Pessoal
    Partial Public Class ImpressoesService

#Region "Mapas Pessoais"
        ''' <summary>
        ''' Lists every absence whose Falta Letra equals 'F73' within the given date range, one
        ''' report row per absence, limited to one person when FKPessoal is not zero.
        ''' </summary>
        Public Function ImprimirMapa048(ByVal DataInicio As Date, ByVal DataFim As Date, ByVal FKPessoal As Integer) As DataTable
            Dim dt As New DataTable
            Dim service As New UtilService
            '
            ' creates table
            '
            dt.Columns.Add("Data", GetType(String))
            dt.Columns.Add("Falta", GetType(String))
            dt.Columns.Add("Dias", GetType(Integer))
            dt.Columns.Add("Tempos", GetType(Integer))
            dt.AcceptChanges()
            '
            ' Fetch the "faltas do pessoal"
            '
            Dim sSQL As String = DALPESSOAL.DB.Select(
                                            DALPESSOAL.FaltasFuncionario.Columns.Data_Falta,
                                            DALPESSOAL.FaltasFuncionario.Columns.Tempo,
                                            DALPESSOAL.FaltasFuncionario.Columns.FaltaSegDia,
                                            DALPESSOAL.FaltasFuncionario.Columns.Horas,
                                            DALPESSOAL.FaltasFuncionario.Columns.MeioDia,
                                            DALPESSOAL.Pessoal.NomeColumn.QualifiedName,
                                            DALPESSOAL.Pessoal.Columns.Docente,
                                            DALPESSOAL.Pessoal.Columns.Numproc
                                    ).From(DALPESSOAL.Pessoal.Schema).InnerJoin(DALPESSOAL.FaltasFuncionario.Id_FuncionarioColumn, DALPESSOAL.Pessoal.Pk_PessoalColumn) _
                                     .InnerJoin(DALPESSOAL.Falta.Pk_FaltaColumn, DALPESSOAL.FaltasFuncionario.Id_FaltaColumn).BuildSqlStatement()

            ' SQLIsBetweenParam writes the range test against the named parameters DataInicio and
            ' DataFim. Their values are bound further down in the SQL.Q call, so the names here
            ' must match those parameter names.
            sSQL = sSQL & "WHERE (" & service.SQLIsBetweenParam(DALPESSOAL.FaltasFuncionario.Data_FaltaColumn.QualifiedName, "DataInicio", "DataFim") & ") AND (" & DALPESSOAL.Falta.LetraColumn.QualifiedName & " = 'F73') "
            ' A FKPessoal of 0 means all staff. The FKPessoal parameter is still passed to SQL.Q
            ' even when the SQL text does not reference it.
            If FKPessoal <> 0 Then
                sSQL = sSQL & "AND (" & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & " = @FKPessoal) "
            End If
            ' Rows are ordered by date and then by name, and the loop below keeps that order in
            ' the report.
            sSQL = sSQL & "ORDER BY " & DALPESSOAL.FaltasFuncionario.Columns.Data_Falta & "," & DALPESSOAL.Pessoal.NomeColumn.QualifiedName & " "
            '
            Dim DS As New DataSet
            ' Passing .Date drops any time part, so the range is compared on whole days.
            DS.Tables.Add(SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, sSQL, SQL.Parameter(Of Date)("DataInicio", DataInicio.Date),
                                SQL.Parameter(Of Date)("DataFim", DataFim.Date),
                                SQL.Parameter(Of Integer)("FKPessoal", FKPessoal)))
            '
            ' create DataTable
            '
            Dim TipoDescrFalta As String
            Dim Dia As Integer
            Dim Tempo As Integer

            For Each rw As DataRow In DS.Tables(0).Rows
                ' Dia, Tempo and the type letter are declared outside the loop, so they must be
                ' reset on every row to keep values from the previous row from leaking in.
                TipoDescrFalta = "D"
                Dia = 0
                Tempo = 0

                ' For teaching staff, a null or zero Tempo counts as one whole day, and any other
                ' Tempo is reported as that many tempos with Dia 0. For example, Tempo 3 gives Dia
                ' 0 and Tempo 3.
                If Trim(rw.Try(Of String)("Docente", "")) = "S" Then
                    If rw.Try(Of Integer)("Tempo", 0) = 0 Then
                        Dia = 1
                        Tempo = 0
                    Else
                        Dia = 0
                        Tempo = rw.Try(Of Integer)("Tempo", 0)
                    End If

                Else
                    ' For other staff, Horas takes priority, then a half day, then a whole day.
                    ' For example, Horas 2 gives Tempo 2; Horas 0 with MeioDia True gives Tempo 4;
                    ' Horas 0 with MeioDia False gives Dia 1.
                    TipoDescrFalta = "ND"
                    If rw.Try(Of Integer)("Horas", 0) <> 0 Then
                        Dia = 0
                        Tempo = rw.Try(Of Integer)("Horas", 0)
                    Else
                        If rw.Try(Of Boolean)("MeioDia", False) Then
                            Dia = 0
                            Tempo = 4
                        Else
                            Dia = 1
                            Tempo = 0
                        End If
                    End If
                End If

                ' The label has the form "NumProc - Nome (D)" or "(ND)". For example, process
                ' number 125 of a non-teaching person becomes "125 - <Nome> (ND)". A missing
                ' NumProc shows as 0.
                Dim DescrFalta As String = rw.Try(Of Integer)("NumProc", 0) & " - " & rw.Try(Of String)("Nome", "") & " (" & TipoDescrFalta & ")"

                ' A missing Data_Falta falls back to 1/1/1900, and the date is stored as text
                ' through the To_ddmmyyyy_ZeroPadded extension.
                dt.Rows.Add(rw.Try(Of Date)("Data_Falta", #1/1/1900#).To_ddmmyyyy_ZeroPadded, DescrFalta, Dia, Tempo)

            Next
            dt.AcceptChanges()
            '
            ' return
            '
            Return dt
        End Function

        ''' <summary>
        ''' Summarises one person's absences month by month over a year, giving one row per absence
        ''' description per month, or a "sem faltas" row for a month with none.
        ''' </summary>
        Public Function ImprimirMapa007020(ByVal IDPessoal As Integer, ByVal Docente As Boolean, ByVal AnoLect As String) As DataTable
            Dim dt As New DataTable
            Dim service As New UtilService
            '
            Dim ListaMes As New List(Of Integer)
            Dim ListaAno As New List(Of Integer)

            ' For teaching staff, AnoLect must contain "/": an AnoLect of "A/B" gives months 9 to
            ' 12 of year A followed by months 1 to 8 of year B. Without the "/", VectorAnoLect(1)
            ' is out of range. For other staff, AnoLect is used as a single calendar year for all
            ' twelve months. In both cases the year text is implicitly converted to Integer.
            If Docente = True Then
                Dim VectorAnoLect() = Split(AnoLect, "/")
                For I As Integer = 9 To 12
                    ListaMes.Add(I)
                    ListaAno.Add(VectorAnoLect(0))
                Next
                For I As Integer = 1 To 8
                    ListaMes.Add(I)
                    ListaAno.Add(VectorAnoLect(1))
                Next
            Else
                For I As Integer = 1 To 12
                    ListaMes.Add(I)
                    ListaAno.Add(AnoLect)
                Next
            End If
            '
            ' creates table
            '
            dt.Columns.Add("Mes", GetType(String))
            ' The T_Nocturnos column is filled with the half-day count further down, not with
            ' hours.
            dt.Columns.Add("Motivo", GetType(String))
            dt.Columns.Add("Dias", GetType(Integer))
            dt.Columns.Add("T_Diurnos", GetType(Integer))
            dt.Columns.Add("T_Nocturnos", GetType(Integer))
            dt.AcceptChanges()
            '
            '
            Dim sSQL As String
            Dim DS As DataSet
            '
            For I As Integer = 0 To ListaMes.Count - 1
                '
                ' Fetch the "faltas do pessoal"
                '
                sSQL = DALPESSOAL.DB.Select(
                                DALPESSOAL.Tables.FaltasFuncionario & "." & DALPESSOAL.FaltasFuncionario.Columns.Data_Falta & " AS Data_Falta",
                                "SUM( CASE WHEN (" & DALPESSOAL.FaltasFuncionario.Columns.Tempo & " IS NULL) THEN 0 ELSE " & DALPESSOAL.FaltasFuncionario.Columns.Tempo & " END) AS Tempo",
                                DALPESSOAL.FaltasFuncionario.Columns.FaltaSegDia,
                                "SUM(" & DALPESSOAL.FaltasFuncionario.Columns.Horas & ") AS Horas",
                                DALPESSOAL.FaltasFuncionario.Columns.MeioDia,
                                DALPESSOAL.Falta.Columns.Letra,
                                DALPESSOAL.Falta.Columns.Descr
                            ).From(DALPESSOAL.FaltasFuncionario.Schema).InnerJoin(DALPESSOAL.Falta.Pk_FaltaColumn, DALPESSOAL.FaltasFuncionario.Id_FaltaColumn).BuildSqlStatement()
                '
                sSQL = sSQL & "WHERE (MONTH(" & DALPESSOAL.Tables.FaltasFuncionario & "." & DALPESSOAL.FaltasFuncionario.Columns.Data_Falta & ") = " & ListaMes(I) & ")" &
                                " AND " &
                                "(Year(" & DALPESSOAL.Tables.FaltasFuncionario & "." & DALPESSOAL.FaltasFuncionario.Columns.Data_Falta & ") = " & ListaAno(I) & ")" &
                                " AND " &
                                "(" & DALPESSOAL.Tables.FaltasFuncionario & "." & DALPESSOAL.FaltasFuncionario.Columns.Id_Funcionario & " = " & IDPessoal & ") "
                ' Grouping by date, the flags, Letra and Descr sums Tempo and Horas per day and
                ' type. The CASE turns a null Tempo into 0, so a grouped day with no tempos counts
                ' as a whole day in the teaching-staff loop.
                sSQL = sSQL & "GROUP BY " & DALPESSOAL.FaltasFuncionario.Columns.Data_Falta & ", " &
                                            DALPESSOAL.FaltasFuncionario.Columns.FaltaSegDia & ", " &
                                            DALPESSOAL.FaltasFuncionario.Columns.MeioDia & ", " &
                                            DALPESSOAL.Falta.Columns.Letra & ", " &
                                            DALPESSOAL.Falta.Columns.Descr & " "
                ' Ordering by Descr is required: the loop below only totals a description when it
                ' differs from the previous row's, so rows of the same Descr must be adjacent or
                ' the description would be emitted twice.
                sSQL = sSQL & "ORDER BY " & DALPESSOAL.Falta.Columns.Descr & " "
                '
                DS = New DataSet
                ' Month, year and IDPessoal are written into the SQL text as numbers, so no
                ' parameters are bound here.
                DS.Tables.Add(SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, sSQL, SQL.EmptyParam))
                '
                If DS.Tables(0).Rows.Count = 0 Then
                    ' DaNomeMes turns the month number into its name for the Mes column.
                    dt.Rows.Add(service.DaNomeMes(ListaMes(I), False), "sem faltas", 0, 0, 0)
                    dt.AcceptChanges()
                Else
                    '
                    ' totaliza
                    '
                    Dim TmpDescr As String = ""
                    For Each rw As DataRow In DS.Tables(0).Rows
                        Dim Dias As Integer = 0
                        Dim Tempos_Diurnos As Integer = 0
                        Dim Tempos_Nocturnos As Integer = 0
                        Dim MeioDia As Integer = 0
                        '

                        If CStr(rw("Descr")) <> TmpDescr Then
                            For Each rw1 As DataRow In DS.Tables(0).Select("Descr = '" & Replace(CStr(rw("Descr")), "'", "''") & "'")
                                ' Teaching-staff example for one Descr: rows with Tempo 0, 2 and 3
                                ' give Dias 1 and Tempos_Diurnos 5.
                                If Docente = True Then
                                    If rw1("Tempo") Is DBNull.Value Then
                                        Dias = Dias + 1
                                    Else
                                        If CInt(rw1("Tempo")) = 0 Then
                                            Dias = Dias + 1
                                        Else
                                            Tempos_Diurnos = Tempos_Diurnos + CInt(rw1("Tempo"))
                                        End If
                                    End If
                                Else
                                    ' Other-staff example for one Descr: a row with Horas 3, a row
                                    ' with Horas 0 and MeioDia True, and a row with Horas 0 and
                                    ' MeioDia False give 3 hours, MeioDia 1 and Dias 1.
                                    If CInt(rw1("Horas")) <> 0 Then
                                        Tempos_Nocturnos = Tempos_Nocturnos + CInt(rw1("Horas"))
                                    Else
                                        If CBool(rw1("MeioDia")) Then
                                            MeioDia = MeioDia + 1
                                        Else
                                            Dias = Dias + 1
                                        End If
                                    End If

                                End If
                            Next
                            ' The fourth column receives tempos for teaching staff and hours for
                            ' others, chosen by IIf. The fifth column receives the half-day count.
                            dt.Rows.Add(service.DaNomeMes(ListaMes(I), False), CStr(rw("Descr")), Dias, IIf(Docente, Tempos_Diurnos, Tempos_Nocturnos), MeioDia)
                            dt.AcceptChanges()
                        End If
                        ' TmpDescr is updated on every row, so later rows in the same Descr run
                        ' are skipped by the comparison above.
                        TmpDescr = CStr(rw("Descr"))
                    Next
                End If
            Next
            '
            ' return
            '
            Return dt

        End Function

        ''' <summary>
        ''' Builds a two-sided payroll map with rubric amounts (abonos) on the left and grouped
        ''' discount totals on the right. Both sides share rows, and the longer list decides how
        ''' many rows there are.
        ''' </summary>
        Public Function ImprimirMapa027(ByVal IDEscola As Integer, ByVal Ano As Integer, ByVal Mes As Integer, ByVal FF As Integer, ByVal ListaIDVinculo As List(Of Integer), FDescr As DTOFolhaVencimentosDescricao, ByVal GrupoDocencia As String) As DataTable
            Dim dt As New DataTable
            Dim service As New UtilService

            dt.Columns.Add("TipoAbono", GetType(String))
            dt.Columns.Add("ValorAbono", GetType(Double))
            dt.Columns.Add("TipoDesconto", GetType(String))
            dt.Columns.Add("ValorDesconto", GetType(Double))
            dt.AcceptChanges()

            Dim CountRubAb As Integer = 0
            Dim CountRubDesc As Integer = 0

            ' When a non-blank GrupoDocencia is given, the whole map comes from
            ' ImpressoesServiceNew, which receives the already prepared table. FDescr and
            ' ListaIDVinculo are not used on that path.
            If Trim(GrupoDocencia) <> "" Then
                Return (New ImpressoesServiceNew).ImprimirMapa027(IDEscola, Ano, Mes, FF, GrupoDocencia, dt)
            End If

            Dim UtilVencimentos As New UtilVencimentosFolhas

            ' The rubrics come from the vinculo description FDescr. Rubrics with a zero
            ' Valor_Total are skipped, and each kept rubric adds one row with an empty discount
            ' side. CountRubAb counts those rows.
            For Each rw In UtilVencimentos.GetFolhasVencimentosRubricasDoVinculo(FDescr.PK_FolhaVencDescricao)
                If rw.Valor_Total = 0 Then
                    Continue For
                End If
                Dim TipoAbono As String = rw.Sigla_Rubrica & " " & rw.Descricao_Rubrica

                dt.Rows.Add(TipoAbono, rw.Valor_Total, "", 0)
                CountRubAb += 1
            Next

            ' Discount values are summed per DescontoX and Ordem across the Vencimento rows that
            ' match school, year, month, FF and any of the given vinculos, then sorted by Ordem.
            Dim DS_D As DataSet = DALPESSOAL.DB.Select(
                                    New Aggregate(DALPESSOAL.Desconto.DescontoXColumn, "Desconto", AggregateFunction.GroupBy),
                                    New Aggregate(DALPESSOAL.VencimentosDesconto.ValorColumn, "TotalDescontos", AggregateFunction.Sum),
                                    New Aggregate(DALPESSOAL.Desconto.OrdemColumn, AggregateFunction.GroupBy)
                                ).From(DALPESSOAL.Vencimento.Schema) _
                                    .InnerJoin(DALPESSOAL.VencimentosDesconto.Fk_VencimentoColumn, DALPESSOAL.Vencimento.Pk_VencimentoColumn) _
                                    .InnerJoin(DALPESSOAL.Desconto.Pk_DescontoColumn, DALPESSOAL.VencimentosDesconto.Fk_DescontoColumn) _
                                    .Where(DALPESSOAL.Vencimento.Columns.Fk_Escola).IsEqualTo(IDEscola) _
                                                     .And(DALPESSOAL.Vencimento.Columns.Ano).IsEqualTo(Ano) _
                                                     .And(DALPESSOAL.Vencimento.Columns.Mes).IsEqualTo(Mes) _
                                                     .And(DALPESSOAL.Vencimento.Columns.FonteFinanciamento).IsEqualTo(FF) _
                                                     .And(DALPESSOAL.Vencimento.Columns.Fk_Vinculo).In(ListaIDVinculo) _
                                    .OrderAsc(DALPESSOAL.Desconto.Columns.Ordem) _
                                    .ExecuteDataSet()

            For Each rw0 As DataRow In DS_D.Tables(0).Rows
                ' Null or zero totals are skipped before CountRubDesc advances, so they leave no
                ' blank slot on the discount side.
                If rw0("TotalDescontos") Is DBNull.Value Then Continue For
                If CDbl(rw0("TotalDescontos")) = 0 Then Continue For
                ' Discounts fill the existing abono rows first and then append new rows. For
                ' example, with 3 abonos and 5 non-zero discounts, discounts 1 to 3 go into rows 0
                ' to 2, and discounts 4 and 5 become new rows with an empty abono side and
                ' ValorAbono 0. Values are rounded to 2 decimals through Arredonda.
                If CountRubAb > CountRubDesc Then
                    dt.Rows(CountRubDesc)("TipoDesconto") = CStr(rw0("Desconto"))
                    dt.Rows(CountRubDesc)("ValorDesconto") = UtilService.Arredonda(CDbl(rw0("TotalDescontos")), 2)
                Else
                    dt.Rows.Add("", 0, CStr(rw0("Desconto")), UtilService.Arredonda(CDbl(rw0("TotalDescontos")), 2))
                End If

                CountRubDesc = CountRubDesc + 1

            Next
            dt.AcceptChanges()

            Return dt
        End Function

        ''' <summary>
        ''' Lists one row per Vencimento for a school, year, month and FF, holding totals and
        ''' grouping data. For a manual payroll sheet, the result comes entirely from
        ''' ImpressoesServiceNew2 using only PKFolhaVencDescricao.
        ''' </summary>
        Public Function ImprimirMapa026(ByVal IDEscola As Integer, ByVal Ano As Integer, ByVal Mes As Integer, ByVal FF As Integer, ByVal ListaIDVinculo As List(Of Integer), ByVal GrupoDocencia As String, ByVal FolhaManual As Boolean, PKFolhaVencDescricao As Integer) As DataTable
            If FolhaManual = True Then
                Return (New ImpressoesServiceNew2().ImprimirMapa026_FM(PKFolhaVencDescricao))
            End If
            Dim dt As New DataTable
            Dim service As New UtilService


            dt.Columns.Add("Numero", GetType(String))
            dt.Columns.Add("NIF", GetType(String))
            dt.Columns.Add("Nome", GetType(String))
            dt.Columns.Add("ValorBruto", GetType(Double))
            dt.Columns.Add("TotalDescontos", GetType(Double))
            dt.Columns.Add("ValorLiquido", GetType(Double))
            dt.Columns.Add("Actividade", GetType(Integer))
            '
            'Grupo
            '
            dt.Columns.Add("Grupo", GetType(String))
            dt.Columns.Add("Indice", GetType(String))
            dt.Columns.Add("Tipo", GetType(String))   ' Pessoal Docente ou Não Docente
            dt.Columns.Add("Observacoes", GetType(String))
            dt.AcceptChanges()

            Dim sSQL As String = DALPESSOAL.DB.Select(
                                            DALPESSOAL.Pessoal.Columns.Numproc,
                                            DALPESSOAL.Pessoal.Columns.Cf,
                                            DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Nome,
                                            DALPESSOAL.Vencimento.Columns.TotalAbonos,
                                            DALPESSOAL.Vencimento.Columns.TotalDescontos,
                                            DALPESSOAL.Vencimento.Columns.TotalReceber,
                                            DALPESSOAL.Vencimento.Columns.Actividade,
                                            DALPESSOAL.Vencimento.Columns.Observacoes,
                                            DALPESSOAL.Vencimento.IndiceColumn.QualifiedName,
                                            DALPESSOAL.Pessoal.Columns.Gr,
                                            DALPESSOAL.Pessoal.Columns.Docente,
                                            DALPESSOAL.Pessoal.Columns.CodMEGrupoDocenciaMusica,
                                            DALPESSOAL.Pessoal.Columns.CodMEGrupoDocenciaDanca
                                        ).From(DALPESSOAL.Vencimento.Schema) _
                                         .InnerJoin(DALPESSOAL.Pessoal.Pk_PessoalColumn, DALPESSOAL.Vencimento.Fk_PessoalColumn).BuildSqlStatement()

            sSQL = sSQL & "WHERE (" & DALPESSOAL.Vencimento.Fk_EscolaColumn.QualifiedName & " = @IDEscola) AND (" & DALPESSOAL.Vencimento.AnoColumn.QualifiedName & " = @Ano) AND (" & DALPESSOAL.Vencimento.MesColumn.QualifiedName & "  = @Mes) AND (" & DALPESSOAL.Vencimento.FonteFinanciamentoColumn.QualifiedName & " = @FF) "
            ' A non-blank GrupoDocencia filters on the staff Gr column and ignores ListaIDVinculo.
            ' Otherwise the vinculo list is written into the SQL as an IN list by BuildIN. The
            ' GrupoDocencia parameter is bound in both cases.
            If GrupoDocencia <> "" Then
                sSQL = sSQL & "AND (" & DALPESSOAL.Pessoal.GrColumn.QualifiedName & " = @GrupoDocencia) "
            Else
                sSQL = sSQL & "AND (" & DALPESSOAL.Vencimento.Fk_VinculoColumn.QualifiedName & " IN " & UtilService.BuildIN(ListaIDVinculo, "") & ") "
            End If
            sSQL = sSQL & "ORDER BY " & DALPESSOAL.Vencimento.NomeColumn.QualifiedName & " "

            ' SQL.Q returns a DataTable here and is used directly, unlike the DataSet wrapping in
            ' the absence maps.
            Dim DS As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, sSQL,
                                    SQL.Parameter(Of Integer)("IDEscola", IDEscola),
                                    SQL.Parameter(Of Integer)("Ano", Ano),
                                    SQL.Parameter(Of Integer)("Mes", Mes),
                                    SQL.Parameter(Of Integer)("FF", FF),
                                    SQL.Parameter(Of String)("GrupoDocencia", GrupoDocencia))

            Dim NumProc As String
            Dim CF As String
            Dim Nome As String
            Dim ValBruto As Double
            Dim TotDesc As Double
            Dim ValLiq As Double
            Dim Actividade As Integer
            Dim Grupo As String
            Dim Obs As String
            Dim Indice As String
            Dim TipoPessoal As String

            For Each rw As DataRow In DS.Rows
                ' Every field is reset per row, and each one stays empty or 0 when its column is
                ' null.
                NumProc = ""
                CF = ""
                Nome = ""
                ValBruto = 0
                TotDesc = 0
                ValLiq = 0
                Actividade = 0
                Grupo = ""
                Obs = ""
                Indice = ""
                TipoPessoal = ""
                If rw("NumProc") IsNot DBNull.Value Then NumProc = CStr(rw("NumProc"))
                If rw("CF") IsNot DBNull.Value Then CF = CStr(rw("CF"))
                If rw("Nome") IsNot DBNull.Value Then Nome = CStr(rw("Nome"))
                If rw("TotalAbonos") IsNot DBNull.Value Then ValBruto = CDbl(rw("TotalAbonos"))
                If rw("TotalDescontos") IsNot DBNull.Value Then TotDesc = CDbl(rw("TotalDescontos"))
                If rw("TotalReceber") IsNot DBNull.Value Then ValLiq = CDbl(rw("TotalReceber"))
                If rw("Actividade") IsNot DBNull.Value Then Actividade = CInt(rw("Actividade"))
                If rw("Indice") IsNot DBNull.Value Then Indice = CStr(rw("Indice"))
                If rw("GR") IsNot DBNull.Value Then Grupo = CStr(rw("GR"))
                ' A null Docente leaves TipoPessoal empty and keeps Grupo as read from GR.
                ' Teaching staff get "D"; other staff get "ND" with Grupo cleared.
                If rw("Docente") IsNot DBNull.Value Then
                    If Trim(CStr(rw("Docente"))) = "S" Then
                        TipoPessoal = "D"
                        ' When the Ano test passes and the person has a music or dance group code,
                        ' Grupo is replaced with the code returned by GetCodigoGrupoDanca_Musica,
                        ' which receives the dance code first and then the music code.
                        If Ano >= 2023 Then
                            If rw.Try(Of String)("CodMEGrupoDocenciaMusica", "") <> "" OrElse rw.Try(Of String)("CodMEGrupoDocenciaDanca", "") <> "" Then
                                Grupo = (New PessoalServiceNew).GetCodigoGrupoDanca_Musica(rw.Try(Of String)("CodMEGrupoDocenciaDanca", ""), rw.Try(Of String)("CodMEGrupoDocenciaMusica", ""))
                            End If
                        End If
                    Else
                        TipoPessoal = "ND"
                        Grupo = ""
                    End If
                End If
                If rw("Observacoes") IsNot DBNull.Value Then Obs = CStr(rw("Observacoes"))

                ' Values must follow the column order declared above, with Grupo placed before
                ' Indice.
                dt.Rows.Add(NumProc, CF, Nome, ValBruto, TotDesc, ValLiq, Actividade, Grupo, Indice, TipoPessoal, Obs)

            Next
            dt.AcceptChanges()

            Return dt

        End Function
#End Region


    End Class


End Namespace
