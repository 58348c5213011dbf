' Contract for sending students to the SIGE3 web service, by class, by single enrolment or by EFA
' or Profij class, and for related checks and updates. Each Create call receives the service URL
' and returns a Tuple of an Integer and a String; the longer ones also take a ProgressReporter for
' progress. ColocaAlunosSemTurma and VerificaLigacaoWebServiceSigeOK take an already built
' SIGE3WebServiceSoap client instead of a URL.
Imports TalroZo.DALDTOs
Imports BriteRix.Sige3ws36
Namespace GLOBAL_
	Public Interface ISige3Service

		''' <summary>
		''' IDAluno defaults to 0 when the caller omits it; this is the only Create call that also
		''' takes the user and IP.
		''' </summary>
		Function CreateUsers_PelaTurmaEFA(url As String,
											  NomeEscolaTurma As String,
											  IDTurma As Integer,
											  exportarAutorizacaoSaida As Boolean,
											  atualizaFoto As Boolean,
											  Utilizador As String,
											  IP As String,
											  PBar As MilaLia.Core.Shared.ProgressReporter,
											  Optional IDAluno As Integer = 0
											  ) As Tuple(Of Integer, String)

		''' <summary>
		''' Takes the escalao configuration DTO and school ID that the EFA variant lacks, with the
		''' SASE flag choosing whether escalões are sent.
		''' </summary>
		Function CreateUsers_PelaTurma(url As String,
																		NomeEscolaTurma As String,
																		IDTurma As Integer,
																		ExportarEscaloesSase As Boolean,
																		IdEscola As Integer,
																		AnoLectivo As Integer,
																		DTOEquivEsc As DTOConfigEscalaoSIGE3,
																		exportarAutorizacaoSaida As Boolean,
																		AtualizarFoto As Boolean,
																		PBar As MilaLia.Core.Shared.ProgressReporter
																		) As Tuple(Of Integer, String)

		''' <summary>
		''' Sends one enrolment rather than a class, with the same escalao options as
		''' CreateUsers_PelaTurma.
		''' </summary>
		Function CreateUser(url As String,
																IDMatricula As Integer,
																IDEscola As Integer,
																AnoLectivo As Integer,
																DTOEquivEsc As DTOConfigEscalaoSIGE3,
																exportarAutorizacaoSaida As Boolean,
																ExportarEscaloesSase As Boolean,
																AtualizarFoto As Boolean,
																PBar As MilaLia.Core.Shared.ProgressReporter) As Tuple(Of Integer, String)

		Function ColocaAlunosSemTurma(ws As SIGE3WebServiceSoap) As Boolean

		Function VerificaLigacaoWebServiceSigeOK(ws As SIGE3WebServiceSoap) As Boolean

		Function CreateUsers_PelaTurmaProfij(url As String,
																		NomeEscolaTurma As String,
																		IDTurma As Integer
																		) As Tuple(Of Integer, String)

		''' <summary>
		''' Returns a list of Strings instead of a Tuple; the two Boolean flags tell which kind of
		''' class IDTurma refers to.
		''' </summary>
		Function UpdateFiliacaoSige(url As String,
                                                                        IDTurma As Integer,
            TurmaRegular As Boolean,
            TurmaProfissional As Boolean) As List(Of String)
	End Interface

End Namespace
