' Contract for log types that expose their exportable fields as a LogCampo array.
Namespace EnsinoBasico.Log
	Public Interface ILogExport
		Function GetCampos() As LogCampo()
	End Interface
End Namespace
