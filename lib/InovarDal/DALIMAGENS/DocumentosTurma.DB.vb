Namespace DALIMAGENS
	Partial Public Class DocumentosTurma
		''' <summary>
		''' The namespace's query entry points, reached through the record: callers write DocumentosTurma.DB.Select(...).
		''' </summary>
		Public Class DB
			Inherits DALIMAGENSShared.DB
		End Class
	End Class
End Namespace
