Namespace EnsinoBasico.Log
	''' <summary>
	''' Friend contract whose single GetLog method maps an API.Data query to an IEnumerable(Of I).
	''' </summary>
	Friend Interface ILogType
		Function GetLog(query As API.Data) As IEnumerable(Of I)
	End Interface
End Namespace
