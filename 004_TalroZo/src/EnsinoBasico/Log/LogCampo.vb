' Holds an immutable header/value pair whose two strings are set only through the constructor.
Namespace EnsinoBasico.Log
    Public Class LogCampo
        Public Sub New(header As String, value As String)
            Me.Header = header
            Me.Value = value
        End Sub
        Public ReadOnly Property Header As String
        Public ReadOnly Property Value As String
    End Class
End Namespace
