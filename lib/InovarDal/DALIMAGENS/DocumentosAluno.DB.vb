Namespace DALIMAGENS
	Partial Public Class DocumentosAluno
		''' <summary>
		''' The namespace's query entry points, reached through the record: callers write DocumentosAluno.DB.Select(...).
		''' </summary>
		Public Class DB
			Inherits DALIMAGENSShared.DB
		End Class
	End Class
End Namespace
