using System.Collections.Generic;
using System.Linq;


namespace PAAServices.Questionarios
{
	/// <summary>
	/// A questionnaire question; sub-questions point to their parent through IDLigacaoPergunta and,
	/// optionally, to a parent answer through LigacaoRepostaPergunta.
	/// </summary>
	public class Pergunta
	{
		#region Parâmetros de configuração
		public FonteDeDados Fonte;
		#endregion

		#region Configuração individual
		/// <summary>
		/// Identificador
		/// </summary>
		public string ID { get; set; }
		/// <summary>
		/// Texto da pergunta
		/// </summary>
		public string Texto { get; set; }
		/// <summary>
		/// Tooltip da pergunta
		/// </summary>
		public string ToolTip { get; set; }
		/// <summary>
		/// Tipo de resposta da pergunta
		/// </summary>
		public TipoDeResposta TipoDeResposta { get; set; }
		/// <summary>
		/// Opções de resposta
		/// </summary>
		public List<OpcaoResposta> OpcoesDeResposta { get; set; }
		/// <summary>
		/// Ordem no questionario
		/// </summary>
		public int Ordem { get; set; }
		/// <summary>
		/// Se esta pergunta esta ativa
		/// </summary>
		public bool Ativo { get; set; }
		/// <summary>
		/// Se é de resposta obrigatoria
		/// </summary>
		public bool RespostaObrigatoria { get; set; }
		/// <summary>
		/// Se pode ser removida (estando no DEFAULT TERA isto a FALSE de certeza)
		/// </summary>
		public bool PodeSerApagado { get; set; }
		/// <summary>
		/// Se pode ser desativada
		/// </summary>
		public bool PodeSerDesativada { get; set; }
		/// <summary>
		/// Se após aprovação do questionario pode ser editada as suas opçðes de resposta associadas (estando no DEFAULT TERA isto a FALSE de certeza)
		/// </summary>
		public bool PodeSerEditadaPosAprovacao { get; set; }
		/// <summary>
		/// Identificador da associação neste caso utilizado na fonte IAssociacao
		/// </summary>
		public string IDAssociacao { get; set; }

		#endregion

		#region Parâmetros de runtime
		/// <summary>
		/// Dados associados configurados apenas no Inovar+
		/// </summary>
		public List<PerguntaComRespostas.Resposta> RespostasParaAPI { get; set; }


		/// <summary>
		/// Defaults favour user-created questions: inactive, optional, removable and able to be
		/// disabled, with an empty option list rather than null.
		/// </summary>
		public Pergunta()
		{
			this.Ativo = false;
			this.RespostaObrigatoria = false;
			this.PodeSerApagado = true;
			this.PodeSerDesativada = true;
			this.PodeSerEditadaPosAprovacao = false;
			this.IDAssociacao = "";
			this.Fonte = FonteDeDados.Vazia;
			// Never null after construction, so callers can add options without checking.
			this.OpcoesDeResposta = new List<OpcaoResposta>();
			this.TipoDeResposta = TipoDeResposta.Texto;
		}
		#endregion

		public string IDLigacaoPergunta { get; set; }

		public string LigacaoRepostaPergunta { get; set; }
	}

	public class OpcaoResposta
	{
		/// <summary>
		/// Identificador
		/// </summary>
		public string ID { get; set; }
		/// <summary>
		/// Opção de resposta
		/// </summary>
		public string Valor { get; set; }
		/// <summary>
		/// Se esta opção de resposta esta ativa
		/// </summary>
		public bool Ativo { get; set; }
		/// <summary>
		/// Se pode ser alterada
		/// </summary>
		public bool PodeAlterar { get; set; }
	}

	/// <summary>
	/// Holds every question, active or not; hierarchy and ordering are derived from the links on
	/// each Pergunta.
	/// </summary>
	public class Questionario
	{
		/// <summary>
		/// Identificador
		/// </summary>
		public string ID { get; set; }
		/// <summary>
		/// Nome do questionario
		/// </summary>
		public string Nome { get; set; }
		/// <summary>
		/// Perguntas do formulário (ATIVAS e INATIVAS)
		/// </summary>
		public List<Pergunta> Perguntas { get; set; }
		/// <summary>
		/// Ordenação dos questionários
		/// </summary>
		public int Ordem { get; set; }

		/// <summary>
		/// Top-level questions are active and have neither link set; inactive questions are left
		/// out here.
		/// </summary>
		public List<Pergunta> GetPerguntasBase()
		{
			return Perguntas.FindAll(x =>
					x.Ativo && string.IsNullOrEmpty(x.IDLigacaoPergunta) && string.IsNullOrEmpty(x.LigacaoRepostaPergunta));
		}

		/// <summary>
		/// Returns sub-questions whether they are active or not.
		/// </summary>
		public List<Pergunta> GetSubPerguntas(string idPerguntaBase)
		{
			return Perguntas.FindAll(x => x.IDLigacaoPergunta == idPerguntaBase);
		}
		public List<Pergunta> GetSubPerguntas(string idPerguntaBase, string respostaPerguntaBase)
		{
			return Perguntas.FindAll(x => 
					x.IDLigacaoPergunta == idPerguntaBase && x.LigacaoRepostaPergunta == respostaPerguntaBase);
		}

		/// <summary>
		/// Depth counts the question itself, so a top-level question gives 1 and its child gives 2.
		/// A link cycle would make this recurse without end.
		/// </summary>
		public int Profundidade(Pergunta p)
		{
			if (p == null) return 0;
			return Profundidade(Perguntas.Find(x => x.ID == p.IDLigacaoPergunta)) + 1;
		}

		/// <summary>
		/// Depth-first order: each base question is followed by its whole subtree, with siblings
		/// sorted by Ordem. For example, A(1) with children B(2) and C(1) gives A, C, B.
		/// </summary>
		public List<Pergunta> GetPerguntasOrdenadas()
		{
			List<Pergunta> perguntas = new List<Pergunta>();

			foreach (Pergunta p in GetPerguntasBase().OrderBy(x => x.Ordem))
			{
				perguntas.Add(p);

				perguntas.AddRange(GetPerguntasOrdenadas(p));
			}

			return perguntas;
		}

		private List<Pergunta> GetPerguntasOrdenadas(Pergunta perg)
		{
			List<Pergunta> perguntas = new List<Pergunta>();

			// Children are added whatever their Ativo flag, unlike the base level.
			foreach (Pergunta p in Perguntas.FindAll(x => x.IDLigacaoPergunta == perg.ID).OrderBy(x => x.Ordem))
			{
				perguntas.Add(p);

				perguntas.AddRange(GetPerguntasOrdenadas(p));
			}

			return perguntas;
		}

	}
}
