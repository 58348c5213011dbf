' Links one Manual to a set of Boolean escalão flags, keeping both the Manual object and a
' separate IdManual. The constructor does not check that the two refer to the same manual.
Namespace DALDTOsSASE
Public Class DTODistribuicaoManualEscaloes

	Public Property ID_LigacaoManualEscaloes As Integer
	Public Property Manual As Global.ManuaisEscolares.Models.Manual
	Public Property IdManual As Integer
	Public Property EscalaoA As Boolean
	Public Property EscalaoB As Boolean
	Public Property EscalaoPOPHA As Boolean
	Public Property EscalaoPOPHB As Boolean
	''' <summary>
	''' Because this property's own name starts with an underscore, its hidden backing field is
	''' __EscalaoC, so the constructor assigns it through the property.
	''' </summary>
	Public Property _EscalaoC As Boolean
	Public Property _EscalaoPOPHC As Boolean

	Public Sub New(ByVal idLigacao As Integer, ByVal manualEscolar As Global.ManuaisEscolares.Models.Manual, ByVal idDoManual As Integer, ByVal valorEscalaoA As Boolean, ByVal valorEscalaoB As Boolean, ByVal valorEscalaoPOPHA As Boolean, ByVal valorEscalaoPOPHB As Boolean, ByVal EscalaoC As Boolean, ByVal EscalaoPOPHC As Boolean)

		ID_LigacaoManualEscaloes = idLigacao
		Manual = manualEscolar
		IdManual = idDoManual
		EscalaoA = valorEscalaoA
		EscalaoB = valorEscalaoB
		EscalaoPOPHA = valorEscalaoPOPHA
		EscalaoPOPHB = valorEscalaoPOPHB
		' VB names are case-insensitive, so escalaoC here is the EscalaoC parameter.
		_EscalaoC = escalaoC
		_EscalaoPOPHC = escalaoPOPHC
	End Sub


End Class
End Namespace
