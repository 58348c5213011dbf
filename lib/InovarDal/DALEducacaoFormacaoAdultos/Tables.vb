Namespace DALEducacaoFormacaoAdultos
	Public Module DALEducacaoFormacaoAdultosSharedTables
	''' <summary>
	''' Each shared string holds a table name used by this namespace's data classes. "M_Turma" is
	''' the table that Turma wraps, and "C_Curso" is the table that Turma's FK_Curso column points
	''' to.
	''' </summary>
	Public Structure Tables
		''' <summary>
		''' A Structure must declare at least one instance member to compile, so x is there only for
		''' that; all the content is in the shared fields.
		''' </summary>
		Public x As Integer
		Public Shared Curso As String = "C_Curso"
		Public Shared Disciplina As String = "C_Disciplina"
		Public Shared CargaHorariaProfessor As String = "E_CargaHorariaProfessor"
		Public Shared ConfiguracaoDiversos As String = "E_ConfiguracaoDiversos"
		Public Shared ContratosEFA As String = "E_ContratosEFA"
		Public Shared Docente As String = "E_Docente"
		Public Shared EquipaPedagogicaActas As String = "E_EquipaPedagogicaActas"
		Public Shared EquipaPedagogicaActasOrdemTrabalhos As String = "E_EquipaPedagogicaActasOrdemTrabalhos"
		Public Shared EquipaPedagogicaActasOutrosElementos As String = "E_EquipaPedagogicaActasOutrosElementos"
		Public Shared Log As String = "E_Log"
		Public Shared Modulo As String = "E_Modulo"
		Public Shared ModuloTurma As String = "E_ModuloTurma"
		Public Shared ModuloUfcdTurma As String = "E_ModuloUfcdTurma"
		Public Shared Matricula As String = "M_Matricula"
		Public Shared Turma As String = "M_Turma"
	End Structure
	End Module
End Namespace
