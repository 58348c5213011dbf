' Builds the list of PAP students a teacher may see in a class. The class's course director gets
' every enrolled student of it. Any other teacher gets the students they supervise there, merged
' with those the second service returns for that teacher and school year, without repeating a
' student.
Imports BriteRix
Imports BriteRix.DALDTOs

Namespace GLOBAL_.Profissional
Public Class ProfissionalPAPService
    Private Shared ServicoTurma As New DAL.TurmaService
    Private Shared ServicoTurmaW As New DAL.TurmaWebService


    Public Shared Function GetLista(ByVal IDTurma As Integer, ByVal IDProfessor As Integer, ByVal AnoLetivoInteiro As Integer) As List(Of DTOAlunosPAP)

        Dim RetornoListaAlunosPap = New List(Of DTOAlunosPAP)
        Dim ListaAlunosPap As List(Of DTOAlunosPAP)
        ListaAlunosPap = ServicoTurma.DaListaAlunosPAP(IDTurma)
        Dim IDsTURMAS As New List(Of Int32)
        ' A zero class or teacher id skips the director check and falls through to the supervisor
        ' filter.
        If Not (IDTurma = 0 Or IDProfessor = 0) Then
            Dim T As New DAL.Turma(IDTurma)

            If T.Fk_ProfessorDirectorCursoHasValue Then
                If T.Fk_ProfessorDirectorCurso = IDProfessor Then
                    ListaAlunosPap.ForEach(Sub(s)
                                               ' Rows with a zero PAP enrolment key are left out on
                                               ' both paths.
                                               If s.PK_MatriculaAlunoPAP <> 0 Then
                                                   IDsTURMAS.Add(s.FK_Aluno)
                                                   RetornoListaAlunosPap.Add(s)
                                               End If

                                           End Sub)
                    Return RetornoListaAlunosPap
                End If
            End If

        End If

        ListaAlunosPap.ForEach(Sub(s)
                                   If s.FK_Orientador = IDProfessor And s.PK_MatriculaAlunoPAP <> 0 Then
                                       IDsTURMAS.Add(s.FK_Aluno)
                                       RetornoListaAlunosPap.Add(s)
                                   End If
                               End Sub)
        ListaAlunosPap = ServicoTurmaW.DaListaAlunosPAP_DoProfessor(IDTurma, AnoLetivoInteiro, IDProfessor)
        ListaAlunosPap.ForEach(Sub(s)
                                   ' Students already taken from the class list are skipped by
                                   ' FK_Aluno, so each appears once.
                                   If s.FK_Orientador = IDProfessor And s.PK_MatriculaAlunoPAP <> 0 And Not IDsTURMAS.Contains(s.FK_Aluno) Then
                                       RetornoListaAlunosPap.Add(s)
                                   End If
                               End Sub)

        Return RetornoListaAlunosPap

    End Function

End Class
End Namespace
