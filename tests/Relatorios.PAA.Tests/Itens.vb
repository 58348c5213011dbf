''' <summary>Finds a report's items by name, in all its sections and panels.</summary>
Friend Module Itens
    Friend Function Find(Of T As ReportItemBase)(root As ReportItemBase, name As String) As T
        For Each item In root.Items
            If item.Name = name Then Return DirectCast(item, T)
            Dim inner = Find(Of T)(item, name)
            If inner IsNot Nothing Then Return inner
        Next
        Return Nothing
    End Function

    ''' <summary>Whether a conditional rule of the item with this style hides it for the data.</summary>
    Friend Function HiddenByRule(item As ReportItemBase, data As Object, functions As Type) As Boolean
        Return item.ConditionalFormatting.Any(Function(f) Not f.Style.Visible AndAlso f.Filters.All(Function(x) x.Matches(data, functions)))
    End Function
End Module
