' Carries one subject or module of a student's vocational course: its component name, and a
' per-year record of hours and grade that DTOHabilitacaoProfij averages.
Namespace DALDTOs
	Public Class DTOHabilitacoesDisciplinaProfij

		Public Property NumeroDeAnosCurso As Integer
		''' <summary>
		''' Keyed by year; GetMediaAno indexes it directly, so every year it is asked about must be
		''' present.
		''' </summary>
		Public Property DicAnosInfoHabilitacoes As Dictionary(Of Integer, DTOHabilitacoesAnos)
		Public Property Disciplina As String
		Public Property IDDisciplina As Integer
		Public Property Componente As String
		Public ReadOnly Property ComponenteString As String
			Get
				' Throws NullReferenceException when Componente is Nothing.
				Return Me.Componente.ToLower
			End Get
		End Property
		Public Property EModulo As Boolean
		Public Property IDAluno As Integer

		Public Sub New(ByVal componente As String, ByVal eEModulo As Boolean, dicAnosEscolaresCursoIDAvaliacaoQualitativaQuantitativa As Dictionary(Of Integer, DTOHabilitacoesAnos), iDAluno As Integer, disciplina As String, idDisciplina As Integer, numeroDeAnosCurso As Integer)
			Me.Disciplina = disciplina
			Me.Componente = componente
			Me.DicAnosInfoHabilitacoes = dicAnosEscolaresCursoIDAvaliacaoQualitativaQuantitativa
			Me.EModulo = eEModulo
			Me.IDAluno = iDAluno
			Me.IDDisciplina = idDisciplina
			Me.NumeroDeAnosCurso = numeroDeAnosCurso
		End Sub
	End Class
End Namespace
