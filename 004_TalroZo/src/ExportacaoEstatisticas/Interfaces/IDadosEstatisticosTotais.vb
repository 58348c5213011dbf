' Adds course ID, name and modality to the inherited four properties, so implementers provide
' seven.
Namespace ExportacaoEstatisticas.Interfaces
	Public Interface IDadosEstatisticosTotais
		Inherits IDadosEstatisticos

		Property IdCurso As Integer
		Property Curso As String
		Property Modalidade As String

	End Interface
End Namespace
