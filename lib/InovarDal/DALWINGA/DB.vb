Imports SubSonic

Namespace DALWINGA
	''' <summary>
	''' The query entry points of the SubSonicProviderWinGA provider.
	''' </summary>
	Public Partial Class DB
		''' <summary>
		''' The provider is looked up by name on every access, so each Select built below runs
		''' against the SubSonicProviderWinGA connection.
		''' </summary>
		Public Shared ReadOnly Property Provider() As DataProvider
			Get
				Return DataService.GetInstance("SubSonicProviderWinGA")
			End Get
		End Property

		Public Shared Function [Select]() As Global.SubSonic.Select
			Return New Global.SubSonic.Select(Provider)
		End Function

		''' <summary>
		''' The overloads differ only in what they pass to the Select constructor: column names,
		''' TableColumn objects or Aggregates. All of them pass the same provider.
		''' </summary>
		Public Shared Function [Select](ByVal ParamArray columns As String()) As Global.SubSonic.Select
			Return New Global.SubSonic.Select(Provider, columns)
		End Function

		Public Shared Function [Select](ByVal ParamArray columns As TableSchema.TableColumn()) As Global.SubSonic.Select
			Return New Global.SubSonic.Select(Provider, columns)
		End Function

		Public Shared Function [Select](ByVal ParamArray aggregates As Global.SubSonic.Aggregate()) As Global.SubSonic.Select
			Return New Global.SubSonic.Select(Provider, aggregates)
		End Function
	End Class
End Namespace
