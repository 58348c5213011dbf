' Records one SMS that was sent: who sent it, to which student, guardian or number, what text was
' sent, when, through which account and whether it succeeded. The constructor fills every property
' positionally, and each property stays writable afterwards.
Namespace DALDTOs
Public Class DTOSMSEnviado

    Public Property PK_SMSEnviado As Integer
    Public Property Tipo_Programa As String

    Public Property FK_Turma As Integer
    Public Property FK_Aluno As Integer
    Public Property Nome_Aluno As String
    Public Property FK_EncarregadoEducacao As Integer

    Public Property FK_ProfessorEnviou As Integer
    ''' <summary>
    ''' The NIF is held as Integer, so any leading zeros are lost and non-digit characters cannot be
    ''' stored.
    ''' </summary>
    Public Property NIF_ProfessorEnviou As Integer

    ''' <summary>
    ''' Date here and the constructor's DateTime parameter are the same VB type, so the full time of
    ''' day is kept.
    ''' </summary>
    Public Property Data_Envio As Date
    Public Property Numero_Telemovel As String
    Public Property Texto_Mensagem As String
    Public Property Nome_Destinatario As String
    ''' <summary>
    ''' Outcome of the send attempt as given by the caller; False rows are still stored as records.
    ''' </summary>
    Public Property Envio_Sucesso As Boolean
    Public Property Nome_ContaSMS As String

    ''' <summary>
    ''' Fourteen positional arguments, several of them adjacent Integer or String values, so a
    ''' swapped argument compiles silently.
    ''' </summary>
    Public Sub New(PKSMSEnviado As Integer, TipoPrograma As String, FKTurma As Integer, FKAluno As Integer, NomeAluno As String, FKEncarregadoEducacao As Integer, FKProfessorEnviou As Integer, NIFProfessorEnviou As Integer, DataEnvio As DateTime, NumeroTelemovel As String, TextoMensagem As String, NomeDestinatario As String, EnvioSucesso As Boolean, NomeContaSMS As String)
        PK_SMSEnviado = PKSMSEnviado
        Tipo_Programa = TipoPrograma
        FK_Turma = FKTurma
        FK_Aluno = FKAluno
        Nome_Aluno = NomeAluno
        FK_EncarregadoEducacao = FKEncarregadoEducacao
        FK_ProfessorEnviou = FKProfessorEnviou
        NIF_ProfessorEnviou = NIFProfessorEnviou
        Data_Envio = DataEnvio
        Numero_Telemovel = NumeroTelemovel
        Texto_Mensagem = TextoMensagem
        Nome_Destinatario = NomeDestinatario
        Envio_Sucesso = EnvioSucesso
        Nome_ContaSMS = NomeContaSMS
    End Sub

End Class
End Namespace
