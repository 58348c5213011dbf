' Carries one class's setting for IP validation of lesson summaries: the record key, the class
' key, the class name and the flag, all set by the constructor and writable afterwards.
Namespace DALDTOs
    Public Class DTOConfiguracaoIPsSumariosTurma
        Property PK_ConfiguracaoIPsSumariosTurma As Integer
        Property FK_Turma As Integer
        Property Turma As String
        Property UsaValidacaoIPS As Boolean
        Public Sub New(pk_ConfiguracaoIPsSumariosTurma As Integer, fk_Turma As Integer, turma As String, usaValidacaoIPS As Boolean)
            Me.PK_ConfiguracaoIPsSumariosTurma = pk_ConfiguracaoIPsSumariosTurma
            Me.FK_Turma = fk_Turma
            Me.Turma = turma
            Me.UsaValidacaoIPS = usaValidacaoIPS
        End Sub
    End Class
End Namespace
