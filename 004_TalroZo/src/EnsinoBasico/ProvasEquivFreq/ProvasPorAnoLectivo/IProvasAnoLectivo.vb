' Friend contract for one school year's official exams. GeraDicionarioProvasOficiais builds a
' dictionary keyed by NivelEnsino whose values are dictionaries of the shape
' DaProvasOficiaisDoNivel returns for one level.
Imports System.Collections.Generic
Imports TalroZo.DALDTOs.ProvasEquivFreq
Imports System.ComponentModel


Namespace EnsinoBasico.ProvasEquivFreq.ProvasPorAnoLectivo
	Friend Interface IProvasAnoLectivo

		ReadOnly Property AnoLectivo As Integer

		Function DaProvasOficiaisDoNivel(nivel As NivelEnsino) As Dictionary(Of Integer, DTODisciplinaProvaEquiv)

		Function GeraDicionarioProvasOficiais() As Dictionary(Of NivelEnsino, Dictionary(Of Integer, DTODisciplinaProvaEquiv))

	End Interface

End Namespace
