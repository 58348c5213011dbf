' Holds one notification with its keys, date, time text, type, subject, attachment flag and body,
' all set by the single constructor.
Namespace DALDTOs
Public Class DTONotificacoes
    Public Property Pk_ProfessorPro As Integer
    ''' <summary>
    ''' Hora is a String kept apart from Data, and nothing here combines them or checks them against
    ''' each other.
    ''' </summary>
    Public Property Hora As String
    Public Property Pk_Notificacao As Integer
    Public Property Fk_ProfessorAlunos As Integer
    Public Property Data As Date
    Public Property Tipo As String
    Public Property Assunto As String
    Public Property Anexos As Boolean
    Public Property Notificacao As String


    ''' <summary>
    ''' Argument order differs from property order: temAnexos comes before the subject and the time
    ''' text comes last, so positional callers must follow this signature.
    ''' </summary>
    Public Sub New(idNotificacao As Integer, idProfessorAlunos As Integer, idProfessorPro As Integer, dataNotificacao As Date, tipoNotificacao As String, temAnexos As Boolean, assuntoNotificacao As String, textoNotificacao As String, horaNotificacao As String)

        Pk_Notificacao = idNotificacao
        Fk_ProfessorAlunos = idProfessorAlunos
        Pk_ProfessorPro = idProfessorPro
        Data = dataNotificacao
        Tipo = tipoNotificacao
        Assunto = assuntoNotificacao
        Anexos = temAnexos
        Notificacao = textoNotificacao
        Hora = horaNotificacao
    End Sub

End Class
End Namespace
