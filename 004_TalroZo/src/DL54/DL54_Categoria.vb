' Describes a category of measures for one school year, with a description, a display order and
' official and active flags; the shorter constructors chain into the full one.
Namespace DL54
    Public Class DL54_Categoria

        Public Property Id As Integer

        Public Property Descricao As String

        Public Property Ordem As Integer = 0

        Public Property Oficial As Boolean

        Public Property Ativa As Boolean

        Public Property AnoLetivo As Integer

        Public Sub New(anoLetivo As Integer)
            ' Builds a blank category with id 0, empty description, order 0, not official but
            ' active.
            Me.New(0, "", False, True, 0, anoLetivo)
        End Sub

        Public Sub New(descr As String, ordem As Integer, anoLetivo As Integer)
            ' Id stays 0 and the category starts not official but active, so only the description
            ' and order come from the caller.
            Me.New(0, descr, False, True, ordem, anoLetivo)
        End Sub

        Public Sub New(id As Integer, descr As String, oficial As Boolean, ativa As Boolean, ordem As Integer, anoLetivo As Integer)
            Me.Id = id
            Me.Descricao = descr
            Me.Oficial = oficial
            Me.Ativa = ativa
            Me.Ordem = ordem
            Me.AnoLetivo = anoLetivo
        End Sub
    End Class
End Namespace
