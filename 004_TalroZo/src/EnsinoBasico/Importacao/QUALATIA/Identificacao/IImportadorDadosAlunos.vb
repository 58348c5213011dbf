' Defines how students are loaded and imported, keyed by a chosen matching field. CarregaDados
' loads the data, with or without the two extra String arguments; GetErrosCarregamento reports
' loading errors; IniciaImportacao runs the import for a school year and user and returns one
' RegistoImportacao per record.
Imports TalroZo.EnsinoBasico.Importacao

Namespace EnsinoBasico.Importacao.QUALATIA.Identificacao

	''' <summary>
	''' Flags means values combine bitwise: NIF's 5 has the same bits as Processo Or Nome (1 Or 4),
	''' so a HasFlag test for Processo or for Nome is also true for NIF.
	''' </summary>
	<Flags>
    Public Enum ActualizacaoPor
        Processo = 1
        Arquivo = 2
        Nome = 4
		NIF = 5
	End Enum

    Public Interface IImportadorDadosAlunos

        Sub CarregaDados(actualizarPor As ActualizacaoPor)

        Sub CarregaDados(pw As String, p As String, actualizarPor As ActualizacaoPor)

		Function GetErrosCarregamento() As String

		''' <summary>
		''' Takes the same RegistoImportacao sequence that IniciaImportacao returns, so its result
		''' can be passed straight in; comDescricao defaults to True.
		''' </summary>
		Function GetErrosRegistosImportados(registos As IEnumerable(Of QUALATIA.DTO.RegistoImportacao),
											Optional comDescricao As Boolean = True
											) As String

		Function IniciaImportacao(actualizarPeloCampo As ActualizacaoPor,
                                  criarSeNaoExistir As Boolean,
                                  AnoLectivo As Integer,
                                  UserID As Integer,
                                  UserName As String,
                                  IP As String
                                  ) As IEnumerable(Of QUALATIA.DTO.RegistoImportacao)

	End Interface

End Namespace
