Namespace DALContab
	Public Structure Tables
		Public x As Integer
		''' <summary>
		''' Each shared field's value matches its own name, so callers spell each table name once
		''' here.
		''' </summary>
		Public Shared D_Configuracao As String = "D_Configuracao"
		Public Shared D_Escola As String = "D_Escola"
		Public Shared F_Fornecedor As String = "F_Fornecedor"
		Public Shared M_Encargo As String = "M_Encargo"
	End Structure
End Namespace
