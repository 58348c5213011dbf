' Holds an import's outcome: a count of imported lines plus lists of error and warning messages.
Namespace Pessoal
    Public Class DTOResultadoImportacaoPessoal
        Public Property LinhasImportadas As Integer = 0
        ''' <summary>
        ''' Both lists start empty, so callers can add messages straight away.
        ''' </summary>
        Public Property Erros As List(Of String) = New List(Of String)
        Public Property Avisos As List(Of String) = New List(Of String)
    End Class
End Namespace
