Imports TalroZo.DALDTOs

Namespace EnsinoBasico
Partial Public Class MatriculasNovoLayoutService

    ''' <summary>
    ''' The class's students as TurmaService.DaListaAlunosTurma lists them, each with its guardian's
    ''' name (NomeEncEducacao, "" when the enrolment names no known guardian).
    ''' </summary>
    Public Function DaListaAlunosTurmaComEncEducacao(pkTurma As Integer) As List(Of DTOAlunosTurma)
        Dim alunos = New TurmaService().DaListaAlunosTurma(pkTurma)
        Dim encEdc = UtilService.HashEncEdc(alunos.Select(Function(a) a.PK_EncEdc).Distinct().ToList())
        For Each aluno In alunos
            aluno.NomeEncEducacao = If(encEdc.ContainsKey(aluno.PK_EncEdc), encEdc(aluno.PK_EncEdc).Nome, "")
        Next
        Return alunos
    End Function

End Class
End Namespace
