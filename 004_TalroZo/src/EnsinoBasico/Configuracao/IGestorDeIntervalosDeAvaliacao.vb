' Declares the contract for assessment intervals (ConfigIntervalo) of a school year. It covers
' listing an year's intervals, creating, updating and deleting one, pushing an interval's changes
' to or from the classes, and checking a class for existing assessments inside an interval.
Imports InovarDal
Imports InovarDal.DataStructRegular
Namespace EnsinoBasico.ConfiguracaoEscola
	Public Interface IGestorDeIntervalosDeAvaliacao
		Function DaTodosIntervalos(anoLetivo As Integer) As List(Of InovarDal.DataStructRegular.ConfigTurmaAvaliacao.ConfigIntervalo)
		Function CriaIntervalo(config As InovarDal.DataStructRegular.ConfigTurmaAvaliacao.ConfigIntervalo) As String
		''' <summary>
		''' The same ConfigIntervalo type appears both fully qualified and through the
		''' DataStructRegular import; both spellings name one type, so implementers may use either.
		''' </summary>
		Function UpdateIntervalo(i As ConfigTurmaAvaliacao.ConfigIntervalo) As String
		Sub ApagaIntervalo(config As InovarDal.DataStructRegular.ConfigTurmaAvaliacao.ConfigIntervalo)
		Sub UpdateIntervaloNasTurmas(i As ConfigTurmaAvaliacao.ConfigIntervalo)
		Function DeleteIntervaloNasTurmas(i As ConfigTurmaAvaliacao.ConfigIntervalo) As String
		Function VerificaIntervaloTurmaComAvaliacoes(idTurma As Integer, i As ConfigTurmaAvaliacao.ConfigIntervalo) As Boolean
	End Interface
End Namespace
