' Carries one record's fields between layers as plain auto-properties, with no logic or
' validation.
Namespace GLOBAL_.DALDTOsProfissional
Public Class DTODetalhesAlunoFCTSumarios

    Public Property idSumario As Integer
    Public Property idMatriculaFCTAluno As Integer
    Public Property NomeEmpresa As String
    Public Property NomeMonitor As String
    Public Property DataSumario As DateTime
    Public Property TextoSumario As String
    ''' <summary>
    ''' TipoSumario text and the FK_TipoSumario key are set independently; nothing here keeps them
    ''' consistent.
    ''' </summary>
    Public Property TipoSumario As String
    Public Property HoraInicio As String
    Public Property HoraFim As String
    Public Property FK_TipoSumario As Integer
End Class
End Namespace
