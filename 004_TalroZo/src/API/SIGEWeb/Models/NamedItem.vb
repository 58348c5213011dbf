' Generic ID and name pair, plus a subclass that adds a typed Value. The parameterless
' constructors leave every property at its type default.
Imports MilaLia.Core


Namespace API.SIGEWeb.Models

    Public Class NamedItem(Of T)

        Public Property ID As T
        Public Property Name As String

        Public Sub New()

        End Sub

        Public Sub New(ByVal id As T, ByVal name As String)

            Me.ID = id
            Me.Name = name

        End Sub


    End Class

    ''' <summary>
    ''' Item de Dois tipos com valor associado
    ''' </summary>
    Public Class NamedItem(Of T, J)
        Inherits NamedItem(Of T)
        ''' <summary>
        ''' ID and Name come from the one-parameter NamedItem base.
        ''' </summary>
        Public Property Value As J

        Public Sub New()

        End Sub

        Public Sub New(id As T, name As String, value As J)
            MyBase.New(id, name)
            Me.Value = value
        End Sub
    End Class


End Namespace
