' Reads, saves and deletes per-student discipline parameter records, each tied to a class, a
' curricular offer and a curricular matrix. GetListaAlunosDisciplinasMISI_Matriculados merges the
' stored records with the students currently enrolled in the class offer, and
' SaveListaAlunosDisciplinasMISI writes such a list back. GetParametroDisciplinaTurmaMISIAluno
' reads stored records for several classes at once and adds each matrix's discipline. The class
' keeps no fields, so all shared state lives in the database.
Imports System.Web
Imports BriteRix.DAL
Imports TalroZo.DALDTOs
Imports SubSonic
Imports MilaLia.Core
Imports MilaLia.Core.Services
Imports MilaLia.Core.Shared
Imports MilaLia.Core.Extensions.Data
Imports InovarDal.DALIDENT


Namespace GLOBAL_.Profissional
Public Class ProfissionalMisiService


    ''' <summary>
    ''' Each DTO is turned into an entity built from its PK_DisciplinaTurmaMISIAluno. The class,
    ''' offer and matrix keys come only from the arguments, so a list loaded for one class must be
    ''' saved with those same three keys. UtilizadorLOG is passed to every Save.
    ''' </summary>
    Sub SaveListaAlunosDisciplinasMISI(FKTurma As Integer, FKOfertaCurricular As Integer, FKMatrizCurricular As Integer, L As List(Of DTODisciplinaTurmaMISIAluno), UtilizadorLOG As String)
        For Each itemDisciplinaAluno In L
            Dim item As New DisciplinaTurmaMISIAluno(itemDisciplinaAluno.PK_DisciplinaTurmaMISIAluno)
            item.Fk_Turma = FKTurma
            item.Fk_OfertaCurricular = FKOfertaCurricular
            item.Fk_MatrizCurricular = FKMatrizCurricular
            item.Fk_Matricula = itemDisciplinaAluno.FK_Matricula

            item.ParametroDisciplina = itemDisciplinaAluno.Nome_Parametro
            item.Save(UtilizadorLOG)
        Next
    End Sub

    ''' <summary>
    ''' Deletes a single record by its primary key and does not check which class or offer it
    ''' belongs to.
    ''' </summary>
    Sub DeleteAlunoDisciplinaMISI(IDAlunoDisciplinaMisi As Integer)
        ActiveRecord(Of DisciplinaTurmaMISIAluno).Delete(IDAlunoDisciplinaMisi)
    End Sub

    ''' <summary>
    ''' Enrolled students are the LinhaMatricula rows of the given class and offer whose
    ''' SituacaoMatricula abbreviation matches "X" through Like. The pattern has no wildcard, so
    ''' only that abbreviation qualifies. The matrix key does not restrict this enrolment query.
    ''' </summary>
    Function GetListaAlunosDisciplinasMISI_Matriculados(idTurma As Integer, idOfertaCurricular As Integer, idMatrizCurricular As Integer) As List(Of DTODisciplinaTurmaMISIAluno)
        Dim L As New List(Of DTODisciplinaTurmaMISIAluno)

        'Select que permite verificar se a turma possui alunos

        Dim dsAlunos = DB.Select(Matricula.Columns.Pk_Matricula, Matricula.Columns.Fk_Aluno, Matricula.NumeroOrdemTurmaColumn.QualifiedName).
            From(LinhaMatricula.Schema).
            InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn).
            InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn).
            InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).
            InnerJoin(SituacaoMatricula.Pk_SituacaoMatriculaColumn, LinhaMatricula.Fk_SituacaoMatriculaColumn).
            Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(idTurma).
            And(OfertaCurricular.Columns.Pk_OfertaCurricular).IsEqualTo(idOfertaCurricular).
            And(SituacaoMatricula.Columns.Abreviatura).Like("X").
            ExecuteDataSet()

        ' Stored parameter records are filtered on all three keys, including the matrix, and
        ' joined to Matricula to get the student and the order number in the class.
        Dim dsParametrosDisciplinas = DB.Select(DisciplinaTurmaMISIAluno.Columns.Pk_DisciplinaTurmaMISIAlunos,
                                              DisciplinaTurmaMISIAluno.Columns.Fk_Matricula,
                                              DisciplinaTurmaMISIAluno.Columns.ParametroDisciplina,
                                               Matricula.Columns.Fk_Aluno, Matricula.NumeroOrdemTurmaColumn.QualifiedName).
        From(DisciplinaTurmaMISIAluno.Schema).
            InnerJoin(Matricula.Pk_MatriculaColumn, DisciplinaTurmaMISIAluno.Fk_MatriculaColumn).
            Where(DisciplinaTurmaMISIAluno.Columns.Fk_Turma).IsEqualTo(idTurma).
            And(DisciplinaTurmaMISIAluno.Columns.Fk_MatrizCurricular).IsEqualTo(idMatrizCurricular).
            And(DisciplinaTurmaMISIAluno.Columns.Fk_OfertaCurricular).IsEqualTo(idOfertaCurricular).
            ExecuteDataSet

        'Obtemos todos os alunos existentes nos parametros existentes
        For Each row As DataRow In dsParametrosDisciplinas.Tables(0).Rows

            Dim PkParametro As Integer = DataRows.Try(row, "Pk_DisciplinaTurmaMISIAlunos", 0)
            Dim FkAluno As Integer = DataRows.Try(row, "FK_Aluno", 0)
            Dim FkMatricula As Integer = DataRows.Try(row, "FK_Matricula", 0)
            Dim ParametroDisciplina As String = DataRows.Try(row, "ParametroDisciplina")
            Dim NumeroOrdem As Integer = DataRows.Try(row, "NumeroOrdemTurma", 0)

            ' The filter is built from an integer, so it always compares PK_Matricula numerically
            ' against the enrolled rows.
            Dim DtEncontrados_RelAlunoTurma = dsAlunos.Tables(0).Select("PK_Matricula = " & FkMatricula & "")

            ' A stored record is kept if its enrolment is still active or its parameter is not
            ' blank. For example, a record for matricula 7 that is missing from dsAlunos is
            ' dropped when its parameter is "" and kept when its parameter is "A".
            If (Not DtEncontrados_RelAlunoTurma Is Nothing) Then
                If DtEncontrados_RelAlunoTurma.Count = 0 Then
                    If String.IsNullOrWhiteSpace(ParametroDisciplina) Then Continue For
                End If
            Else
                Continue For
            End If

            ' An IdentAluno is loaded for each kept row, and it supplies the process number and
            ' the name.
            Dim itemAlunoTurma As New IdentAluno(FkAluno)
            L.Add(New DTODisciplinaTurmaMISIAluno(PkParametro, FkMatricula, itemAlunoTurma.NumeroProcesso,
                                      itemAlunoTurma.Nome, ParametroDisciplina, NumeroOrdem, ""))

        Next

        'Obtemos todos os alunos da turma e verificamos se existem na lista de L, caso nao estejam, são inseridos
        For Each RowMatricula As DataRow In dsAlunos.Tables(0).Rows
            Dim PK_Matricula As Integer = DataRows.Try(RowMatricula, "PK_Matricula", 0)
            ' Enrolments already covered by a stored record are skipped. The rest are added with
            ' key 0 and an empty parameter, so the result holds at most one entry per enrolled
            ' matricula.
            If L.Exists(Function(x) x.FK_Matricula = PK_Matricula) Then Continue For

            Dim fkAluno As Integer = DataRows.Try(RowMatricula, "FK_Aluno", 0)
            Dim IdentAluno1 As New IdentAluno(fkAluno)

            Dim NumeroOrdem As Integer = DataRows.Try(RowMatricula, "NumeroOrdemTurma", 0)

            L.Add(New DTODisciplinaTurmaMISIAluno(0, PK_Matricula, IdentAluno1.NumeroProcesso,
                                                         IdentAluno1.Nome, "", NumeroOrdem, ""))
        Next

        'Para a ordenação por nome ou numero de ordem
        Dim ProfAlunosOrder As IEnumerable(Of DTODisciplinaTurmaMISIAluno) = L.AsEnumerable()
        ' AsEnumerable returns the same List instance, so the sort helper receives L itself rather
        ' than a copy. Its keys are the name, the order number and the process number.
        API.Alunos.AlunosService.SetStudentsSorted(Of DTODisciplinaTurmaMISIAluno)(ProfAlunosOrder, Function(x) x.Nome_Aluno, Function(x) x.NumeroOrdem, Function(x) x.Numero_Processo, AppItem.Profissional, 1)

        Return L
    End Function


    Function GetParametroDisciplinaTurmaMISIAluno(LFKTurma As List(Of Integer)) As List(Of DTODisciplinaTurmaMISIAluno_Simple)

        Dim L As New List(Of DTODisciplinaTurmaMISIAluno_Simple)
        ' An empty class list returns at once, so no query is run with an empty IN clause.
        If LFKTurma.Count = 0 Then Return L
        Dim strSql As String = ""
        strSql = "SELECT D_DisciplinaTurmaMISIAlunos.FK_Turma, D_DisciplinaTurmaMISIAlunos.PK_DisciplinaTurmaMISIAlunos, "
        strSql += "D_DisciplinaTurmaMISIAlunos.FK_Matricula, D_DisciplinaTurmaMISIAlunos.ParametroDisciplina, C_MatrizCurricular.FK_Disciplina, C_MatrizCurricular.Pk_MatrizCurricular "
        strSql += "FROM D_DisciplinaTurmaMISIAlunos INNER JOIN "
        strSql += "C_MatrizCurricular ON D_DisciplinaTurmaMISIAlunos.FK_MatrizCurricular = C_MatrizCurricular.PK_MatrizCurricular "
        ' The class ids from LFKTurma go into the SQL text through BuildIN rather than as
        ' parameters.
        strSql += "WHERE (D_DisciplinaTurmaMISIAlunos.FK_Turma IN " & BuildIN(LFKTurma, "") & ") "

        Dim dt As DataTable = SQL.Q(BdItem.DB_PROFISSIONAL, strSql, SQL.EmptyParam)

        For Each row As DataRow In dt.Rows
            ' Missing values fall back to 0 or "". FK_Disciplina comes from the joined
            ' C_MatrizCurricular row, not from the record itself.
            L.Add(New DTODisciplinaTurmaMISIAluno_Simple(DataRows.Try(row, "PK_DisciplinaTurmaMISIAlunos", 0),
                                                         DataRows.Try(row, "FK_Turma", 0),
                                                         DataRows.Try(row, "FK_Matricula", 0),
                                                         DataRows.Try(row, "FK_Disciplina", 0),
                                                         DataRows.Try(row, "ParametroDisciplina", ""),
                                                         DataRows.Try(row, "Pk_MatrizCurricular", 0), ""))
        Next
        Return L
    End Function
    
End Class
End Namespace
