Imports InovarDal

Namespace EnsinoSecundario
Partial Public Class MatriculasService

    ''' <summary>
    ''' The student's active secondary qualification with only the subjects failed in the year fkAno (14 to 16:
    ''' 10º to 12º; the class's year when 0): those whose mark of that year is a number below 10, the secondary
    ''' pass mark on the 0-20 scale. Nothing when the student has no active qualification.
    ''' </summary>
    Public Function DaDisciplinasReprovadasDoAlunoAno(idAluno As Integer, fkAno As Integer, fkTurma As Integer) As DALDTOs.DTOHabilitacoesSecundario
        If fkAno = 0 AndAlso fkTurma > 0 Then fkAno = New DALENSINOBASICO.Turma(fkTurma).Fk_Ano

        ' The active qualification's curriculum, as HabilitacoesService.DaHabilitacaoActivaSecundario reads it.
        Dim idCurriculo As Integer = DALIDENT.DB.Select(DALIDENT.HabilitacoesSecundario.Columns.Fk_Curriculo) _
            .From(DALIDENT.HabilitacoesSecundario.Schema) _
            .Where(DALIDENT.HabilitacoesSecundario.Columns.Fk_Aluno).IsEqualTo(idAluno) _
            .And(DALIDENT.HabilitacoesSecundario.Columns.Activo).IsNotEqualTo(0) _
            .ExecuteScalar(Of Integer)()

        Dim hab = New GLOBAL_.AlunoService().DaHabilitacoesSecundario(idAluno, idCurriculo)
        If hab Is Nothing OrElse hab.Lista_Notas Is Nothing Then Return hab

        hab.Lista_Notas = hab.Lista_Notas.Where(Function(n) ReprovouNoAno(n, fkAno)).ToList()
        Return hab
    End Function

    ''' <summary>True when the subject's mark of the year (14: 10º, 15: 11º, 16: 12º) is a number below 10.</summary>
    Friend Shared Function ReprovouNoAno(nota As DALDTOs.DTOHabilitacoesSecundarioNotasComCores, fkAno As Integer) As Boolean
        Dim texto As String
        Select Case fkAno
            Case 14 : texto = nota.Nota10_Ano
            Case 15 : texto = nota.Nota11_Ano
            Case 16 : texto = nota.Nota12_Ano
            Case Else : Return False
        End Select
        Dim valor As Double
        If Not Double.TryParse(If(texto, "").Trim(), Globalization.NumberStyles.Number, Globalization.CultureInfo.InvariantCulture, valor) Then Return False
        Return valor < 10
    End Function

End Class
End Namespace
