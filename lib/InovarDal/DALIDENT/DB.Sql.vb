Imports SubSonic

Namespace DALIDENT
	Partial Public Module DALIDENTShared
	Partial Public Class DB

		''' <summary>
		''' A query in SQL text on the identification database; the values bind to the SQL's @names in the order they
		''' first appear (@p0, @p1, ...).
		''' </summary>
		Public Shared Function Sql(ByVal sqlText As String, ByVal ParamArray values As Object()) As SqlTexto
			Return New SqlTexto(sqlText, values)
		End Function

		Public Class SqlTexto
			Private ReadOnly _sql As String
			Private ReadOnly _values As Object()

			Public Sub New(ByVal sqlText As String, ByVal values As Object())
				_sql = sqlText
				_values = values
			End Sub

			''' <summary>The rows as T: an object filled by column name, or the first column for a simple type.</summary>
			Public Function ExecuteAsCollection(Of T As New)() As List(Of T)
				Return New InlineQuery(Provider).ExecuteTypedList(Of T)(_sql, _values)
			End Function
		End Class

	End Class
	End Module
End Namespace
