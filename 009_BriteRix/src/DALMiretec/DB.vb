Imports SubSonic

Namespace DALMiretec
	''' <summary>
	''' The query entry points of the SubSonicProviderMiretec provider.
	''' </summary>
	Public Partial Class DB
		''' <summary>
		''' Exposes SubSonic Select builders bound to the SubSonicProviderMiretec provider, which
		''' the Provider property looks up through DataService each time it is read. Each Select
		''' overload passes its column names, column objects or aggregates, together with that
		''' provider, to the matching Select constructor.
		''' </summary>
		Public Shared ReadOnly Property Provider() As DataProvider
			Get
				Return DataService.GetInstance("SubSonicProviderMiretec")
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
	End Class
End Namespace
