' Holds one access record as a plain data object whose values are all set in a single constructor
' call, with no validation or logic.
Namespace Pessoal
Public Class DtoPicagemAcessoSIGE

    Property idpicagem As Long
    Property nif As String
    Property diahora As DateTime
    Property pontodeacesso As String
    Property estadodoacesso As String
    Property sentidodoacesso As String
    Property codigoescolamisi As String

    ''' <summary>
    ''' The parameters shadow the properties that share their names, so Me is needed. Without it,
    ''' each line would assign a parameter to itself and leave the property at its default.
    ''' </summary>
    Sub New(idpicagem As Long, nif As String, diahora As DateTime, pontodeacesso As String, estadodoacesso As String, sentidodoacesso As String, codigoescolamisi As String)
        Me.idpicagem = idpicagem
        Me.nif = nif
        Me.diahora = diahora
        Me.pontodeacesso = pontodeacesso
        Me.estadodoacesso = estadodoacesso
        Me.sentidodoacesso = sentidodoacesso
        Me.codigoescolamisi = codigoescolamisi
    End Sub
End Class
End Namespace
