Namespace DALENSINOBASICO
''' <summary>
''' Table names that callers read from DALENSINOBASICO.Tables without a record class here: the identification
''' tables that files importing both DALENSINOBASICO and DALIDENT name through the bare Tables, and a backup table.
''' </summary>
Partial Public Structure Tables
    Public Shared Horario As String = "H_Horario"
    Public Shared LigacaoUtilizadorProfessor As String = "D_LigacaoUtilizadorProfessor"
    Public Shared ProfessorSintesesPreEscolar_Bak As String = "P_ProfessorSintesesPreEscolar_Bak"
End Structure
End Namespace
