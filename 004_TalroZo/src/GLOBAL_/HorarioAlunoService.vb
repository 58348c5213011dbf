' Narrows a date range to an enrolment and lists the discipline lines an enrolment no longer
' attends. Each task has a dispatcher and two variants. The dispatcher sends PROFISSIONAL to the
' professional DAL and database, and every other AppItem to the regular ones. The variants repeat
' the same steps against different tables. Each variant only ever narrows the range it is given or
' filters rows, so its output never covers more than its input.
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALENSINOBASICO.BD
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Shared
Imports TalroZo.Consulta

Namespace GLOBAL_
Friend Class HorarioAlunoService

    ''' <summary>
    ''' Any app value other than PROFISSIONAL takes the regular path.
    ''' </summary>
    Friend Shared Function GetDatasInicioTermoDentroMatricula(app As AppItem, idMatricula As Integer, dataInicio As Date, dataTermo As Date) As Tuple(Of Date, Date)
        If app = AppItem.PROFISSIONAL Then
            Return GetDatasInicioTermoDentroMatriculaProfissional(idMatricula, dataInicio, dataTermo)
        Else
            Return GetDatasInicioTermoDentroMatriculaRegular(idMatricula, dataInicio, dataTermo)
        End If
    End Function

    Private Shared Function GetDatasInicioTermoDentroMatriculaRegular(idMatricula As Integer, dataInicio As Date, dataTermo As Date) As Tuple(Of Date, Date)
        Dim service As New MatriculaService
        Dim mat As New InovarDal.DALENSINOBASICO.Matricula(idMatricula)
        Dim serviceUtils = New UtilService()
        Dim situacoesOkToInovarDate As Integer() = serviceUtils.GetSituacoesMatriculado()

        ' The start only moves forward. For example, a range from day 1 to day 30 with the
        ' enrolment made on day 10 becomes day 10 to day 30, while an enrolment made before day 1
        ' leaves the start at day 1.
        If dataInicio < mat.DataMatricula Then dataInicio = mat.DataMatricula
        ' The end becomes the situation date only when the enrolment is outside the enrolled
        ' situations and that date is set. It is assigned only when earlier than dataTermo.
        If Not situacoesOkToInovarDate.Contains(mat.Fk_SituacaoDaMatricula) AndAlso mat.DataSituacaoDaMatriculaHasValue AndAlso mat.DataSituacaoDaMatricula < dataTermo Then dataTermo = mat.DataSituacaoDaMatricula

        Return Tuple.Create(Of Date, Date)(dataInicio, dataTermo)
    End Function

    ''' <summary>
    ''' Only the start is narrowed here: the end is returned unchanged whatever the enrolment's
    ''' situation.
    ''' </summary>
    Private Shared Function GetDatasInicioTermoDentroMatriculaProfissional(idMatricula As Integer, dataInicio As Date, dataTermo As Date) As Tuple(Of Date, Date)
        Dim service As New MatriculaService
        Dim mat As New BriteRix.DAL.Matricula(idMatricula)

        ' The same forward-only rule as the regular variant, using the professional enrolment
        ' record.
        If dataInicio < mat.DataMatricula Then dataInicio = mat.DataMatricula

        Return Tuple.Create(Of Date, Date)(dataInicio, dataTermo)
    End Function

    Friend Shared Function GetDisciplinasNaoFrequenta(app As AppItem, matriculaIds As List(Of Integer)) As List(Of DisciplinaNaoFrequentadaHelper)
        If app = AppItem.PROFISSIONAL Then

            Return GetDisciplinasNaoFrequentaProfissional(matriculaIds)

        Else

            Return GetDisciplinasNaoFrequentaRegular(matriculaIds)

        End If

    End Function

    ''' <summary>
    ''' Each property name matches a column alias in the two queries below, which are mapped onto
    ''' this type by ToTypedList.
    ''' </summary>
    Friend Class DisciplinaNaoFrequentadaHelper
        Property IdMatricula As Integer
        Property IdDisciplina As Integer
        Property IdGrupo As Integer
        Property DataSituacao As Date
    End Class


    Friend Shared Function GetDisciplinasNaoFrequentaRegular(matriculaIds As List(Of Integer)) As List(Of DisciplinaNaoFrequentadaHelper)
        ' A null or empty list returns an empty result before any SQL is built, since an empty IN
        ' list would be invalid SQL.
        If matriculaIds Is Nothing OrElse Not matriculaIds.Any Then Return New List(Of DisciplinaNaoFrequentadaHelper)
        ' The ids are written into the IN clause as text rather than passed as parameters.
        Dim strIds As String = matriculaIds.ToCsv()
        ' These are the situations counted as enrolled. Lines in any of them are excluded, so the
        ' rows left are the lines the enrolment does not attend.
        Dim situacoesMatriculado As Integer() = New UtilService().GetSituacoesMatriculadoComEF()


        ' DISTINCT collapses repeated rows produced by the joins, leaving one row per enrolment,
        ' discipline, group and situation date.
        Dim dt As DataTable = SQL.Q(BdItem.INOVAR, "select distinct fk_matricula IdMatricula, fk_disciplina IdDisciplina, fk_grupoopcaodisciplinar IdGrupo, DataSituacao from m_linhamatricula join m_ofertaturno on fk_ofertaturno = pk_ofertaturno join m_ofertacurricular on fk_ofertacurricular = pk_ofertacurricular join c_matrizcurricular on fk_matrizcurricular = pk_matrizcurricular where fk_matricula IN( " & strIds & ") and FK_SituacaoMatricula not in (" & situacoesMatriculado.ToCsv() & ")", SQL.EmptyParam)

        Return dt.ToTypedList(Of DisciplinaNaoFrequentadaHelper)()
    End Function

    Friend Shared Function GetDisciplinasNaoFrequentaProfissional(matriculaIds As List(Of Integer)) As List(Of DisciplinaNaoFrequentadaHelper)
        ' The same empty-input guard as the regular variant.
        If matriculaIds Is Nothing OrElse Not matriculaIds.Any Then Return New List(Of DisciplinaNaoFrequentadaHelper)
        Dim strIds As String = matriculaIds.ToCsv()

        ' The excluded situations are fixed in the query as 1 and 4 instead of coming from
        ' UtilService, and the join also passes through C_DistribuicaoCurricular.
        Dim dt As DataTable = SQL.Q(BdItem.PROFISSIONAL, "select distinct fk_matricula IdMatricula, fk_disciplina IdDisciplina, fk_grupoopcaodisciplinar IdGrupo, DataSituacao from m_linhamatricula  join m_ofertaturno on fk_ofertaturno = pk_ofertaturno  join m_ofertacurricular on fk_ofertacurricular = pk_ofertacurricular  join C_DistribuicaoCurricular on FK_DistribuicaoCurricular = PK_DistribuicaoCurricular join c_matrizcurricular on fk_matrizcurricular = pk_matrizcurricular  where fk_matricula IN( " & strIds & ") and FK_SituacaoMatricula NOT IN (1,4) ", SQL.EmptyParam)
        Return dt.ToTypedList(Of DisciplinaNaoFrequentadaHelper)()
    End Function

End Class
End Namespace
