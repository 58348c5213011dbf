' Export kinds numbered 0 to 3 in declaration order.
Namespace GLOBAL_
	Public Enum TipoExportacao
		ENES
		ENEB
		PFEB
		Provas
	End Enum
End Namespace
