' Holds a configuration key, a level key and three display strings, each in a backing field read
' and written through a plain property. The constructor fills all five at once and checks none of
' them, so any string, including Nothing, reaches whoever reads the three Display properties.
Imports Microsoft.VisualBasic
Imports MilaLia.Core

Namespace DALDTOs
Public Class DtoConfigMenuProgramas
    Private _idConfigProgramas As Integer

    Public Property IdConfigProgramas() As Integer
        Get
            Return _idConfigProgramas
        End Get
        Set(ByVal value As Integer)
            _idConfigProgramas = Value
        End Set
    End Property
    Private _idNivel As Integer

    Public Property IdNivel() As Integer
        Get
            Return _idNivel
        End Get
        Set(ByVal value As Integer)
            _idNivel = Value
        End Set
    End Property
    ''' <summary>
    ''' Like the other two text fields, this one is set only by the constructor or its property
    ''' setter.
    ''' </summary>
    Private _displayDominiosText As String

    Public Property DisplayDominiosText() As String
        Get
            Return _displayDominiosText
        End Get
        Set(ByVal value As String)
            _displayDominiosText = Value
        End Set
    End Property
    Private _displayConteudosText As String

    Public Property DisplayConteudosText() As String
        Get
            Return _displayConteudosText
        End Get
        Set(ByVal value As String)
            _displayConteudosText = Value
        End Set
    End Property

    Private _displayDescritoresText As String

    Public Property DisplayDescritoresText() As String
        Get
            Return _displayDescritoresText
        End Get
        Set(ByVal value As String)
            _displayDescritoresText = Value
        End Set
    End Property


    ''' <summary>
    ''' The three strings are positional: dominioText, then conteudoText, then descritivoText, which
    ''' goes to DisplayDescritoresText. Swapping any two of them still compiles.
    ''' </summary>
    Public Sub New(ByVal idConfig As Integer, ByVal idnivel As Integer, ByVal dominioText As String, ByVal conteudoText As String, ByVal descritivoText As String)
        _idConfigProgramas = idConfig
        _idNivel = idnivel
        _displayDominiosText = dominioText
        _displayConteudosText = conteudoText
        _displayDescritoresText = descritivoText
    End Sub
End Class

End Namespace
