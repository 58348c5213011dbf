/*
 * Holds the fixed string keys of the activity-proposal questionnaire and builds its default
 * questions. The question builder gives every Pergunta one of these keys as its ID.
 * QuestionarioService uses ID and Estrutura to find the proposal questionnaire and its structure
 * question in stored data. Changing a key value therefore stops those lookups from matching
 * questionnaires saved under the old value.
 */
using System.Collections.Generic;
using System.Linq;

namespace PAAServices.Questionarios
{
	public class Proposta
	{
		/// <summary>
		/// Questionnaire key. QuestionarioDefault uses it as the proposal questionnaire's ID, and
		/// RecoverLastYearQuestionary uses it to look that questionnaire up.
		/// </summary>
		public static string ID = "30acb13d-f54c-47ef-8f96-86746a7ba510";

		public static string Nome = "Proposta de atividade";

		/// <summary>
		/// Key of the structure question (p1). RecoverLastYearQuestionary finds this question by
		/// its ID, and finds the self-assessment question linked to it through IDAssociacao.
		/// </summary>
		public static string Estrutura = "891ed964-8303-4d67-b257-67be08800954";
		/// <summary>
		/// The keys from here down are used as Pergunta.ID values in ConfigInovar. Saved answers
		/// and linked questions refer to them through ID and IDAssociacao, so they must stay
		/// stable.
		/// </summary>
		public static string NomeAtividade = "57a1c017-2af3-457c-a4a3-c557d4847c12";
		public static string CategoriaModalidade = "c8901511-0c3b-427a-8002-c7223d2afc03";
		public static string DescricaoResumida = "fdfb8c6a-629b-4fa5-af5a-8581fdf82a3e";
		public static string ObjetivosProjEdu = "d7140639-c406-4b47-809c-46a143c99e4d";
		public static string Dinamizadores = "bcc787c5-af24-42d6-acfc-9293a5833bf5";
		public static string Calendarizacao = "72198a79-6d53-4606-bc4a-0e18f8463693";
		public static string Mes = "b613bcd4-5309-4ccc-8e39-2c069c929c09";
		public static string Dia = "772c5c0e-0f09-4041-bdec-07659cec2d6e";
		public static string Orcamento = "03f1009d-8523-4056-9205-2eb118554921";
		public static string CustoDespesas = "89ca4210-55ee-493a-aca1-7e0ab2c9a164";
		public static string FonteDeFinanciamento = "726a8924-ae6a-4a3e-b39c-9fa06b554979";
		public static string Recursos = "80bcfe21-98df-4752-936d-04510eebff9e";
		public static string PublicoAlvo = "a93af3fa-d5f0-4125-88bb-8273b0fe42a9";
		public static string NumeroParticipantes = "56a5febc-5892-4743-9e4b-49626c1572b5";
		public static string AnosDeEscolaridade = "e3a526a6-51bf-4a5e-a831-7f4319b7a7a1";
		public static string Alunos = "eca87ea7-3243-45d7-830e-06536fadd5bd";
		public static string Turmas = "3eea5d72-66ca-4296-9133-681a516722cd";
		public static string Escolas = "0bdedd9c-28f1-45f3-9900-84afea163a10";
		public static string Datas = "ca12866d-1e06-4cb3-bdd0-0e13ca7e3bab";

		/// <summary>
		/// Used by p99, the only question that starts inactive.
		/// </summary>
		public static string Equipas = "c89e9456-68ca-4c5d-9d11-817e0b057630";
		/// <summary>
		/// Used by p101, the last question by Ordem.
		/// </summary>
		public static string PublicoAlvoUtilizadores = "18a20890-0089-41f5-8781-217124671230";

		/// <summary>
		/// Builds new Pergunta objects on every call, so callers can change the result without
		/// touching other calls. No question sets IDLigacaoPergunta, so each active one counts as a
		/// base question in Questionario.GetPerguntasBase.
		/// </summary>
		public static List<Pergunta> ConfigInovar()
		{
			// Option list given only to p3. Other questions keep the empty list from the Pergunta
			// constructor.
			List<OpcaoResposta> lo = new List<OpcaoResposta>();

			string[] resps = { "Exposição/Mostra",
                        "Conferência/Palestra/Debate",
                        "Formação de pessoal docente",
                        "Formação de pessoal não docente",
                        "Projeto/clube interno",
                        "Projeto em parceria com entidade externa",
                        "Dia/Semana da escola/agrupamento",
                        "Visita de estudo",
                        "Concurso",
                        "Avaliação interna",
                        "Eco-escolas",
                        "Projeto de educação para a saúde (PES)",
                        "Atividade desportiva",
                        "Convívio/Comemoração",
                        "Outro" };

			// Each label becomes both the option ID and its displayed Valor. Renaming a label here
			// changes its ID too. PodeAlterar = false marks each default option as not alterable.
			foreach (var r in resps)
			{
				lo.Add(new OpcaoResposta
				{
					Ativo = true,
					ID = r,
					PodeAlterar = false,
					Valor = r
				});
			}

			// Structure question: mandatory, multiple choice, and can be neither deleted nor
			// deactivated. It has no options here. RecoverLastYearQuestionary forces its type back
			// to OpcaoMultipla when it copies an earlier year.
			var p1 = new Pergunta
			{
				Ativo = true,
				ID = Estrutura,
				Ordem = 1,
				PodeSerApagado = false,
				RespostaObrigatoria = true,
				PodeSerDesativada = false,
				Texto = "Estrutura no âmbito da qual é proposta a atividade",
				TipoDeResposta = TipoDeResposta.OpcaoMultipla,
				ToolTip = "",

			};
			var p2 = new Pergunta
			{
				Ativo = true,
				ID = NomeAtividade,
				Ordem = 2,
				RespostaObrigatoria = true,
				PodeSerApagado = false,
				PodeSerDesativada = false,
				Texto = "Nome da atividade",
				TipoDeResposta = TipoDeResposta.Texto,
				ToolTip = ""
			};
			// RespostaObrigatoria is not set, so it keeps the constructor default of false. This
			// is the only single-choice question that gets options at build time.
			var p3 = new Pergunta
			{
				Ativo = true,
				ID = CategoriaModalidade,
				Ordem = 3,
				PodeSerDesativada = true,
				PodeSerApagado = false,
				Texto = "Categoria/Modalidade",
				TipoDeResposta = TipoDeResposta.OpcaoUnica,
				ToolTip = "",
				OpcoesDeResposta = lo
			};
			var p4 = new Pergunta
			{
				Ativo = true,
				ID = DescricaoResumida,
				Ordem = 4,
				PodeSerApagado = false,
				RespostaObrigatoria = true,
				PodeSerDesativada = false,
				Texto = "Descrição resumida da atividade, referindo finalidades/objetivos específicos",
				TipoDeResposta = TipoDeResposta.Texto,
				ToolTip = ""
			};
			var p5 = new Pergunta
			{
				Ativo = true,
				ID = ObjetivosProjEdu,
				RespostaObrigatoria = true,
				Ordem = 5,
				PodeSerDesativada = false,
				PodeSerApagado = false,
				Texto = "Objetivos do Projeto Educativo (PE)",
				TipoDeResposta = TipoDeResposta.OpcaoMultipla,
				ToolTip = ""
			};
			var p6 = new Pergunta
			{
				Ativo = true,
				ID = Dinamizadores,
				Ordem = 6,
				PodeSerApagado = false,
				RespostaObrigatoria = true,
				PodeSerDesativada = false,
				Texto = "Dinamizadores da atividade",
				TipoDeResposta = TipoDeResposta.OpcaoMultipla,
				ToolTip = ""
			};
			// Mandatory single-choice question with no options at build time.
			var p7 = new Pergunta
			{
				Ativo = true,
				ID = Calendarizacao,
				Ordem = 7,
				RespostaObrigatoria = true,
				PodeSerDesativada = false,
				PodeSerApagado = false,
				Texto = "Calendarização da atividade",
				TipoDeResposta = TipoDeResposta.OpcaoUnica,
				ToolTip = ""
			};
			// Optional (default false) and can be deactivated. Ordem 8 is followed by p96 at Ordem
			// 9, not by a p9.
			var p8 = new Pergunta
			{
				Ativo = true,
				ID = Mes,
				Ordem = 8,
				PodeSerDesativada = true,
				PodeSerApagado = false,
				Texto = "Mês de realização",
				TipoDeResposta = TipoDeResposta.OpcaoMultipla,
				ToolTip = ""
			};
			// Numeric and explicitly optional. The Ordem values 1 to 19 leave slot 9 to p96
			// (Datas).
			var p10 = new Pergunta
			{
				Ativo = true,
				ID = Orcamento,
				Ordem = 10,
				RespostaObrigatoria = false,
				PodeSerApagado = false,
				PodeSerDesativada = true,
				Texto = "Custo/orçamento previsto (escola)",
				TipoDeResposta = TipoDeResposta.Numerico,
				ToolTip = ""
			};
			// Numeric question. RespostaObrigatoria is left at the constructor default of false.
			var p11 = new Pergunta
			{
				Ativo = true,
				ID = CustoDespesas,
				Ordem = 11,
				PodeSerDesativada = true,
				PodeSerApagado = false,
				Texto = "Custo/orçamento previsto (participantes)",
				TipoDeResposta = TipoDeResposta.Numerico,
				ToolTip = ""
			};
			var p12 = new Pergunta
			{
				Ativo = true,
				ID = FonteDeFinanciamento,
				Ordem = 12,
				PodeSerDesativada = true,
				PodeSerApagado = false,
				Texto = "Fonte de financiamento",
				TipoDeResposta = TipoDeResposta.Texto,
				ToolTip = ""
			};
			var p13 = new Pergunta
			{
				Ativo = true,
				ID = Recursos,
				Ordem = 13,
				PodeSerDesativada = true,
				PodeSerApagado = false,
				Texto = "Recursos e materiais necessários",
				TipoDeResposta = TipoDeResposta.Texto,
				ToolTip = ""
			};
			// Mandatory and cannot be deactivated. The questions that are mandatory and cannot be
			// deactivated are p1, p2, p4, p5, p6, p7 and p14; every other question here can be
			// deactivated.
			var p14 = new Pergunta
			{
				Ativo = true,
				ID = PublicoAlvo,
				Ordem = 14,
				PodeSerApagado = false,
				RespostaObrigatoria = true,
				PodeSerDesativada = false,
				Texto = "Público-alvo",
				TipoDeResposta = TipoDeResposta.OpcaoMultipla,
				ToolTip = ""
			};
			var p15 = new Pergunta
			{
				Ativo = true,
				ID = NumeroParticipantes,
				Ordem = 15,
				PodeSerDesativada = true,
				PodeSerApagado = false,
				Texto = "Número previsto de participantes",
				TipoDeResposta = TipoDeResposta.Numerico,
				ToolTip = ""
			};
			var p16 = new Pergunta
			{
				Ativo = true,
				ID = AnosDeEscolaridade,
				Ordem = 16,
				PodeSerDesativada = true,
				PodeSerApagado = false,
				Texto = "Anos de escolaridade",
				TipoDeResposta = TipoDeResposta.OpcaoMultipla,
				ToolTip = ""
			};
			// Turmas has Ordem 17 and Alunos has Ordem 18, even though the Alunos key is declared
			// first. Display order follows Ordem, not declaration order.
			var p17 = new Pergunta
			{
				Ativo = true,
				ID = Turmas,
				Ordem = 17,
				PodeSerDesativada = true,
				PodeSerApagado = false,
				Texto = "Turmas",
				TipoDeResposta = TipoDeResposta.OpcaoMultipla,
				ToolTip = ""
			};
			var p18 = new Pergunta
			{
				Ativo = true,
				ID = Alunos,
				Ordem = 18,
				PodeSerDesativada = true,
				PodeSerApagado = false,
				Texto = "Alunos",
				TipoDeResposta = TipoDeResposta.OpcaoMultipla,
				ToolTip = "Usar apenas nas situações em que a atividade se destina a um grupo específico de alunos, de uma ou mais turmas."
			};
			var p19 = new Pergunta
			{
				Ativo = true,
				ID = Escolas,
				Ordem = 19,
				PodeSerDesativada = true,
				PodeSerApagado = false,
				Texto = "Escolas",
				TipoDeResposta = TipoDeResposta.OpcaoMultipla,
				ToolTip = ""
			};
			// Declared out of sequence, but Ordem 9 places it between Mes (8) and Orcamento (10)
			// once questions are sorted by Ordem.
			var p96 = new Pergunta
			{
				Ativo = true,
				ID = Datas,
				Ordem = 9,
				PodeSerDesativada = true,
				PodeSerApagado = false,
				Texto = "Data de realização",
				TipoDeResposta = TipoDeResposta.OpcaoMultipla,
				ToolTip = ""
			};
			// Ativo = false keeps it out of GetPerguntasBase, and so out of GetPerguntasOrdenadas,
			// until it is activated. Ordem 100 places it after the numbered block if it is
			// activated.
			var p99 = new Pergunta
			{
				Ativo = false,
				ID = Equipas,
				Ordem = 100,
				PodeSerDesativada = true,
				PodeSerApagado = false,
				Texto = "Equipas dinamizadoras",
				TipoDeResposta = TipoDeResposta.OpcaoMultipla,
				ToolTip = "Usar nas situações em que a atividade é dinamizada por grupos de utilizadores (por exemplo, 'diretores de turma')."
			};
			// Optional and deactivatable. With Ordem 101 it sorts last.
			var p101 = new Pergunta
			{
				Ativo = true,
				ID = PublicoAlvoUtilizadores,
				Ordem = 101,
				PodeSerApagado = false,
				RespostaObrigatoria = false,
				PodeSerDesativada = true,
				Texto = "Destinatários (não-alunos) da atividade",
				TipoDeResposta = TipoDeResposta.OpcaoMultipla,
				ToolTip = "Usar apenas nas situações em que a atividade se destina a um público-alvo que não seja constituído por alunos."
			};

			// The list order mirrors Ordem for readability. Display code sorts by Ordem, e.g. 1,
			// 2, …, 8, 9 (p96), 10, …, 19, then 100 and 101.
			return new List<Pergunta> { p1, p2, p3, p4, p5, p6, p7, p8, p96, p10, p11, p12, p13, p14, p15, p16, p17, p18, p19, p99, p101 }.ToList();
		}
	}
}
