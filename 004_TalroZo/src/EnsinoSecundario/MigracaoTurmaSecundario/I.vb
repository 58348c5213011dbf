' Contract for moving secondary classes into base classes of a school year. The List functions
' give the candidate source classes, base classes, tenth-grade classes and a course's subject
' list, and MigrarTurma performs one move with the chosen subjects, records the user and IP, and
' can keep or drop guardians and ASE levels.
Imports InovarDal
Imports InovarDal.DataStructRegular
Imports TalroZo.GLOBAL_
Imports TalroZo.EnsinoSecundario.MigracaoTurmaSecundario
Imports TalroZo.EnsinoSecundario.MigracaoTurmaSecundario.DTO
Imports TalroZo.DALDTOs

Namespace EnsinoSecundario.MigracaoTurmaSecundario
	Public Interface I

		Function ListarTurmasNaoMigradas(anoLectivo As Integer) As List(Of TurmaOrigem)

		Function ListarTurmasBase(anoLectivo As Integer) As List(Of TurmaBase)

		Function DaListaDisciplinasTurmaPorAnoCurso(idcurso As Integer, idano As Integer, idescola As Integer) As List(Of DTOdisciplinasTurmaSecundario)

		Function DaListaTurmas10ano(anolectivo As Integer) As List(Of TurmaBase)

		''' <summary>
		''' This overload targets an existing base class by its key inside a destination school.
		''' </summary>
		Sub MigrarTurma(pkTurmaOrigem As Integer,
						pkEscolaAgrupamentoDestino As Integer,
						pkTurmaBaseDestino As Integer,
						manterEncEdc As Boolean,
						manterEscalaoASE As Boolean,
						ldisciplinas As List(Of DTOdisciplinasTurmaSecundario),
						idcurso As Integer,
						user As String,
						ip As String
						)

		''' <summary>
		''' The overloads differ in their second and third parameters; a String third argument, such
		''' as a class name, selects this overload, and an Integer one selects the previous one.
		''' </summary>
		Sub MigrarTurma(pkTurmaOrigem As Integer,
						pkCursoBase As Integer,
						turma As String,
						manterEncEdc As Boolean,
						manterEscalaoASE As Boolean,
						ldisciplinas As List(Of DTOdisciplinasTurmaSecundario),
						idcurso As Integer,
						user As String,
						ip As String
						)

	End Interface
End Namespace
