Namespace DALDTOs
''' <summary>
''' A staff member of the personnel records to synchronise with the users and teachers: contacts,
''' whether a teacher, active, the user linked, and whether the teacher has to be created.
''' </summary>
Public Class DTODocenteSinc
    Public Property NumProc As Integer
    Public Property Nome As String
    Public Property NIF As String
    Public Property EmailGalmelioPessoal As String
    Public Property ContactosGalmelioPessoal As String
    Public Property NumeroIdentificacao As String
    Public Property Docente As Boolean
    Public Property Activo As Boolean
    Public Property FK_Utilizador As Integer
    Public Property PK_Escola As Integer
    Public Property CriarNovo As Boolean
End Class
End Namespace
