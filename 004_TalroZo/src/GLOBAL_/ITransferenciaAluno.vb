' Contract for moving students between schools through the MilaLiaWS transfer service. One side
' lists schools, saves or deletes pending transfers and checks send logs; the other lists students
' available for a school, saves an incoming student file and checks receive logs.
Imports TalroZo.DALDTOs
Imports InovarDal.DALIDENT
Namespace GLOBAL_
	Public Interface ITransferenciaAluno

		''' <summary>
		''' Returns the DTOSchool type defined by the MilaLiaWS.TransferenciaNaNuvem client, as does
		''' DaEscolasMISI.
		''' </summary>
		Function DaEscolasInovarMISI() As List(Of MilaLiaWS.TransferenciaNaNuvem.DTOSchool)

		Function DaEscolasMISI() As List(Of MilaLiaWS.TransferenciaNaNuvem.DTOSchool)

		Function DaTransferencias() As List(Of DTOAlunoParaTransferir)

		Function VerificaErrosLogsEnvios() As String

		Function VerificaAlunos(lProcessos As List(Of Integer)) As List(Of IdentAluno)

		Function VerificaAlunoJaTransferido(processo As Integer) As Boolean

		Sub SaveTransferencias(lista As List(Of DTOAlunoParaTransferir), ip As String, user As String, anoLectivo As Integer)

		Sub ApagaTransferencia(aluno As DTOAlunoParaTransferir)

		Function DaAlunosParaImportar(schoolID As String, tempUrl As String) As List(Of DTOAlunosDisponiveisEImportados)

		''' <summary>
		''' Saves one incoming DTOTransactions file; GetHabilitacoesToShow reads the same kind of
		''' file and URL to show qualifications.
		''' </summary>
		Function GuardaAluno(ficheiro As MilaLiaWS.TransferenciaNaNuvem.DTOTransactions, tempUrl As String, codMisiEscola As Integer, user As String, ip As String) As String

		Function GetHabilitacoesToShow(ficheiro As MilaLiaWS.TransferenciaNaNuvem.DTOTransactions, tempUrl As String) As IOStudentGalmelio.Habilitation

		Function VerificaErrosLogsRecepcoes() As String

	End Interface

End Namespace
