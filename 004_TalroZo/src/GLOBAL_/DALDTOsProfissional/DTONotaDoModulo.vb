' Holds one module's grade and status fields as plain properties with no logic.
Namespace GLOBAL_.DALDTOsProfissional
Public Class DTONotaDoModulo
    Property Pk_LinhaMatriculaModulo As Integer
    Property codigoModulo As String
    Property NomeModulo As String
    Property AnoDoModulo As String
    Property NotaDoModulo As Double
    ''' <summary>
    ''' Dates here are plain strings, so their format is not checked.
    ''' </summary>
    Property DataNota As String
    Property Ordem As Integer
    Property ProvaRecuperacao As Boolean
    Property notaPorEquivalencia As Boolean
    Property FKSituacaoModulo As Integer
    Property DataSituacaoModulo As String
    Property SituacaoDaDisciplina As String
End Class

End Namespace
