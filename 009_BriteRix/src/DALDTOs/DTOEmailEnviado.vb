' Records one sent e-mail: its sender, recipient, subject, body and attachments, the class,
' teacher and program type it belongs to, and whether the send succeeded. Two constructors exist.
' The longer one runs the shorter one first and then adds the error text and the enrolment key, so
' both paths fill the same thirteen core properties the same way.
Namespace DALDTOs
Public Class DTOEmailEnviado
    Public Property PK_EmailEnviado As Integer
    Public Property Tipo_Programa As String
    Public Property FK_Turma As Integer
    Public Property FK_Professor As Integer
    Public Property NIF_Professor As Integer
    Public Property Data_Envio As String
    Public Property Email_De As String
    Public Property Email_Para As String
    Public Property Assunto_Email As String
    Public Property Texto_Email As String
    Public Property Nome_Destinatario As String
    Public Property Envio_Sucesso As Boolean
    Public Property Anexos_Email As List(Of DTOAnexoEmail)
    ''' <summary>
    ''' The send's error text ("" when it went out).
    ''' </summary>
    Public Property _ErroEnvio As String
    ''' <summary>
    ''' The enrolment the e-mail was about (0 when none).
    ''' </summary>
    Public Property FK_Matricula As Integer

    ''' <summary>
    ''' Leaves _ErroEnvio as Nothing and FK_Matricula as 0, since neither is set here. Anexos_Email
    ''' keeps the caller's list itself, so adding to that list later changes this record too.
    ''' </summary>
    Public Sub New(ByVal PKEmailEnviado As Integer, ByVal TipoPrograma As String, ByVal FKTurma As Integer, ByVal FKProfessor As Integer, ByVal NIFProfessor As Integer, ByVal DataEnvio As String, ByVal EmailDe As String, ByVal EmailPara As String, ByVal AssuntoEmail As String, ByVal TextoEmail As String, ByVal NomeDestinatario As String, ByVal EnvioSucesso As Boolean, ByVal AnexosEmail As List(Of DTOAnexoEmail))
        PK_EmailEnviado = PKEmailEnviado
        Tipo_Programa = TipoPrograma
        FK_Turma = FKTurma
        FK_Professor = FKProfessor
        NIF_Professor = NIFProfessor
        Data_Envio = DataEnvio
        Email_De = EmailDe
        Email_Para = EmailPara
        Assunto_Email = AssuntoEmail
        Texto_Email = TextoEmail
        Nome_Destinatario = NomeDestinatario
        Envio_Sucesso = EnvioSucesso
        Anexos_Email = AnexosEmail
    End Sub

    ''' <summary>
    ''' Parameter order differs from the shorter overload: ErroEnvio comes before AnexosEmail, and
    ''' FKMatricula is last, so positional calls must follow this order.
    ''' </summary>
    Public Sub New(ByVal PKEmailEnviado As Integer, ByVal TipoPrograma As String, ByVal FKTurma As Integer, ByVal FKProfessor As Integer, ByVal NIFProfessor As Integer, ByVal DataEnvio As String, ByVal EmailDe As String, ByVal EmailPara As String, ByVal AssuntoEmail As String, ByVal TextoEmail As String, ByVal NomeDestinatario As String, ByVal EnvioSucesso As Boolean, ByVal ErroEnvio As String, ByVal AnexosEmail As List(Of DTOAnexoEmail), ByVal FKMatricula As Integer)
        Me.New(PKEmailEnviado, TipoPrograma, FKTurma, FKProfessor, NIFProfessor, DataEnvio, EmailDe, EmailPara, AssuntoEmail, TextoEmail, NomeDestinatario, EnvioSucesso, AnexosEmail)
        _ErroEnvio = ErroEnvio
        FK_Matricula = FKMatricula
    End Sub

End Class
End Namespace
