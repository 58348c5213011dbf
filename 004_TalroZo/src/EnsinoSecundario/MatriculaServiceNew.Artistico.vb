' Builds an in-memory secondary-school qualification for a student who is joining an official
' course, for use before any record is saved. It reads the course's curriculum matrix, and it
' carries over grades from the student's active qualification where they match. The result is a
' DTO whose subject rows are all marked Correcto, and Nothing is returned when the student already
' holds a qualification for that course.
Imports TalroZo.DALDTOs
Imports TalroZo.HDFiModels
Imports TalroZo.SDFiModels
Imports MilaLia.Core.Extensions.Data
Imports SubSonic
Imports InovarDal

Namespace EnsinoSecundario
Partial Public Class MatriculaServiceNew

    ''' <summary>
    ''' The result has a primary key of 0 and the default date of 1900-01-01, so the caller receives
    ''' an unsaved object.
    ''' </summary>
    Function CriaHabilitacaoEmMomoriaParaFazerMatriculaArtisticoDoTroncoComum(ByVal idAluno As Integer, ByVal codInterno As Integer) As DTOHabilitacoesSecundario
        Dim temp As New GLOBAL_.UtilService
        ' Only courses with CursoOficial other than 0 are considered, and First throws when no
        ' such course has this internal code.
        Dim curso As DALENSINOBASICO.Curso = DALENSINOBASICO.DB.Select().From([DALENSINOBASICO].[Curso].Schema).Where([DALENSINOBASICO].[Curso].Columns.Codigo_Interno).IsEqualTo(codInterno).[And]([DALENSINOBASICO].[Curso].Columns.CursoOficial).IsNotEqualTo(0).ExecuteAsCollection(Of DALENSINOBASICO.CursoCollection)().First
        'Obter a matriz do curso
        Dim matriz As DataTable = DALENSINOBASICO.DB.Select(
     [DALENSINOBASICO].[MatrizCurricular].Columns.Pk_MatrizCurricular,
     [DALENSINOBASICO].[MatrizCurricular].Columns.Fk_Disciplina,
     [DALENSINOBASICO].[MatrizCurricular].Columns.Fk_GrupoOpcaoDisciplinar,
     [DALENSINOBASICO].[CorrespondenciaTipoDisciplinasSecundario].Columns.Fk_TipoDisciplina).From([DALENSINOBASICO].[MatrizCurricular].Schema).InnerJoin([DALENSINOBASICO].[CorrespondenciaTipoDisciplinasSecundario].Fk_MatrizCurricularColumn, [DALENSINOBASICO].[MatrizCurricular].Pk_MatrizCurricularColumn).Where([DALENSINOBASICO].[MatrizCurricular].Columns.Fk_Curso).IsEqualTo(curso.Pk_Curso).ExecuteDataSet.Tables(0)

        ' All of the student's qualification records are loaded once, and the same list is used
        ' for both the duplicate check and the choice of the active record.
        Dim lista As List(Of DALIDENT.HabilitacoesSecundario) = (New DALIDENT.HabilitacoesSecundarioCollection()).[Where](DALIDENT.HabilitacoesSecundario.Columns.Fk_Aluno, idAluno).Load.GetList
        Dim habilitacao As DALIDENT.HabilitacoesSecundario = lista.Find(Function(x) x.CodigoInternoCurso = codInterno)


        ' When a qualification already matches this course code, nothing is built and the method
        ' returns Nothing.
        If habilitacao Is Nothing Then
            ' The active record, if any, supplies the grades; Find returns Nothing when there is
            ' none, and then the grade list stays empty.
            Dim habilitacaoATrabalhar As DALIDENT.HabilitacoesSecundario = lista.Find(Function(x) x.Activo = True)

            Dim listaNotas As New List(Of DALIDENT.HabilitacoesSecundarioNota)
            If habilitacaoATrabalhar IsNot Nothing Then listaNotas = (New DALIDENT.HabilitacoesSecundarioNotaCollection()).[Where](DALIDENT.HabilitacoesSecundarioNota.Columns.Fk_HabilitacoesSecundario, habilitacaoATrabalhar.Pk_HabilitacoesSecundario).Load.GetList


            ' The distinct discipline ids let all discipline names be fetched in a single In
            ' query, so there is no query per matrix row.
            Dim listaDisciplinasDaMatriz As List(Of Integer) = matriz.Distinct(Of Integer)(DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina)
            Dim listaDisciplinas As List(Of DALENSINOBASICO.Disciplina) = DALENSINOBASICO.DB.Select().From([DALENSINOBASICO].[Disciplina].Schema).Where([DALENSINOBASICO].[Disciplina].Columns.Pk_Disciplina).[In](listaDisciplinasDaMatriz).ExecuteAsCollection(Of DALENSINOBASICO.DisciplinaCollection)().ToList()

            Dim dtoLista As New List(Of DTOHabilitacoesSecundarioNotasComCores)
            For Each matriculador As DataRow In matriz.Rows

                ' Columns that are missing or null read as 0, so a row without an option group
                ' counts as a core subject.
                Dim fk_disciplina As Integer = DataRows.Try(matriculador, DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina, 0)
                Dim fk_grupoOpcaoDisciplinar As Integer = DataRows.Try(matriculador, DALENSINOBASICO.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar, 0)


                Dim fk_tipoDisciplina As Integer = DataRows.Try(matriculador, DALENSINOBASICO.CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina, 0)


                Dim disciplina As DALENSINOBASICO.Disciplina = listaDisciplinas.Find(Function(x) x.Pk_Disciplina = fk_disciplina)
                Dim nome As String = ""
                If disciplina IsNot Nothing Then nome = disciplina.NomeExtenso

                ' Only option groups 25, 26 and 43 get a suffix, and rows in any other group keep
                ' the bare name.
                Select Case fk_grupoOpcaoDisciplinar
                    Case 25
                        nome &= " (LI)"
                    Case 26
                        nome &= " (LII)"
                    Case 43
                        nome &= " (LIII)"
                End Select


                Dim Nota10ano As String = ""
                Dim Nota11ano As String = ""
                Dim Nota12ano As String = ""


                ' A grade is reused only when discipline, option group and subject type all match
                ' the matrix row.
                Dim notaHabilitacao As DALIDENT.HabilitacoesSecundarioNota = listaNotas.Find(Function(x) x.Fk_Disciplina = fk_disciplina And x.Fk_GrupoOpcaoDisciplinar = fk_grupoOpcaoDisciplinar And x.Fk_TipoDisciplina = fk_tipoDisciplina)

                ' A row in an option group is kept only if the active qualification has a grade
                ' for it, while group-0 rows are always kept. For example, discipline 7 in group
                ' 26 with no matching grade is dropped, but with Nota10Ano "15" it appears as
                ' "Name (LII)" with 10th-year grade 15.
                If notaHabilitacao Is Nothing And fk_grupoOpcaoDisciplinar <> 0 Then
                Else
                    If notaHabilitacao IsNot Nothing Then Nota10ano = notaHabilitacao.Nota10Ano
                    ' Only the 10th-year grade is carried over, and the 11th- and 12th-year grades
                    ' stay empty.
                    dtoLista.Add(New DTOHabilitacoesSecundarioNotasComCores(0, 0, fk_disciplina, nome, Nota10ano, Nota11ano, Nota12ano, "", fk_grupoOpcaoDisciplinar, "", "", New Date(1900, 1, 1), fk_tipoDisciplina, Nota10ano, Nota11ano, Nota12ano, 0, False, Validacao.Correcto, Validacao.Correcto, Validacao.Correcto, Validacao.Correcto, Validacao.Correcto, Validacao.Correcto, False, False, False, False))

                End If
            Next
            Dim temp2 As New HabilitacoesService
            Return New DTOHabilitacoesSecundario(0, idAluno, 5, curso.Pk_Curso, curso.Nome, "", "", "", "", "", "", 0, "", dtoLista, True, False, False, 0, False, "", "", "", "", New Date(1900, 1, 1), 0.0, 0.0, False, False, "", "", "", "", "", "", "", "", "", False, False, 0)
        Else
            Return Nothing
        End If


    End Function


End Class
End Namespace
