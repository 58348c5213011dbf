' Defines small transfer objects: a staff element with an optional linked user, a work item with
' an id and text, and a check over a list of year keys. The check answers two questions by finding
' any overlap between those keys and a reference list.
Imports MilaLia.Avaliacoes
Imports MilaLia.Core.Services
Imports MilaLia.Core.Shared
Imports Newtonsoft.Json
Imports TalroZo.EnsinoBasico

Namespace DALDTOs
Public Class DTOElemento


    Public Property idElemento() As Integer
    Public Property NomeElemento As String
    Public Property NomeDisciplina As String

    Public Property FK_Utilizador As Integer
    Public Property EMail As String

    ''' <summary>
    ''' An element counts as free when no user is linked, that is, when FK_Utilizador is 0. The
    ''' three-argument constructor always produces a free element.
    ''' </summary>
    Public ReadOnly Property ElementoLivre As Boolean
        Get
            Return FK_Utilizador = 0
        End Get
    End Property

    Public Sub New(idElemento As Integer, nomeElemento As String, nomeDisciplina As String)
        ' Supplies 0 as the user key and an empty email.
        Me.New(idElemento, nomeElemento, nomeDisciplina, 0, "")
    End Sub

    Public Sub New(idElemento As Integer, nomeElemento As String, nomeDisciplina As String, fkUtilizador As Integer, eMail As String)
        Me.idElemento = idElemento
        Me.NomeElemento = nomeElemento
        Me.NomeDisciplina = nomeDisciplina
        Me.FK_Utilizador = fkUtilizador
        Me.EMail = eMail
    End Sub
End Class

Public Class DTOTrabalho

    Private _idTrabalho As Integer
    Public Property idTrabalho() As Integer
        Get
            Return _idTrabalho
        End Get
        Set(ByVal Value As Integer)
            _idTrabalho = Value
        End Set
    End Property

    Private _TextoTrabalho As String
    Public Property TextoTrabalho() As String
        Get
            Return Me._TextoTrabalho
        End Get
        Set(ByVal Value As String)
            Me._TextoTrabalho = Value
        End Set
    End Property
    Public Sub New(idTrabalho As Integer, TextoTrabalho As String)
        _idTrabalho = idTrabalho
        _TextoTrabalho = TextoTrabalho
    End Sub
    ''' <summary>
    ''' Until set, the id reads 0 and the text reads Nothing.
    ''' </summary>
    Public Sub New()
    End Sub

End Class

Public Class DTOVerificaPercurso

    Private _FK_Anos As System.Collections.Generic.List(Of Integer)
    Public ReadOnly Property FK_Anos() As System.Collections.Generic.List(Of Integer)
        Get
            Return Me._FK_Anos
        End Get
    End Property

    ''' <summary>
    ''' The caller's list is stored as the same reference, so later changes the caller makes to it
    ''' show up in IsCEF and Tem2Anos.
    ''' </summary>
    Public Sub New(fksano As System.Collections.Generic.List(Of Integer))
        _FK_Anos = fksano
    End Sub

    Public ReadOnly Property IsCEF As Boolean
        Get
            ' Each read creates a new service and asks it again for the year keys of the CEF
            ' level. Nothing is cached.
            Dim utilService As New UtilService
            Dim listaFKsPercursoCEF As List(Of Integer) = utilService.GetPKsAnosNiveisEscolares(NivelEnsino.CEF)

            ' The result is true if at least one stored key also appears in the CEF list. An empty
            ' stored list gives false.
            Return listaFKsPercursoCEF.Intersect(_FK_Anos).Count() > 0
        End Get
    End Property

    Public ReadOnly Property Tem2Anos As Boolean
        Get
            ' The check compares against a fixed set of six year keys and returns true if any of
            ' them is present. A Nothing list makes Intersect throw ArgumentNullException.
            Return (New Integer() {18, 19, 21, 22, 42, 43}).Intersect(Me._FK_Anos).Count() > 0
        End Get
    End Property

End Class

End Namespace
