' Holds one student's row of module grade data as plain auto-properties with no logic.
Namespace GLOBAL_.DALDTOsProfissional
Public Class DTONotaPorModulo
    Property NumOrdem As Integer
    Property FK_Aluno As Integer
    Property IDLinhaMatricula As Integer
    Property PK_LinhaMatriculaModulo As Integer
    Property ProvaRecuperacao As Boolean

    Property Processo As Integer
    Property Aluno As String
    Property Situacao As String
    Property Nota As Double
    Property NotaInicial As Double
    Property Data As String
    Property FKSituacaoModulo As Integer
    ''' <summary>
    ''' CritAv starts as the string "0"; every other property starts at its type's default (0, False
    ''' or Nothing).
    ''' </summary>
    Public Property CritAv As String = "0"
    Public Property NotaObs As String
End Class
End Namespace
