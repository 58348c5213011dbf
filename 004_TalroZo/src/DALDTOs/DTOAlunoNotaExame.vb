' Carries one row of values, which the constructor puts into auto-implemented properties that stay
' publicly writable afterwards. Nothing is validated or derived, so callers read back exactly the
' integers, string and flag they passed in.
Imports TalroZo.DALDTOs

Namespace DALDTOs

    Public Class DTOAlunoNotaExame

        ''' <summary>
        ''' Takes its arguments in the same order as the properties are declared below.
        ''' </summary>
        Public Sub New(ByVal processo As Integer, ByVal pkAluno As Integer, ByVal aluno As String, ByVal externo As Boolean, ByVal nota1fase As Integer, ByVal nota2fase As Integer, ByVal fkNivelEnsino As Integer)
            Me.Processo = processo
            Me.PK_Aluno = pkAluno
            Me.Aluno = aluno
            Me.Externo = externo
            Me.Nota1Fase = nota1fase
            Me.Nota2Fase = nota2fase
            Me.FK_NivelEnsino = fkNivelEnsino
        End Sub

        Public Property Processo As Integer
        Public Property PK_Aluno As Integer
        Public Property Aluno As String
        Public Property Externo As Boolean
        Public Property Nota1Fase As Integer
        Public Property Nota2Fase As Integer
        Public Property FK_NivelEnsino As Integer

    End Class

End Namespace
