' Stores and reads consultation requests, which are kept as JSON payloads in a separate ORM
' database, and optionally notifies administrative staff when one is saved. The request type is
' stored as an integer and converted to and from the Tipo enum by two paired Select Case maps over
' 1, 2 and 3. Saving serialises the caller's data object into JsonData. Reading deserialises it
' back into a type the caller chooses, together with the decoded Tipo. Each database call opens
' and disposes its own connection.
Imports System.Web.Security
Imports InovarDal
Imports MilaLia.Core
Imports MilaLia.Auxilio
Imports MilaLia.Core.Web
Imports MilaLia.Notificacoes
Imports MilaLia.Utilizadores
Imports TalroZo.GLOBAL_
Imports TalroZo.GLOBAL_.Mensagens
Imports Newtonsoft.Json
Imports ServiceStack.OrmLite

Namespace EnsinoSecundario
Public Class PedidosConsultaService
    ''' <summary>
    ''' Request types without a case yield two empty strings; both cancellation types share the same
    ''' text.
    ''' </summary>
    Public Shared Function GetAssuntoEMensagem(tipoRequerimento As Tipo) As Tuple(Of String, String)
        Dim assunto = ""
        Dim mensagem = ""

        Select Case tipoRequerimento
            Case Tipo.AnulacaoInscricao, Tipo.AnulacaoMatricula
                assunto = "Pedido de anulação de matrícula"
                mensagem = "Foi submetido, no Galmelio Consulta, um pedido de anulação de matrícula, que se encontra em anexo."
            Case Tipo.PedidoCertificado
                assunto = "Pedido de certificado de habilitações"
                mensagem = "Foi submetido, no Galmelio Consulta, um pedido de certificado, que se encontra em anexo."
        End Select
        Return Tuple.Create(assunto, mensagem)
    End Function

    ''' <summary>
    ''' Values other than 1 to 3 leave tipoStr at its default, the enum's zero value.
    ''' </summary>
    Public Shared Function GetEnumFromValue(val As Integer) As Tipo
        Dim tipoStr As Tipo
        Select Case val
            Case 1
                tipoStr = Tipo.AnulacaoInscricao
            Case 2
                tipoStr = Tipo.PedidoCertificado
            Case 3
                tipoStr = Tipo.AnulacaoMatricula

        End Select
        Return tipoStr
    End Function

    ''' <summary>
    ''' Inverse of GetEnumFromValue; any other member maps to 0, which GetEnumFromValue does not map
    ''' back to that member.
    ''' </summary>
    Public Shared Function GetValueFromEnum(tipo As Tipo) As Integer
        Dim val As Integer
        Select Case tipo
            Case Tipo.AnulacaoInscricao
                val = 1
            Case Tipo.PedidoCertificado
                val = 2
            Case Tipo.AnulacaoMatricula
                val = 3

        End Select
        Return val
    End Function


    ''' <summary>
    ''' Returns Nothing both when no request has that id and when JsonData cannot be deserialised
    ''' into T, so callers cannot tell the two cases apart.
    ''' </summary>
    Public Shared Function GetDeserializeJsonData(Of T)(IdRequerimento As Integer) As Tuple(Of T, Tipo)
        Dim pedido = GetPedidoConsulta(IdRequerimento)
        If pedido Is Nothing Then Return Nothing
        Try
            Dim jsonData = JsonConvert.DeserializeObject(Of T)(pedido.JsonData)
            Return Tuple.Create(jsonData, GetEnumFromValue(pedido.Tipo))
        Catch ex As Exception

            Return Nothing
        End Try
    End Function

    Public Shared Function GetPedidoConsulta(IdRequerimento As Integer) As ImagensOrmModel.PedidosConsulta
        Using db = ImagensDataConnection.DBFactory.OpenDbConnection
            Return db.FirstOrDefault(Of ImagensOrmModel.PedidosConsulta)(Function(x) x.Id = IdRequerimento)

        End Using

    End Function

    Public Shared Function GetPedidosConsulta(fkMatricula As Integer) As List(Of ImagensOrmModel.PedidosConsulta)
        Using db = ImagensDataConnection.DBFactory.OpenDbConnection
            Dim pedidos As List(Of ImagensOrmModel.PedidosConsulta) = db.Where(Of ImagensOrmModel.PedidosConsulta)(Function(x) x.FkMatricula = fkMatricula)

            ' Newest first by Data.
            Return pedidos.OrderByDescending(Function(x) x.Data).Distinct.ToList
        End Using

    End Function

    Public Shared Sub Save(ByRef pedido As ImagensOrmModel.PedidosConsulta, user As String)
        Using db = ImagensDataConnection.DBFactory.OpenDbConnection
            db.Save(pedido, user)
        End Using
    End Sub

    Public Shared Sub SavePedidoConsulta(Of T)(emailEE As String, idAluno As Integer, fkMatricula As Integer, dataClass As T, user As String, data As Date, tipo As Tipo, assunto As String, mensagem As String, enviaMensagemPessoalAdministrativo As Boolean)
        ' The request is always saved; the flag only decides whether the staff are told.
        ' This runs before the message, because the message carries pedido.Id in its extra JSON.
        Dim pedido As ImagensOrmModel.PedidosConsulta = SavePedidoConsulta(emailEE, idAluno, fkMatricula, dataClass, user, data, tipo)

        If enviaMensagemPessoalAdministrativo Then EnviarMensagemPessoalAdministrativo(pedido, assunto, mensagem)
    End Sub

    Private Shared Function SavePedidoConsulta(Of T)(emailEE As String, idAluno As Integer, fkMatricula As Integer, dataClass As T, user As String, data As Date, tipo As Tipo) As ImagensOrmModel.PedidosConsulta
        Dim json = Newtonsoft.Json.JsonConvert.SerializeObject(dataClass)
        ' Tipo is stored through GetValueFromEnum, so reading it back with GetEnumFromValue
        ' restores the same member for the three mapped types.
        Dim pedido = New ImagensOrmModel.PedidosConsulta() With {.EmailEE = emailEE, .IdAluno = idAluno, .FkMatricula = fkMatricula, .JsonData = json, .Tipo = GetValueFromEnum(tipo), .Data = data}
        Save(pedido, user)
        Return pedido
    End Function

    Private Shared Sub EnviarMensagemPessoalAdministrativo(dataClass As ImagensOrmModel.PedidosConsulta, assunto As String, mensagem As String)
        Dim mensagensSvc = New Mensagens.MensagensService
        ' Recipients are every user in that role; each ProviderUserKey is converted with CInt, so
        ' it must hold an integer id.
        Dim membersPessoalAdministrativo = GalmelioMembership.GetAllUsersInRole("Pessoal Administrativo")
        Dim members = membersPessoalAdministrativo.Select(Function(x) CInt(x.ProviderUserKey)).ToList
        ' The extra payload carries only the saved request's id, serialised by default as for
        ' example {"Id":42}, letting the message refer back to the request.
        Dim assuntoEText As AnulacaoMatriculaDisciplinasExtra = New AnulacaoMatriculaDisciplinasExtra(dataClass.Id)
        Dim json = JsonConvert.SerializeObject(assuntoEText)
        mensagensSvc.EnviaMensagemByGalmelio(members, assunto, mensagem, json, Nothing)
    End Sub



End Class

''' <summary>
''' Holds the request id that is sent as the staff message's extra JSON.
''' </summary>
Public Class AnulacaoMatriculaDisciplinasExtra
    Property Id As Integer

    Sub New(id As Integer)
        Me.Id = id
    End Sub
End Class
End Namespace
