Imports System.Data

''' <summary>
''' [Try](row, column[, default]): a column's value read from a DataRow, the default (or Nothing) when the
''' column is missing or NULL.
''' </summary>
Public Module DataRowTry

    Public Function [Try](row As DataRow, column As String) As Object
        If row Is Nothing OrElse Not row.Table.Columns.Contains(column) OrElse row.IsNull(column) Then Return Nothing
        Return row(column)
    End Function

    Public Function [Try](Of T)(row As DataRow, column As String, valorPorDefeito As T) As T
        Dim v = [Try](row, column)
        If v Is Nothing Then Return valorPorDefeito
        If TypeOf v Is T Then Return DirectCast(v, T)
        Dim alvo = If(Nullable.GetUnderlyingType(GetType(T)), GetType(T))
        Return DirectCast(Convert.ChangeType(v, alvo), T)
    End Function

End Module
