Namespace DAL
    Partial Public Class DB
        ''' <summary>
        ''' A select-list entry given as SQL text (e.g. "DISTINCT " &amp; a column): the query keeps it as
        ''' it is written, qualifying a column name it knows.
        ''' </summary>
        Public Shared Function QueryAlias(ByVal expression As String) As String
            Return expression
        End Function
    End Class
End Namespace
