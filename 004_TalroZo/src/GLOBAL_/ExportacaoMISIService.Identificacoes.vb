' Builds, for a school year, the collections of IdentAluno records to export by finding student
' ids in enrolment data and then loading the IdentAluno rows whose primary key matches those ids.
' The basic and secondary variants share one flow: expand the school into its group rows, select
' students with enrolments up to a cutoff date, add students from enrolments with situation 2 or 3
' whose situation date is not after the cutoff, then split the ids into batches and query
' IdentAluno per batch. The professional variant reads a separate database, keeps classes flagged
' for export and uses the same batching. The two variants taking an id list skip the enrolment
' queries and load the ids in chunks of 2000. The methods share no state.
Imports Ionic.Zip
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports InovarDal
Imports InovarDal.DALIDENT
Imports SubSonic
Imports InovarDal.Factory
Imports InovarDal.SubSonicHelper
Imports InovarDal.SubSonicHelper.QueryMapper
Imports QRCoder
Imports MilaLia.Avaliacoes
Imports i9.Services
Imports DALPROF = BriteRix.DAL

Namespace GLOBAL_
Partial Public Class ExportacaoMISIService

    ''' <summary>
    ''' Covers class years 5 to 13 plus the years from DaListaAnosCursosCEF and the fixed course
    ''' list, over every school row linked to IDEscola. DataMaxima is a date string parsed by
    ''' CDateMinha, so it must be parseable.
    ''' </summary>
    Public Function DaListaIdentificacoesExportar_Basico(ByVal AnoLectivo As Integer, ByVal IDEscola As Integer, ByVal DataMaxima As String) As IdentAlunoCollection
        Dim sqlDate As UtilService = New UtilService()

        ' Starting the list with -1 keeps the IN clause valid when no group rows exist; rows with
        ' PK_EscolaAgrupamento 4 and 7 give "(-1, 4, 7)".
        Dim stringEscolasDoAgrupamento As String = "(-1"
        ' The leading -1 lets each year be appended with a comma prefix, even when the list from
        ' DaListaAnosCursosCEF is empty.
        Dim stringAnosLetivos As String = "-1"
        Dim Dict As New Dictionary(Of Integer, List(Of Integer))
        Dim Controlo As Integer = 1
        Dim Dict_Key As Integer = 1
        Dim Lista As New List(Of Integer)
        Dim ListaIdentificacoes As New IdentAlunoCollection

        Dim sql As String = ""
        Dim where As String = ""

        ' The extra filter drops enrolments whose situation is 0 and keeps those dated on or
        ' before the cutoff day, with the time part removed.
        where = " AND (" + DALENSINOBASICO.Tables.Matricula + "." & DALENSINOBASICO.Matricula.Columns.Fk_SituacaoDaMatricula & " NOT IN (0)" + ") AND "
        where += "(" + sqlDate.SQLDateLessOrEqual(DALENSINOBASICO.Matricula.DataMatriculaColumn.QualifiedName, UtilService.CDateMinha(DataMaxima).Date) & ")"

        ' Reads the group rows whose Fk_Escola is the given school; their PK_EscolaAgrupamento
        ' values, not IDEscola itself, become the school filter.
        Dim ds As DataSet = DALIDENT.DB.Select.From(DALIDENT.EscolasAgrupamento.Schema).Where(DALIDENT.EscolasAgrupamento.Columns.Fk_Escola).IsEqualTo(IDEscola).ExecuteDataSet
        For Each dr As DataRow In ds.Tables(0).Rows
            stringEscolasDoAgrupamento += ", " & dr("PK_EscolaAgrupamento")
        Next
        stringEscolasDoAgrupamento += ")"

        Dim ListaAnosLetivos As List(Of Integer) = UtilService.DaListaAnosCursosCEF()

        For indice As Integer = 0 To ListaAnosLetivos.Count - 1
            stringAnosLetivos &= ", " & ListaAnosLetivos(indice)
        Next

        Dim CursosCEF As String = String.Join(", ", New Integer() {48, 49, 50, 51, 52, 53, 54, 55, 56, 57, 58, 59, 60, 61, 62}) 'segue o critério dos auxílios, inluem-se aqui os cursos profissionais e artísticos

        ' Anos letivos CEF
        sql = DALENSINOBASICO.DB.Select(DALENSINOBASICO.Matricula.Columns.Fk_Aluno + " AS IDAluno").
                From(DALENSINOBASICO.Turma.Schema).
                InnerJoin(DALENSINOBASICO.Matricula.Fk_TurmaColumn, DALENSINOBASICO.Turma.Pk_TurmaColumn).
                InnerJoin(DALENSINOBASICO.LinhaMatricula.Fk_MatriculaColumn, DALENSINOBASICO.Matricula.Pk_MatriculaColumn).BuildSqlStatement()
        ' Only AnoLectivo is a query parameter; the school list, years and course ids are
        ' concatenated into the SQL text. GROUP BY on the student yields one row per student.
        sql &= "WHERE (" & DALENSINOBASICO.Turma.Columns.AnoLectivo & " = @AnoLectivo) AND " &
            "(" & DALENSINOBASICO.Turma.Columns.Fk_Escola & " IN " & stringEscolasDoAgrupamento & ") AND " &
            "(" + DALENSINOBASICO.Turma.Columns.Fk_Ano & " IN (5, 6, 7, 8, 9, 10, 11, 12, 13, " & stringAnosLetivos & ", " + CursosCEF + ")) " & where & " "
        sql &= "GROUP BY " & DALENSINOBASICO.Matricula.Columns.Fk_Aluno & " "

        Dim dtCEF As DataTable = MilaLia.Core.SQL.Q(ConnString.SubsonicProviderHelpers.Basico, sql,
                                   MilaLia.Core.SQL.Parameter("AnoLectivo", AnoLectivo))

        ' Matrículas antigas e anuladas
        sql = DALENSINOBASICO.DB.Select(
                DALENSINOBASICO.Matricula.Columns.Fk_Aluno + " AS IDAluno",
                DALENSINOBASICO.Tables.Matricula + "." & DALENSINOBASICO.Matricula.Columns.DataSituacaoDaMatricula & " AS DataSituacao").
                From(DALENSINOBASICO.Turma.Schema).
                InnerJoin(DALENSINOBASICO.Matricula.Fk_TurmaColumn, DALENSINOBASICO.Turma.Pk_TurmaColumn).
                InnerJoin(DALENSINOBASICO.LinhaMatricula.Fk_MatriculaColumn, DALENSINOBASICO.Matricula.Pk_MatriculaColumn).
                InnerJoin(DALENSINOBASICO.LinhaMatriculaNota.Fk_LinhaMatriculaColumn, DALENSINOBASICO.LinhaMatricula.Pk_LinhaMatriculaColumn).BuildSqlStatement()
        ' This query omits the situation-not-0 and enrolment-date filters, keeps only situations 2
        ' and 3, and adds a join to LinhaMatriculaNota, so only enrolments with grade lines count.
        ' Grouping by student and situation date can return one student several times.
        sql &= "WHERE (" & DALENSINOBASICO.Turma.Columns.AnoLectivo & " = @AnoLectivo) AND " &
            "(" & DALENSINOBASICO.Turma.Columns.Fk_Escola & " IN " & stringEscolasDoAgrupamento & ") AND " &
            "(" + DALENSINOBASICO.Turma.Columns.Fk_Ano & " IN (5, 6, 7, 8, 9, 10, 11, 12, 13, " & stringAnosLetivos & ", " + CursosCEF + ")) AND " &
            "(" + DALENSINOBASICO.Tables.Matricula + "." + DALENSINOBASICO.Matricula.Columns.Fk_SituacaoDaMatricula & " IN (2, 3)) "
        sql &= "GROUP BY " & DALENSINOBASICO.Matricula.Columns.Fk_Aluno & ", " + DALENSINOBASICO.Tables.Matricula + "." & DALENSINOBASICO.Matricula.Columns.DataSituacaoDaMatricula & " "

        Dim dtAnulados As DataTable = MilaLia.Core.SQL.Q(ConnString.SubsonicProviderHelpers.Basico, sql,
                                   MilaLia.Core.SQL.Parameter("AnoLectivo", AnoLectivo))

        ' Merges the second result into dtCEF, adding each student not already present.
        For Each dr As DataRow In dtAnulados.Rows
            Dim rows = dtCEF.Select("IDAluno = " & CInt(dr("IDAluno")) & "")
            If rows.Length = 0 Then 'aluno ainda não foi adicionado
                ' A null situation date means the row cannot be checked against the cutoff, so it
                ' is skipped.
                If Not dr("DataSituacao") Is DBNull.Value Then
                    ' Both sides go through CDateMinha, and a situation date equal to the cutoff
                    ' still counts.
                    If UtilService.CDateMinha(CStr(dr("DataSituacao"))) <= UtilService.CDateMinha(DataMaxima) Then
                        'se o aluno teve alterações da situação da matrícula posteriores, não é considerado.
                        dtCEF.Rows.Add(CInt(dr("IDAluno")))
                        ' The new row lands in dtCEF before the next iteration, so a student
                        ' repeated in dtAnulados with another date is found by the next Select and
                        ' added only once.
                        dtCEF.AcceptChanges()
                    End If
                End If
            End If
        Next

        ' Batches the ids. Controlo starts at 1 and rises after each add, so a batch is closed
        ' once it holds 999 ids: 2500 ids give batches of 999, 999 and 502.
        For Each rCEF As DataRow In dtCEF.Rows
            ' Missing or unreadable ids fall back to 0 and are skipped.
            Dim idAluno As Integer = DataRows.Try(rCEF, "IDAluno", 0)

            If idAluno = 0 Then
                Continue For
            End If

            If Controlo = 1000 Then
                ' A copy is stored because Lista is cleared and reused for the next batch.
                Dict.Add(Dict_Key, New List(Of Integer)(Lista))
                Controlo = 1
                Dict_Key += 1
                Lista.Clear()
            End If

            Controlo += 1
            Lista.Add(idAluno)
        Next

        ' The last, possibly partial, batch is added here. With no ids at all, the dictionary
        ' still gets one empty list.
        Dict.Add(Dict_Key, Lista)

        For Each Key As Integer In Dict.Keys
            Dim ListaIdentsTmp As New IdentAlunoCollection
            ' Each batch is matched against the IdentAluno primary key, so each id is treated as
            ' an IdentAluno key.
            ListaIdentsTmp = DALIDENT.DB.Select().From(DALIDENT.IdentAluno.Schema).Where(DALIDENT.IdentAluno.Columns.Pk_IdentAluno).In(Dict(Key)).ExecuteAsCollection(Of IdentAlunoCollection)
            ' The first batch is copied into the empty result, and later batches are appended to
            ' it.
            If ListaIdentificacoes.Count = 0 Then
                ListaIdentsTmp.CopyTo(ListaIdentificacoes)
            Else
                ListaIdentificacoes.AddRange(ListaIdentsTmp)
            End If
        Next

        Return ListaIdentificacoes
    End Function

    ''' <summary>
    ''' Same flow as the basic variant, limited to class years 14, 15 and 16 over the same school
    ''' group rows.
    ''' </summary>
    Public Function DaListaIdentificacoesExportar_Secundario(ByVal AnoLectivo As Integer, ByVal IDEscola As Integer, ByVal DataMaxima As String) As IdentAlunoCollection
        Dim sqlDate As UtilService = New UtilService()

        Dim stringEscolasDoAgrupamento As String = "(-1"
        Dim Dict As New Dictionary(Of Integer, List(Of Integer))
        Dim Controlo As Integer = 1
        Dim Dict_Key As Integer = 1
        Dim Lista As New List(Of Integer)
        Dim ListaIdentificacoes As New IdentAlunoCollection

        Dim sql As String = ""
        Dim where As String = ""

        ' Unlike the basic variant, there is no situation-not-0 filter here; only the
        ' enrolment-date cutoff is added.
        where = " AND (" + sqlDate.SQLDateLessOrEqual(DALENSINOBASICO.Matricula.DataMatriculaColumn.QualifiedName, UtilService.CDateMinha(DataMaxima).Date) & ")"

        Dim ds As DataSet = DALIDENT.DB.Select.From(DALIDENT.EscolasAgrupamento.Schema).Where(DALIDENT.EscolasAgrupamento.Columns.Fk_Escola).IsEqualTo(IDEscola).ExecuteDataSet
        For Each dr As DataRow In ds.Tables(0).Rows
            stringEscolasDoAgrupamento += ", " & dr("PK_EscolaAgrupamento")
        Next
        stringEscolasDoAgrupamento += ")"

        ' ▬▬▬▬▬▬▬ Cursos CEF ▬▬▬▬▬▬▬
        sql = DALENSINOBASICO.DB.Select(DALENSINOBASICO.Matricula.Columns.Fk_Aluno + " AS IDAluno").
                From(DALENSINOBASICO.Turma.Schema).
                InnerJoin(DALENSINOBASICO.Matricula.Fk_TurmaColumn, DALENSINOBASICO.Turma.Pk_TurmaColumn).
                InnerJoin(DALENSINOBASICO.LinhaMatricula.Fk_MatriculaColumn, DALENSINOBASICO.Matricula.Pk_MatriculaColumn).BuildSqlStatement()
        ' The fixed years 14 to 16 replace the year and course lists of the basic variant; the
        ' query still runs on the basic connection.
        sql &= "WHERE (" & DALENSINOBASICO.Turma.Columns.AnoLectivo & " = @AnoLectivo) AND " &
            "(" & DALENSINOBASICO.Turma.Columns.Fk_Escola & " IN " & stringEscolasDoAgrupamento & ") AND " &
            "(" + DALENSINOBASICO.Turma.Columns.Fk_Ano & " IN (14, 15, 16)) " & where & " "
        sql &= "GROUP BY " & DALENSINOBASICO.Matricula.Columns.Fk_Aluno & " "

        Dim dtCEF As DataTable = MilaLia.Core.SQL.Q(ConnString.SubsonicProviderHelpers.Basico, sql,
                                   MilaLia.Core.SQL.Parameter("AnoLectivo", AnoLectivo))

        ' Matrículas antigas e anuladas
        sql = DALENSINOBASICO.DB.Select(
                DALENSINOBASICO.Matricula.Columns.Fk_Aluno + " AS IDAluno",
                DALENSINOBASICO.Tables.Matricula + "." & DALENSINOBASICO.Matricula.Columns.DataSituacaoDaMatricula & " AS DataSituacao").
                From(DALENSINOBASICO.Turma.Schema).
                InnerJoin(DALENSINOBASICO.Matricula.Fk_TurmaColumn, DALENSINOBASICO.Turma.Pk_TurmaColumn).
                InnerJoin(DALENSINOBASICO.LinhaMatricula.Fk_MatriculaColumn, DALENSINOBASICO.Matricula.Pk_MatriculaColumn).
                InnerJoin(DALENSINOBASICO.LinhaMatriculaNota.Fk_LinhaMatriculaColumn, DALENSINOBASICO.LinhaMatricula.Pk_LinhaMatriculaColumn).BuildSqlStatement()
        ' Same second query as the basic variant with the 14 to 16 year filter: situations 2 and
        ' 3, enrolments with grade lines, no date filter in SQL.
        sql &= "WHERE (" & DALENSINOBASICO.Turma.Columns.AnoLectivo & " = @AnoLectivo) AND " &
            "(" & DALENSINOBASICO.Turma.Columns.Fk_Escola & " IN " & stringEscolasDoAgrupamento & ") AND " &
            "(" + DALENSINOBASICO.Turma.Columns.Fk_Ano & " IN (14, 15, 16)) AND " &
            "(" + DALENSINOBASICO.Tables.Matricula + "." + DALENSINOBASICO.Matricula.Columns.Fk_SituacaoDaMatricula & " IN (2, 3)) "
        sql &= "GROUP BY " & DALENSINOBASICO.Matricula.Columns.Fk_Aluno & ", " + DALENSINOBASICO.Tables.Matricula + "." & DALENSINOBASICO.Matricula.Columns.DataSituacaoDaMatricula & " "

        Dim dtAnulados As DataTable = MilaLia.Core.SQL.Q(ConnString.SubsonicProviderHelpers.Basico, sql,
                                   MilaLia.Core.SQL.Parameter("AnoLectivo", AnoLectivo))

        ' Students already found are kept; others are added only when their situation date is
        ' present and not after the cutoff.
        For Each dr As DataRow In dtAnulados.Rows
            Dim rows = dtCEF.Select("IDAluno = " & CInt(dr("IDAluno")) & "")
            If rows.Length = 0 Then 'aluno ainda não foi adicionado
                If Not dr("DataSituacao") Is DBNull.Value Then
                    If UtilService.CDateMinha(CStr(dr("DataSituacao"))) <= UtilService.CDateMinha(DataMaxima) Then
                        'se o aluno teve alterações da situação da matrícula posteriores, não é considerado.
                        dtCEF.Rows.Add(CInt(dr("IDAluno")))
                        dtCEF.AcceptChanges()
                    End If
                End If
            End If
        Next

        For Each rCEF As DataRow In dtCEF.Rows
            Dim idAluno As Integer = DataRows.Try(rCEF, "IDAluno", 0)

            If idAluno = 0 Then
                Continue For
            End If

            ' Same 999-id batching as the basic variant.
            If Controlo = 1000 Then
                Dict.Add(Dict_Key, New List(Of Integer)(Lista))
                Controlo = 1
                Dict_Key += 1
                Lista.Clear()
            End If

            Controlo += 1
            Lista.Add(idAluno)
        Next

        ' Adds the final batch, which is empty when no student was found.
        Dict.Add(Dict_Key, Lista)

        For Each Key As Integer In Dict.Keys
            Dim ListaIdentsTmp As New IdentAlunoCollection
            ListaIdentsTmp = DALIDENT.DB.Select().From(DALIDENT.IdentAluno.Schema).Where(DALIDENT.IdentAluno.Columns.Pk_IdentAluno).In(Dict(Key)).ExecuteAsCollection(Of IdentAlunoCollection)
            If ListaIdentificacoes.Count = 0 Then
                ListaIdentsTmp.CopyTo(ListaIdentificacoes)
            Else
                ListaIdentificacoes.AddRange(ListaIdentsTmp)
            End If
        Next

        Return ListaIdentificacoes
    End Function

    ''' <summary>
    ''' Skips the enrolment queries and takes the ids directly. GetSplittedList breaks them into
    ''' lists of 2000, and each list is loaded with an IN filter on the IdentAluno key and appended
    ''' to the result.
    ''' </summary>
    Public Function DaListaIdentificacoesExportar_ProfissionalByIDAluno(ByVal lIdAluno As List(Of Integer)) As IdentAlunoCollection

        Dim util As New UtilService
        Dim lista = util.GetSplittedList(lIdAluno, 2000)

        Dim out As New IdentAlunoCollection()

        For Each l In lista
            out.AddRange(
                New IdentAlunoCollection().
                Where(IdentAluno.Columns.Pk_IdentAluno, Comparison.In, l).
                Load().GetList()
            )
        Next

        Return out

    End Function

    ''' <summary>
    ''' Reads the professional database for the year. There is no school filter, so it covers every
    ''' class flagged for export.
    ''' </summary>
    Public Function DaListaIdentificacoesExportar_Profissional(ByVal AnoLectivo As Integer, ByVal DataMaxima As String) As IdentAlunoCollection
        Dim sqlDate As UtilService = New UtilService()

        Dim Dict As New Dictionary(Of Integer, List(Of Integer))
        Dim Controlo As Integer = 1
        Dim Dict_Key As Integer = 1
        Dim Lista As New List(Of Integer)
        Dim ListaIdentificacoes As New IdentAlunoCollection

        Dim sql As String = ""

        ' The join chain reaches enrolments through curricular offer, shift and enrolment line.
        ' The left join to EncarregadoEducacao adds no selected column, and grouping keeps one row
        ' per student.
        sql = DALPROF.DB.Select(DALPROF.Matricula.Columns.Fk_Aluno + " AS IDAluno").
               From(DALPROF.Turma.Schema).
               InnerJoin(DALPROF.OfertaCurricular.Fk_TurmaColumn, DALPROF.Turma.Pk_TurmaColumn).
               InnerJoin(DALPROF.OfertaTurno.Fk_OfertaCurricularColumn, DALPROF.OfertaCurricular.Pk_OfertaCurricularColumn).
               InnerJoin(DALPROF.LinhaMatricula.Fk_OfertaTurnoColumn, DALPROF.OfertaTurno.Pk_OfertaTurnoColumn).
               InnerJoin(DALPROF.Matricula.Pk_MatriculaColumn, DALPROF.LinhaMatricula.Fk_MatriculaColumn).
               LeftOuterJoin(DALPROF.EncarregadoEducacao.Pk_EncarregadoEducacaoColumn, DALPROF.Matricula.EncarregadoEducacaoColumn).BuildSqlStatement()
        ' Keeps classes whose ExportarTurmaParaMISI is non-zero and enrolments dated on or before
        ' the cutoff day.
        sql &= "WHERE (" & DALPROF.Turma.Columns.AnoLectivo & " = @AnoLectivo) AND " &
            "(" & DALPROF.Turma.Columns.ExportarTurmaParaMISI & " <> 0) AND " &
            "(" + sqlDate.SQLDateLessOrEqual(DALPROF.Matricula.DataMatriculaColumn.QualifiedName, UtilService.CDateMinha(DataMaxima).Date) & ") "
        sql &= "GROUP BY " & DALPROF.Matricula.Columns.Fk_Aluno & " "

        ' This runs on the professional connection, while IdentAluno is still read through
        ' DALIDENT below.
        Dim dt As DataTable = MilaLia.Core.SQL.Q(ConnString.SubsonicProviderHelpers.Profissional, sql,
                                   MilaLia.Core.SQL.Parameter("AnoLectivo", AnoLectivo))

        For Each r As DataRow In dt.Rows

            Dim idAluno As Integer = DataRows.Try(r, "IDAluno", 0)

            If idAluno = 0 Then
                Continue For
            End If

            ' Same batching as the other variants, with each stored batch holding 999 ids.
            If Controlo = 1000 Then
                Dict.Add(Dict_Key, New List(Of Integer)(Lista))
                Controlo = 1
                Dict_Key += 1
                Lista.Clear()
            End If

            Controlo += 1
            Lista.Add(idAluno)
        Next

        Dict.Add(Dict_Key, Lista)

        ' Each batch becomes one IdentAluno query, and the results are merged in dictionary order.
        For Each Key As Integer In Dict.Keys
            Dim ListaIdentsTmp As New IdentAlunoCollection
            ListaIdentsTmp = DALIDENT.DB.Select().From(DALIDENT.IdentAluno.Schema).Where(DALIDENT.IdentAluno.Columns.Pk_IdentAluno).In(Dict(Key)).ExecuteAsCollection(Of IdentAlunoCollection)
            If ListaIdentificacoes.Count = 0 Then
                ListaIdentsTmp.CopyTo(ListaIdentificacoes)
            Else
                ListaIdentificacoes.AddRange(ListaIdentsTmp)
            End If
        Next

        Return ListaIdentificacoes
    End Function

    ''' <summary>
    ''' Same body as the professional variant that takes an id list: the ids are split into chunks
    ''' of 2000 and each chunk loads the matching IdentAluno rows.
    ''' </summary>
    Public Function DaListaIdentificacoesExportar_Recorrente(ByVal lIdAluno As List(Of Integer)) As IdentAlunoCollection

        Dim util As New UtilService
        ' The chunk size caps the number of values in each IN clause.
        Dim lista = util.GetSplittedList(lIdAluno, 2000)

        Dim out As New IdentAlunoCollection()

        For Each l In lista
            out.AddRange(
                New IdentAlunoCollection().
                Where(IdentAluno.Columns.Pk_IdentAluno, Comparison.In, l).
                Load().GetList()
            )
        Next

        Return out

    End Function

End Class
End Namespace
