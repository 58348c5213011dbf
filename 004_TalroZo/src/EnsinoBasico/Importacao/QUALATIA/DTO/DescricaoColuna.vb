' Attribute placed on a property to describe it as an imported column, giving a category and its
' order, a column title, an optional example value and a settable property name, with the column's
' position assigned afterwards through SetOrdem.
Namespace EnsinoBasico.Importacao.QUALATIA.DTO

    ''' <summary>
    ''' Descrição de uma coluna a ser importada pela QUALATIA
    ''' </summary>
    <AttributeUsage(AttributeTargets.Property, AllowMultiple:=False, Inherited:=False)> 
    Public NotInheritable Class DescricaoColuna
        Inherits Attribute


        Public ReadOnly Property Categoria As String
        Public ReadOnly Property OrdemCategoria As Integer

        Public ReadOnly Property Coluna As String
        Public ReadOnly Property OrdemColuna As Integer

        Public Property Exemplo As String
        Public Property PropName As String


        ''' <summary>
        ''' Without an example, the example value is an empty string.
        ''' </summary>
        Public Sub New(ordemCategoria As Integer, categoria As String, coluna As String)
            Me.New(ordemCategoria, categoria, coluna, "")
        End Sub
        Public Sub New(ordemCategoria As Integer, categoria As String, coluna As String, exemplo As String)
            Me._Categoria = categoria
            Me._OrdemCategoria = ordemCategoria
            Me._Coluna = coluna
            Me._OrdemColuna = Me.OrdemColuna
            Me.Exemplo = exemplo
        End Sub

        ''' <summary>
        ''' Column order is not a constructor argument and stays at its default of 0 until this call
        ''' sets it.
        ''' </summary>
        Public Sub SetOrdem(ordem As Integer)
            Me._OrdemColuna = ordem
        End Sub
    End Class
End Namespace
