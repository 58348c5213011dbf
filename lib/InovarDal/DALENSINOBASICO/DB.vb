Imports SubSonic

Namespace DALENSINOBASICO
	''' <summary>
	''' The query entry points of the SubSonicProviderEnsinoBasico provider.
	''' </summary>
	Public Partial Class DB
		''' <summary>
		''' Looks the provider up by name on every call, so each builder below is bound to the
		''' SubSonicProviderEnsinoBasico connection without keeping a reference.
		''' </summary>
		Public Shared ReadOnly Property Provider() As DataProvider
			Get
				Return DataService.GetInstance("SubSonicProviderEnsinoBasico")
			End Get
		End Property

		Public Shared Function [Select]() As Global.SubSonic.Select
			Return New Global.SubSonic.Select(Provider)
		End Function

		Public Shared Function [Select](ByVal ParamArray columns As String()) As Global.SubSonic.Select
			Return New Global.SubSonic.Select(Provider, columns)
		End Function

		Public Shared Function [Select](ByVal ParamArray columns As TableSchema.TableColumn()) As Global.SubSonic.Select
			Return New Global.SubSonic.Select(Provider, columns)
		End Function

		Public Shared Function [Select](ByVal ParamArray aggregates As Global.SubSonic.Aggregate()) As Global.SubSonic.Select
			Return New Global.SubSonic.Select(Provider, aggregates)
		End Function

		''' <summary>
		''' Same as Select().From(Of T)(): selects every column of T's table through this provider.
		''' </summary>
		Public Shared Function SelectAllColumnsFrom(Of T As {RecordBase(Of T), New})() As SqlQuery
			Return New Global.SubSonic.Select(Provider).From(Of T)()
		End Function

		Public Shared Function Query() As InlineQuery
			Return New InlineQuery(Provider)
		End Function

		Public Shared Function Delete() As Global.SubSonic.Delete
			Return New Global.SubSonic.Delete(Provider)
		End Function

		''' <summary>
		''' Unlike the other builders, this one takes its table from the schema of a fresh T
		''' instance, so the update follows T's own schema and provider rather than Provider.
		''' </summary>
		Public Shared Function Update(Of T As {RecordBase(Of T), New})() As Global.SubSonic.Update
			Return New Global.SubSonic.Update(New T().GetSchema())
		End Function
	End Class
End Namespace
