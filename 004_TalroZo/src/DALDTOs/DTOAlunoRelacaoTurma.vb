Namespace DALDTOs
''' <summary>
''' A student on a class's photo sheet: order number, process number, photo, name and the short label
''' of the enrolment situation.
''' </summary>
Public Class DTOAlunoRelacaoTurma
    Public Property Numero As Integer
    Public Property Processo As Integer
    Public Property Foto As Byte()
    Public Property Nome As String
    Public Property Situacao As String
End Class
End Namespace
