' Holds fixed tables of internal secondary-course codes and answers membership questions about
' them through shared functions, with no instance state. The tables are read-only fields, and the
' list-returning functions hand back new lists built from them. A code can sit in several tables
' at once, so the Is checks are independent rather than mutually exclusive.
Namespace EnsinoSecundario
	Public Class CodigosCursoSecundario
		''' <summary>
		''' Keys are unique course codes, and each of the four area strings is attached to five
		''' codes, so a lookup by code yields exactly one area.
		''' </summary>
		Private Shared ReadOnly AreasCientificoHumanisticos As New Dictionary(Of Integer, String) From {
				{200, "CT"}, {278, "CT"}, {613, "CT"}, {635, "CT"}, {697, "CT"},
				{201, "CS"}, {279, "CS"}, {614, "CS"}, {636, "CS"}, {698, "CS"},
				{202, "LH"}, {280, "LH"}, {615, "LH"}, {637, "LH"}, {699, "LH"},
				{203, "AV"}, {281, "AV"}, {616, "AV"}, {638, "AV"}, {700, "AV"}
		}

#Region "Ensino ArtístIco"

		Private Shared ReadOnly Artisticos() As Integer = New Integer() {340, 341, 342, 343, 344, 345, 346, 347, 639, 640, 641, 642, 643, 644, 645, 646}
		Public Const ArtisticoComumDL55 As Integer = 647
		''' <summary>
		''' 647 is exposed as ArtisticoComumDL55 and also listed here, so
		''' IsArtisticoComum(ArtisticoComumDL55) returns True.
		''' </summary>
		Private Shared ReadOnly ArtisticosComuns() As Integer = New Integer() {486, 487, ArtisticoComumDL55}

#End Region

		Private Shared ReadOnly Tecnologicos() As Integer = New Integer() {204, 205, 206, 207, 208, 209, 210, 211, 212, 213}
		''' <summary>
		''' Overlaps the other tables: 635–638 and 697–700 are also scientific-humanistic codes,
		''' 639–646 are artistic and 647 is common artistic.
		''' </summary>
		Private Shared ReadOnly DecretoLei55() As Integer = New Integer() {635, 636, 637, 638, 639, 640, 641, 642, 643, 644, 645, 646, 647, 697, 698, 699, 700}

		Public Shared Function IsCientificoHumanistico(codigoInterno As Integer) As Boolean
			Return AreasCientificoHumanisticos.ContainsKey(codigoInterno)
		End Function

		Public Shared Function CodigosCientificoHumanisticos() As List(Of Integer)
			Return AreasCientificoHumanisticos.Keys.ToList
		End Function

		Public Shared Function AreaCientificoHumanistico(codigoInterno As Integer) As String
			Dim out As String = Nothing
			' Unknown codes give an empty string rather than Nothing; for example, 204 is not a
			' key and returns "".
			Return If(AreasCientificoHumanisticos.TryGetValue(codigoInterno, out), out, "")
		End Function

		Public Shared Function IsArtistico(codigoInterno As Integer) As Boolean
			Return Artisticos.Contains(codigoInterno)
		End Function

		Public Shared Function CodigosArtisticos() As List(Of Integer)
			Return Artisticos.ToList
		End Function

		Public Shared Function IsArtisticoComum(codigoInterno As Integer) As Boolean
			Return ArtisticosComuns.Contains(codigoInterno)
		End Function

		Public Shared Function CodigosArtisticosComuns() As List(Of Integer)
			Return ArtisticosComuns.ToList
		End Function

		Public Shared Function IsArticuladoSecundario(codigoInterno As Integer) As Boolean
			Return CursoArtisticoHelper.isArticuladoSecundario(codigoInterno)
		End Function

		Public Shared Function IsTecnologico(codigoInterno As Integer) As Boolean
			Return Tecnologicos.Contains(codigoInterno)
		End Function

		Public Shared Function CodigosTecnologicos() As List(Of Integer)
			Return Tecnologicos.ToList
		End Function

		Public Shared Function IsDecretoLei55(codigoInterno As Integer) As Boolean
			Return DecretoLei55.Contains(codigoInterno)
		End Function

	End Class

End Namespace
