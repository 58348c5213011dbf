' Plain data holders for a message concerning one student, its sender and its recipient, plus
' flattened summaries of grouped messages and recipients for menus. The full message type has four
' chained constructors. Those without an ID pass 0 for it. Those taking flat sender and recipient
' fields build both objects first. All of them end at the constructor that assigns the properties.
' The recipient type adds one check, IsProprio, on its relationship text; the other classes hold
' values only and share no state.
Imports MilaLia.Core.Shared
''' <summary>
''' Summary row for a group of messages shown in a menu; NumeroDestinatarios is a plain stored
''' count, not computed from any list here.
''' </summary>
Public Class MensagemAlunoAgrupadaParaMenu
    Public Property IDMensagemAgrupado As String
    Public Property Anotacao As String
    Public Property Titulo As String
    Public Property Mensagem As String
    Public Property DataEnvio As DateTime
    Public Property NumeroDestinatarios As Integer
End Class
''' <summary>
''' Flattened recipient row for menus, holding only text fields, unlike
''' MensagemAlunoAppDestinatario.
''' </summary>
Public Class DestinatarioParaMenu
    Public Property Email As String
    Public Property Aluno As String
    Public Property Parentesco As String
End Class
Public Class MensagemAlunoApp
#Region "Properties"
    Public Property IDMensagem As Integer
    Public Property IDMensagemAgrupado As String
    Public Property Anotacao As String
    Public Property IDInterno As String
    Public Property AnoLetivo As Integer
    Public Property IdAluno As Integer
    Public Property NomeAluno As String
    Public Property NumeroProcesso As Integer
    Public Property Titulo As String
    Public Property SubTitulo As String
    Public Property Mensagem As String
    Public Property FK_Turma As Integer
    Public Property FK_Matricula As Integer
    Public Property DataEnvio As DateTime
    Public Property AplicacaoOrigem As AppItem
    Public Property Recebida As Boolean
    ''' <summary>
    ''' Nullable and independent of Recebida; no constructor checks that the two agree.
    ''' </summary>
    Public Property RecebidaEm As DateTime?
    Public Property Emissor As MensagemAlunoAppEmissor
    Public Property Destinatario As MensagemAlunoAppDestinatario
    ''' <summary>
    ''' Every other constructor ends here; it assigns all properties except NomeAluno,
    ''' NumeroProcesso and FK_Matricula, which stay Nothing or 0 unless set afterwards.
    ''' </summary>
    Public Sub New(idMensagem As Integer, guidInterno As String, anoLetivo As Integer, idAluno As Integer, titulo As String, subTitulo As String, msg As String, dataEnvio As DateTime, aplicacaoOrig As AppItem, fkTurma As Integer, emissor As MensagemAlunoAppEmissor, destinatario As MensagemAlunoAppDestinatario, recebida As Boolean, recebidaEm As Date?, idMensagemAgrupada As String, anotacao As String)
        Me.IDMensagem = idMensagem
        Me.IDInterno = guidInterno
        Me.AnoLetivo = anoLetivo
        Me.IdAluno = idAluno
        Me.Titulo = titulo
        Me.SubTitulo = subTitulo
        Me.Mensagem = msg
        Me.DataEnvio = dataEnvio
        Me.AplicacaoOrigem = aplicacaoOrig
        Me.FK_Turma = fkTurma
        Me.Recebida = recebida
        Me.RecebidaEm = recebidaEm
        Me.Emissor = emissor
        Me.Destinatario = destinatario
        Me.IDMensagemAgrupado = idMensagemAgrupada
        Me.Anotacao = anotacao
    End Sub
    Public Sub New(guidInterno As String, anoLetivo As Integer, idAluno As Integer, titulo As String, subTitulo As String, msg As String, dataEnvio As DateTime, aplicacaoOrig As AppItem, fkTurma As Integer, emissor As MensagemAlunoAppEmissor, destinatario As MensagemAlunoAppDestinatario, recebida As Boolean, recebidaEm As Date?, idMensagemAgrupada As String, anotacao As String)
        ' Same as the constructor above but with IDMensagem fixed at 0, for callers that have no
        ' message ID.
        Me.New(0, guidInterno, anoLetivo, idAluno, titulo, subTitulo, msg, dataEnvio, aplicacaoOrig, fkTurma, emissor, destinatario, recebida, recebidaEm, idMensagemAgrupada, anotacao)
    End Sub
    ' Entity Constructor
    Public Sub New(idMensagem As Integer, guidInterno As String, anoLetivo As Integer, idAluno As Integer, titulo As String, subTitulo As String, msg As String, dataEnvio As DateTime, aplicacaoOrig As AppItem, fkTurma As Integer, emissor_IdUtilizador As Integer, emissor_TipoUtilizador As String, emissor_idProfessor As Integer, emissor_nifProfessor As String, dest_Email As String, dest_IdParentesco As Integer, dest_Parentesco As String, dest_IdEE As Integer, recebida As Boolean, recebidaEm As Date?, idMensagemAgrupada As String, anotacao As String)
        ' Builds the sender and recipient from flat values; the recipient always gets IsEE and
        ' RecebeMesmaInfoEE set to False and dest_IdEE as PK_EE. So an object built here never
        ' reports IsEE as True, even when PK_EE is nonzero.
        Me.New(idMensagem, guidInterno, anoLetivo, idAluno, titulo, subTitulo, msg, dataEnvio, aplicacaoOrig, fkTurma, New MensagemAlunoAppEmissor(emissor_IdUtilizador, emissor_TipoUtilizador, emissor_idProfessor, emissor_nifProfessor), New MensagemAlunoAppDestinatario(dest_Email, dest_IdParentesco, dest_Parentesco, False, dest_IdEE, False), recebida, recebidaEm, idMensagemAgrupada, anotacao)
    End Sub
    Public Sub New(guidInterno As String, anoLetivo As Integer, idAluno As Integer, titulo As String, subTitulo As String, msg As String, dataEnvio As DateTime, aplicacaoOrig As AppItem, fkTurma As Integer, emissor_IdUtilizador As Integer, emissor_TipoUtilizador As String, emissor_idProfessor As Integer, emissor_nifProfessor As String, dest_Email As String, dest_IdParentesco As Integer, dest_Parentesco As String, dest_IdEE As Integer, recebida As Boolean, recebidaEm As Date?, idMensagemAgrupada As String, anotacao As String)
        ' Flat-field variant with IDMensagem 0; it delegates to the constructor above, so the same
        ' recipient defaults apply.
        Me.New(0, guidInterno, anoLetivo, idAluno, titulo, subTitulo, msg, dataEnvio, aplicacaoOrig, fkTurma, emissor_IdUtilizador, emissor_TipoUtilizador, emissor_idProfessor, emissor_nifProfessor, dest_Email, dest_IdParentesco, dest_Parentesco, dest_IdEE, recebida, recebidaEm, idMensagemAgrupada, anotacao)

    End Sub


#End Region

End Class
Public Class MensagemAlunoAppDestinatario
    Public Property Email As String
    Public Property IdParentesco As Integer
    Public Property Parentesco As String
    Public Property RecebeMesmaInfoEE As Boolean
    Public Property IsEE As Boolean
    Public Property PK_EE As Integer
    Public Sub New(email As String, idParentesco As Integer)
        ' Leaves Parentesco empty, so IsProprio returns False for recipients built this way; PK_EE
        ' is 0 and both flags are False.
        Me.New(email, idParentesco, String.Empty, False, 0, False)
    End Sub
    Public Sub New(email As String, idParentesco As Integer, parentesco As String, isEE As Boolean, pkEE As Integer, recebeMesmaInfoEE As Boolean)
        Me.Email = email
        Me.IdParentesco = idParentesco
        Me.Parentesco = parentesco
        Me.IsEE = isEE
        Me.PK_EE = pkEE
        Me.RecebeMesmaInfoEE = recebeMesmaInfoEE
    End Sub

    ''' <summary>
    ''' True only when Parentesco, lowercased with the current culture, equals "próprio". For
    ''' example "Próprio" and "PRÓPRIO" both give True, while "proprio" without the accent gives
    ''' False.
    ''' </summary>
    Public Function IsProprio() As Boolean
        ' Guards Nothing, empty and whitespace text so ToLower is never called on Nothing.
        If String.IsNullOrWhiteSpace(Me.Parentesco) Then Return False
        Return (Me.Parentesco.ToLower() = "próprio")
    End Function
End Class
Public Class MensagemAlunoAppEmissor
    Public Property IdUtilizador As Integer
    Public Property TipoUtilizador As String
    Public Property IdProfessor As Integer  ' Caso tenha sido enviado por um professor
    Public Property NifProfessor As String
    Public Sub New(idUtilizador As Integer, tipoUtilizador As String, idProfessor As Integer, nifProfessor As String)
        Me.IdUtilizador = idUtilizador
        Me.TipoUtilizador = tipoUtilizador
        Me.IdProfessor = idProfessor
        Me.NifProfessor = nifProfessor
    End Sub
End Class
''' <summary>
''' Groups a student's identifying and class data with the recipients for that student;
''' Destinatarios is not initialized and is Nothing until assigned.
''' </summary>
Public Class AlunoEDestinatarios
    Public Property IdAluno As Integer
    Public Property Processo As Integer
    Public Property NumeroOrdem As Integer
    Public Property NomeAluno As String
    Public Property IsEnabled As Boolean
    Public Property Destinatarios As List(Of MensagemAlunoAppDestinatario)
    Public Property Escola As String
    Public Property Turma As String
    Public Property Escalao As String
    Public Property IdMatricula As Integer
End Class
