''' <summary>
''' Holds one message with its text, timestamp, DoAluno flag and attachment list, and TemAnexos
''' reports whether any attachments exist.
''' </summary>
Public Class AdendaMensagem
    Public Property IdAlunoAdenda As Integer
    Public Property Texto As String
    Public Property Data As DateTime
    Public Property DoAluno As Boolean
    Public Property Anexos As List(Of AdendaMensagemAnexo) = New List(Of AdendaMensagemAnexo)
    ''' <summary>
    ''' Checks for Nothing first because the full constructor stores whatever list it receives,
    ''' which can be Nothing.
    ''' </summary>
    Public ReadOnly Property TemAnexos As Boolean
        Get
            Return Anexos IsNot Nothing AndAlso Anexos.Any()
        End Get
    End Property

    Public Sub New(idAlunoAdenda As Integer, texto As String, data As DateTime, doAluno As Boolean)
        ' Passes a fresh empty list so objects built this way start with a non-null, empty Anexos.
        MyClass.New(idAlunoAdenda, texto, data, doAluno, New List(Of AdendaMensagemAnexo))
    End Sub

    Public Sub New(idAlunoAdenda As Integer, texto As String, data As DateTime, doAluno As Boolean, anexos As List(Of AdendaMensagemAnexo))
        Me.IdAlunoAdenda = idAlunoAdenda
        Me.Texto = texto
        Me.Data = data
        Me.DoAluno = doAluno
        ' Keeps the caller's list reference rather than a copy, so later changes to that list show
        ' up here.
        Me.Anexos = anexos
    End Sub
End Class

Public Class AdendaMensagemAnexo
    Public Property Id As Integer
    Public Property Nome As String
    Public Property ContentBytes As Byte()

End Class
