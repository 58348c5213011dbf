Namespace DALFORMACOES
	Public Module DALFORMACOESSharedTables
	Public Structure Tables
		Public x As Integer
		''' <summary>
		''' Each shared field holds a physical table name with the F_ prefix; they are not ReadOnly,
		''' so reassigning one changes the name every later reader sees.
		''' </summary>
		Public Shared AlunosTurma As String = "F_AlunosTurma"
		Public Shared Ausencium As String = "F_Ausencia"
		Public Shared ConfiguracaoDiverso As String = "F_ConfiguracaoDiverso"
		Public Shared FModulare As String = "F_FModulares"
		Public Shared Sumario As String = "F_Sumario"
	End Structure
	End Module
End Namespace
