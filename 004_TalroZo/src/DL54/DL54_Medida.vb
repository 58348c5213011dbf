' Describes a single measure belonging to a category for one school year, with a display order, an
' internal code and official and active flags; each shorter constructor fills defaults and chains
' into the next.
Namespace DL54
    Public Class DL54_Medida

        Public Property Id As Integer

        Public Property Descricao As String

        Public Property Categoria As DL54_Categoria

        Public Property Oficial As Boolean

        Public Property Ativa As Boolean

        Public Property Ordem As Integer = 0

        Public Property CodigoInterno As Integer

        Public Property AnoLetivo As Integer

        Public Sub New(anoLetivo As Integer)
            ' Categoria is left as Nothing here, so code reading the category of a measure built
            ' this way must allow for it.
            Me.New("", Nothing, False, True, anoLetivo)
        End Sub

        Public Sub New(descr As String, categoria As DL54_Categoria, oficial As Boolean, ativa As Boolean, anoLetivo As Integer)
            ' Id, order and internal code all default to 0 when only the description, category and
            ' flags are known.
            Me.New(0, descr, categoria, oficial, ativa, 0, 0, anoLetivo)
        End Sub

        Public Sub New(id As Integer, descr As String, categoria As DL54_Categoria, oficial As Boolean, ativa As Boolean, ordem As Integer, codInterno As Integer, anoLetivo As Integer)
            Me.Id = id
            Me.Descricao = descr
            Me.Categoria = categoria
            Me.Oficial = oficial
            Me.Ativa = ativa
            Me.Ordem = ordem
            Me.CodigoInterno = codInterno
            Me.AnoLetivo = anoLetivo
        End Sub
    End Class
End Namespace
