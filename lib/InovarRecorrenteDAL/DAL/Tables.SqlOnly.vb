Namespace DAL
	''' <summary>
	''' Tables that callers name only in SQL text, with no record class of their own.
	''' </summary>
	Partial Public Structure Tables
		Public Shared LinhaMatriculaFaltum As String = "M_LinhaMatriculaFalta"
		Public Shared TempoTipoFaltum As String = "M_TempoTipoFalta"
	End Structure
End Namespace
