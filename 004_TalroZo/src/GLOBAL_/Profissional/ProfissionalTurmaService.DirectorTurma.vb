Namespace GLOBAL_.Profissional

    Partial Public Class ProfissionalTurmaService

        ''' <summary>
        ''' The e-mail of the vocational class's director, as TurmaServiceNovoLayout.DaEmailDirectorTurma reads it for
        ''' a regular class; "" when the class has none.
        ''' </summary>
        Public Function DaEmailDirectorTurma(pkTurma As Integer) As String
            Dim turma As New BriteRix.DAL.Turma(pkTurma)
            If turma.Fk_ProfessorDirectorTurma <= 0 Then Return ""
            Return If(New InovarDal.DALIDENT.Professor(turma.Fk_ProfessorDirectorTurma).Email, "")
        End Function

    End Class

End Namespace
