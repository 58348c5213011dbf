Imports SubSonic

Namespace DAL
	''' <summary>
	''' The query entry points of the SubSonicProvider provider.
	''' </summary>
	Public Partial Class DB
		''' <summary>
		''' Looks up the "SubSonicProvider" provider by name on each call; the record classes
		''' register their schemas under this same name.
		''' </summary>
		Public Shared ReadOnly Property Provider() As DataProvider
			Get
				Return DataService.GetInstance("SubSonicProvider")
			End Get
		End Property

		Public Shared Function [Select]() As SubSonic.Select
			Return New SubSonic.Select(Provider)
		End Function

		Public Shared Function [Select](ByVal ParamArray columns As String()) As SubSonic.Select
			Return New SubSonic.Select(Provider, columns)
		End Function

		Public Shared Function [Select](ByVal ParamArray columns As TableSchema.TableColumn()) As SubSonic.Select
			Return New SubSonic.Select(Provider, columns)
		End Function

		Public Shared Function [Select](ByVal ParamArray aggregates As SubSonic.Aggregate()) As SubSonic.Select
			Return New SubSonic.Select(Provider, aggregates)
		End Function

		''' <summary>
		''' Leaves the column list empty and takes the table from T's schema, so every column is
		''' selected.
		''' </summary>
		Public Shared Function SelectAllColumnsFrom(Of T As {RecordBase(Of T), New})() As SqlQuery
			Return New SubSonic.Select(Provider).From(Of T)()
		End Function

		Public Shared Function Delete() As SubSonic.Delete
			Return New SubSonic.Delete(Provider)
		End Function

		''' <summary>
		''' Creates a throwaway T only to read its schema; for the record classes here, constructing
		''' T also builds and registers that schema.
		''' </summary>
		Public Shared Function Update(Of T As {RecordBase(Of T), New})() As SubSonic.Update
			Return New SubSonic.Update(New T().GetSchema())
		End Function
	End Class
End Namespace
