' Plain data holder for one record's integer keys and display names; nothing here is computed or
' validated.
Namespace GLOBAL_.DALDTOsProfissional
Public Class DTOEstagio

    Public Property idMatriculaAlunoFCT As Integer
    Public Property Processo As Integer
    Public Property NumeroOrdem As Integer
    Public Property NomeAluno As String
    Public Property NomeEmpresa As String
    Public Property NomeMonitor As String
    Public Property ProfessorOrientador As String
    Public Property IDAluno As Integer

End Class
End Namespace
