' Models one message between a sender and a recipient, with importance, state, read time and a
' list of attachment numbers. The parameterless constructor builds an empty placeholder. The full
' constructor takes the attachments as a comma-separated string and turns them into integers
' through CriaListaAnexos, and AnexosToString produces the string form back. Lida decides whether
' a message is read only from whether DataRecepcao has a value.
Option Strict On
Imports System
Imports System.Collections.Generic

Namespace DALDTOs

    Public Class DTOMensagens
#Region " Enums "

        Public Enum Estados
            ''' <summary>
            ''' Listed first, so it is the value of Estados whenever nothing else is assigned.
            ''' </summary>
            Indefenido
            Enviado
            Recebido
        End Enum

        Public Enum NivelImportancia
            Normal
            Importante
            Urgente
        End Enum

#End Region


        Sub New()
            ' The -1 key and the fixed send date of 1970-01-01 mark an empty instance.
            ' DataRecepcao stays empty, so Lida returns False.
            PK_Mensagem = -1
            Remetente = String.Empty
            Destinatario = String.Empty
            DataEnvio = New Date(1970, 1, 1)
            DataRecepcao = Nothing
            Importancia = NivelImportancia.Normal
            Assunto = String.Empty
            Mensagem = String.Empty
            Anexos = New List(Of Integer)
            Apagado = False
            ApagadoDestinatario = False
            Estado = Estados.Indefenido
            ListaDestinatarios = New List(Of String)
        End Sub

        ''' <summary>
        ''' Parameters share the names of the properties, which is why every assignment below needs
        ''' Me.
        ''' </summary>
        Sub New(PK_Mensagem As Integer, Remetente As String, Destinatario As String, DataEnvio As Date, DataRecepcao? As Date, Importancia As NivelImportancia, Assunto As String, Mensagem As String, Anexos As String, Apagado As Boolean, ApagadoDestinatario As Boolean, Estado As Estados)
            Me.PK_Mensagem = PK_Mensagem
            Me.Remetente = Remetente
            Me.Destinatario = Destinatario
            Me.DataEnvio = DataEnvio
            Me.DataRecepcao = DataRecepcao
            Me.Importancia = Importancia
            Me.Assunto = Assunto
            Me.Mensagem = Mensagem
            ' An Anexos string of "3, 7,x,,12" becomes the list 3, 7, 12. If the string is
            ' Nothing, Split throws.
            Me.Anexos = DTOMensagens.CriaListaAnexos(Anexos)
            Me.Apagado = Apagado
            Me.ApagadoDestinatario = ApagadoDestinatario
            Me.Estado = Estado
            ' The recipient list starts with only the single Destinatario. Neither constructor
            ' sets ImportanciaDescricao or IdAgrupador, so both stay Nothing.
            ListaDestinatarios = New List(Of String)
            ListaDestinatarios.Add(Me.Destinatario)
        End Sub
        Public Property PK_Mensagem As Integer
        Public Property Remetente As String
        Public Property Destinatario As String
        Public Property DataEnvio As Date
        Public Property DataRecepcao As Date?
        Public Property Importancia As NivelImportancia
        Public Property Assunto As String
        Public Property Mensagem As String
        Public Property Anexos As List(Of Integer)
        Public Property Apagado As Boolean
        Public Property ApagadoDestinatario As Boolean
        Public Property Estado As Estados

        Public Property ListaDestinatarios As List(Of String)

        Public Property ImportanciaDescricao As String

        Public Property IdAgrupador As String

        Public Function AnexosToString() As String
            ' For the list 3, 7, 12 this returns "3, 7, 12", which CriaListaAnexos parses back
            ' into the same list.
            Return String.Join(", ", Anexos.ToArray())
        End Function

        Public Function TemAnexos() As Boolean
            Return Anexos.Count > 0
        End Function

        Public Function Lida() As Boolean
            Return DataRecepcao.HasValue
        End Function

        Public Shared Function CriaListaAnexos(Anexos As String) As List(Of Integer)
            Dim Lista As New List(Of Integer)
            Dim Valor As Integer
            Dim items As String() = Anexos.Split(","c)
            Dim item As String

            ' Each piece is trimmed and kept only if it parses as an Integer. Blank and
            ' non-numeric pieces are dropped without error, duplicates are kept, and an empty
            ' string gives an empty list.
            For Each item In items
                item = item.Trim()
                If Integer.TryParse(item, Valor) Then
                    Lista.Add(Valor)
                End If
            Next

            Return Lista
        End Function

    End Class
End Namespace
