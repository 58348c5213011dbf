Namespace DALIDENT
	Public Module DALIDENTTables
		''' <summary>
		''' The field x exists only because a Visual Basic structure must declare at least one
		''' instance member. The shared strings carry the database table names, so callers can name
		''' a table without repeating the literal text.
		''' </summary>
		Public Structure Tables
			Public x As Integer
			Public Shared EquivEscalaoSIGE3 As String = "D_EquivEscalaoSIGE3"
			Public Shared EquivEscalaoSIGE3Escalo As String = "D_EquivEscalaoSIGE3Escaloes"
			Public Shared EscolasAgrupamento As String = "D_EscolasAgrupamento"
			Public Shared LigacaoUtilizadorProfessor As String = "D_LigacaoUtilizadorProfessor"
			Public Shared Professor As String = "D_Professor"
			Public Shared BoletimVacina As String = "I_BoletimVacinas"
			Public Shared IdentAluno As String = "I_IdentAluno"
			Public Shared LoginDoAluno As String = "LoginDoAluno"
			Public Shared NotificacaoProfessor As String = "P_NotificacaoProfessor"
		End Structure
	End Module
End Namespace
