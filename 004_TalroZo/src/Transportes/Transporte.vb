' Holds a transport's numeric key, code and designation, all set together at construction and
' freely changeable afterwards through public read-write properties.
Namespace Transportes
    Public Class Transporte

#Region "Class Transporte"

        Public Sub New(pk As Integer, codigo As String, designacao As String)
            Me.PK = pk
            Me.Codigo = codigo
            Me.Designacao = designacao
        End Sub

        Public Property PK As Integer
        Public Property Codigo As String
        Public Property Designacao As String

#End Region

    End Class
End Namespace
