' Contract for statistics rows identified by school year and by municipality, group and school
' codes.
Namespace ExportacaoEstatisticas.Interfaces
	Public Interface IDadosEstatisticos

		Property AnoLetivo As Integer
		Property CodigoMunicipio As Integer
		Property CodigoAgrupamento As Integer
		Property CodigoEscola As Integer

	End Interface
End Namespace
