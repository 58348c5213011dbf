/*
 * Models one activity proposal as a few scalar fields plus Questionario, a dictionary of answer
 * lists keyed by question ID, which most getters read instead of dedicated fields. Changes arrive
 * through the Apply overloads: each takes a command object, usually appends its print to
 * ListaHistorico, then updates fields or answers. ApplyQuestionario turns a batch of submitted
 * answers into ApplyQuestion commands, using question texts from the school year's surveys.
 * Schools, classes, levels and objectives are loaded once and cached in private lists.
 * GetAnalysisData writes extra reporting entries into the same answer dictionary.
 */
using System.Collections.Generic;
using System.Linq;
using MilaLia.Core.Extensions;
using MilaLia.Core.Extensions.Collections;
using PAAServices.Anos;
using PAAServices.Escolas;
using PAAServices.PlanosAnuais;
using PAAServices.Questionarios;
using static PAAServices.Questionarios.PerguntaComRespostas;
using PAAServices.Turmas;
using PAAServices.Utilizadores;

namespace PAAServices.Atividades
{
    public class Atividade
    {
        /// <summary>
        /// Passed to Try as the second argument in text getters; because it holds one blank
        /// response, First().ValorText on it yields "" instead of throwing. Whenever this list is
        /// returned, list-valued getters give a single "" entry, not an empty list.
        /// </summary>
        private static List<Resposta> emptyRP = new[] {new Resposta() {ID = "", ValorText = ""}}.ToList();
        /// <summary>
        /// Same idea for numeric getters: its ID "0" makes int.Parse return 0, so Periodo() or
        /// Grau() give 0 and list getters give [0] when it is returned.
        /// </summary>
        private static List<Resposta> emptyRPInt = new[] {new Resposta() {ID = "0", ValorText = ""}}.ToList();

        /// <summary>
        /// These four lists are per-instance caches filled by Anos(), Objectivos(), Escolas() and
        /// Turmas(). They count as unloaded while empty, so a lookup that finds nothing is repeated
        /// on every call.
        /// </summary>
        private List<Level> _Anos = new List<Level>();
        private List<ObjetivoPlanoAnual> _Objectivos = new List<ObjetivoPlanoAnual>();
        private List<Escola> _Escolas = new List<Escola>();
        private List<Turma> _Turmas = new List<Turma>();
        private string _MotivoCacelamento;
        private string _MotivoCacelamentoText;
        private string _MotivoDevolucao;
        private string _MotivoDevolucaoText;

        public Atividade()
        {
            ListaHistorico = new List<RegistoHistorico>();
            Anexos = new List<int>();
            Questionario = new Dictionary<string, List<Resposta>>();

            #region funcao de compatibilidade de versões

            if (!string.IsNullOrEmpty(MotivoCacelamento))
            {
                MotivoCacelamentoText = MotivoCacelamento;
                MotivoCacelamento = "";
            }
            if (!string.IsNullOrEmpty(MotivoDevolucao))
            {
                MotivoDevolucaoText = MotivoDevolucao;
                MotivoDevolucao = "";
            }

            #endregion
        }

        public int Id { get; set; }
        public int Numero { get; set; }
        public List<string> Historico { get; set; }
        public List<RegistoHistorico> ListaHistorico { get; set; }
        public int NumeroRespostasDinamizadores { set; get; }
        public int IDPlanoAnual { set; get; }
        public EstadoAtivade EstadoAtivade { get; set; }
        public int AnoLetivo { set; get; }
        public int IDUtilizador { set; get; }
        public string NomeUtilizador { set; get; }
        public bool Publicado { get; set; }
        public bool Cancelado { get; set; }
        public bool Plurianual { get; set; }

        public bool Deleted { get; set; }
        public System.DateTime? DeletedOn { get; set; }
        public System.DateTime? CreatedOn { get; set; }

        public bool Locked { get; set; }

        public int IDUtilizadorCancelamento { get; set; }
        public int IDMotivoCancelamento { get; set; }

        #region Detalhes Cancelamento/Devolução

        /// <summary>
        /// Once a reason is stored, null or empty assignments are ignored, so a text cannot be
        /// cleared. Example: with "X" stored, setting "" leaves "X", while setting "Y" replaces it.
        /// </summary>
        public string MotivoCacelamentoText
        {
            get { return _MotivoCacelamentoText; }
            set
            {
                if (!string.IsNullOrEmpty(_MotivoCacelamentoText) && string.IsNullOrEmpty(value))
                    return;
                _MotivoCacelamentoText = value;
            }
        }

        /// <summary>
        /// Reading this returns null before any assignment and "" after one. A non-empty value is
        /// moved into the text field directly, skipping the guard in MotivoCacelamentoText.
        /// </summary>
        public string MotivoCacelamento //depreciado
        {
            get { return _MotivoCacelamento; }
            set
            {
                if (!string.IsNullOrEmpty(value))
                {
                    _MotivoCacelamentoText = value;
                    _MotivoCacelamento = "";
                }
                _MotivoCacelamento = "";
            }
        }

        public int IDUtilizadorDevolucao { get; set; }

        /// <summary>
        /// Same keep-once-set rule as MotivoCacelamentoText: an empty value never overwrites a
        /// stored reason.
        /// </summary>
        public string MotivoDevolucaoText
        {
            get { return _MotivoDevolucaoText; }
            set
            {
                if (!string.IsNullOrEmpty(_MotivoDevolucaoText) && string.IsNullOrEmpty(value))
                    return;
                _MotivoDevolucaoText = value;
            }
        }

        /// <summary>
        /// Mirrors MotivoCacelamento: non-empty values go into MotivoDevolucaoText, and this
        /// property itself only ever holds "".
        /// </summary>
        public string MotivoDevolucao //depreciado
        {
            get { return _MotivoDevolucao; }
            set
            {
                if (!string.IsNullOrEmpty(value))
                {
                    _MotivoDevolucaoText = value;
                    _MotivoDevolucao = "";
                }
                _MotivoDevolucao = "";
            }
        }

        #endregion

        /// <summary>
        /// Keys are question ID strings. Each value holds the responses to that question, where ID
        /// carries a numeric or selection identifier and ValorText the display text.
        /// </summary>
        public Dictionary<string, List<Resposta>> Questionario { set; get; }

        //sqlserver extrafields
        public List<int> Anexos { get; set; }

        public string Despesas()
        {
            return Questionario.Try(Proposta.CustoDespesas,emptyRP).First().ValorText;
        }

        public List<string> DinamizadoresDaAtividade()
        {
            return Questionario.Try(Proposta.Dinamizadores,emptyRP).Select(x => x.ValorText).ToList();
        }

        /// <summary>
        /// Parses each response ID as an int, so a non-numeric ID throws FormatException. When the
        /// fallback list is used, the result is [0].
        /// </summary>
        public List<int> ListaIdUtilizadorDinamizador()
        {
            return Questionario.Try(Proposta.Dinamizadores,emptyRPInt).Select(x =>
            {
                return int.Parse(x.ID);
            }).ToList();
        }

        public List<string> Alunos()
        {
            return Questionario.Try(Proposta.Alunos,emptyRP).Select(x => x.ValorText).ToList();
        }

        public string FonteFinanciamento()
        {
            return Questionario.Try(Proposta.FonteDeFinanciamento,emptyRP).First().ValorText;
        }

        public string Nome()
        {
            return Questionario.Try(Proposta.NomeAtividade, emptyRP).First().ValorText;
        }

        public string Orcamento()
        {
            return Questionario.Try(Proposta.Orcamento, emptyRP).First().ValorText;
        }

        public string RecursosNecessarios()
        {
            return Questionario.Try(Proposta.Recursos, emptyRP).First().ValorText;
        }

        public string ResumoAtividade()
        {
            return Questionario.Try(Proposta.DescricaoResumida, emptyRP).First().ValorText;
        }

        public string CategoriaModalidade()
        {
            return Questionario.Try(Proposta.CategoriaModalidade, emptyRP).First().ValorText;
        }

        /// <summary>
        /// Yields [0] when the fallback is used. ListaEstrutura below returns the same result.
        /// </summary>
        public List<int> Estrutura()
        {
            return Questionario.Try(Proposta.Estrutura, emptyRPInt).Select(x => int.Parse(x.ID)).ToList();
        }

        /// <summary>
        /// metodo preve deprecação
        /// </summary>
        /// <returns></returns>
        public List<int> ListaEstrutura()
        {
            return Questionario.Try(Proposta.Estrutura, emptyRPInt).Select(x => int.Parse(x.ID)).ToList();
        }
        /// <summary>
        /// Keeps the Level.All entries whose ID appears among the parsed answer IDs. The result is
        /// cached only if non-empty.
        /// </summary>
        public List<Level> Anos()
        {
            if (_Anos.Count == 0)
            {
                var idsAnos = Questionario.Try(Proposta.AnosDeEscolaridade, emptyRPInt).Select(x => int.Parse(x.ID));
                _Anos = Level.All.Where(x => idsAnos.Contains(x.ID)).ToList();
            }
            return _Anos;
        }

        /// <summary>
        /// Each parsed ID is cast to Publico without a range check, so an unknown number becomes an
        /// unnamed enum value; the fallback gives (Publico)0.
        /// </summary>
        public List<Publico> PublicoAlvo()
        {
            return Questionario.Try(Proposta.PublicoAlvo, emptyRPInt).Select(x => (Publico) int.Parse(x.ID)).ToList();
        }

        /// <summary>
        /// Cached like Anos; the parsed IDs are resolved through TurmaService.
        /// </summary>
        public List<Turma> Turmas()
        {
            if (_Turmas.Count == 0)
            {
                var ids = Questionario.Try(Proposta.Turmas, emptyRPInt).Select(x => int.Parse(x.ID));
                _Turmas = TurmaService.GetByIds(ids);
            }
            return _Turmas;
        }

        /// <summary>
        /// The answers' ValorText strings, not their IDs, are sent to PlanoAnualService together
        /// with IDPlanoAnual to resolve objectives.
        /// </summary>
        public List<ObjetivoPlanoAnual> Objectivos()
        {
            if (_Objectivos.Count == 0)
            {
                var ids = Questionario.Try(Proposta.ObjetivosProjEdu, emptyRPInt).Select(x => x.ValorText).ToList();
                _Objectivos = PlanoAnualService.GetObjetivos(IDPlanoAnual, ids);
            }
            return _Objectivos;
        }

        /// <summary>
        /// The result depends on whether Objectivos() has loaded anything: before that, or when it
        /// found nothing, the raw answer texts come back; after it, the objective descriptions do.
        /// </summary>
        public List<string> ObjectivosTxt()
        {
            if (_Objectivos.Count == 0)
                return
                    Questionario.Try(Proposta.ObjetivosProjEdu, emptyRPInt).Select(x => x.ValorText).ToList();
            return _Objectivos.Select(x => x.Descricao).ToList();
        }

        public List<int> Meses()
        {
            return Questionario.Try(Proposta.Mes, emptyRPInt).Select(x => int.Parse(x.ID)).ToList();
        }

        /// <summary>
        /// Sorts the date answers chronologically but returns the original strings. Each ValorText
        /// must be at least 20 characters long, or Substring throws. No answers give an empty list,
        /// since the fallback here is empty.
        /// </summary>
        public List<string> Datas()
        {
            var dat = new List<string>();
            var ls = Questionario.Try(Proposta.Datas, new List<Resposta>());
            var d = new List<System.Tuple<System.DateTime, string>>();
            foreach (var x in ls)
            {
                // Characters 0 to 9 are taken as the date and 15 to 19 as the time, joined with a
                // space and parsed with DateTime.Parse under the current culture.
                var _d = x.ValorText.Substring(0, 10);
                var _h = x.ValorText.Substring(15, 5);
                d.Add(System.Tuple.Create(System.DateTime.Parse(_d + " " + _h), x.ValorText));
            }
            var o = d.OrderBy(x => x.Item1).ToList();
            dat.AddRange(o.Select(x => x.Item2));
            return dat;
        }

        /// <summary>
        /// The selected period's ID parsed as an int; PeriodoNome reads the text of the same
        /// answer.
        /// </summary>
        public int Periodo()
        {
            return int.Parse(Questionario.Try(Proposta.Calendarizacao, emptyRPInt).First().ID);
        }

        public string PeriodoNome()
        {
            return Questionario.Try(Proposta.Calendarizacao, emptyRP).First().ValorText;
        }

        public string NumeroDeParticipantes()
        {
            return Questionario.Try(Proposta.NumeroParticipantes, emptyRP).First().ValorText;
        }


        /// <summary>
        /// Reads the self-assessment survey, not the proposal one; the fallback gives 0.
        /// </summary>
        public int Grau() //autoavaliacao
        {
            return int.Parse(Questionario.Try(AutoAvaliacao.Grau, emptyRPInt).First().ID);
        }

        public string AspetosPositivos()
        {
            return Questionario.Try(AutoAvaliacao.ApetosPositivos, emptyRP).First().ValorText;
        }

        public string AspetosNegativos()
        {
            return Questionario.Try(AutoAvaliacao.ApetosNegativos, emptyRP).First().ValorText;
        }

        /// <summary>
        /// Cached like Anos; the parsed IDs are resolved through EscolaService.
        /// </summary>
        public List<Escola> Escolas()
        {
            if (_Escolas.Count == 0)
            {
                var ids = Questionario.Try(Proposta.Escolas, emptyRPInt).Select(x => int.Parse(x.ID));
                _Escolas = EscolaService.GetByIds(ids);
            }
            return _Escolas;
        }

        public List<int> ListaIdUtilizadorPublicoAlvo()
        {
            return
                Questionario.Try(Proposta.PublicoAlvoUtilizadores, emptyRPInt)
                    .Select(x => int.Parse(x.ID))
                    .ToList();
        }

        /// <summary>
        /// True while Id still holds its default of 0.
        /// </summary>
        public bool IsNew()
        {
            return this.Id == 0;
        }

        #region questionario methods

        /// <summary>
        /// The proposal and self-assessment question lists of the survey for AnoLetivo are merged,
        /// so an answer key from either survey finds its question text. Every key in q is applied,
        /// even one matching no question; that key is logged with an empty text.
        /// </summary>
        public void ApplyQuestionario(Dictionary<string, List<Resposta>> q, string by)
        {
            var surveyQuestions = QuestionarioService.Get(this.AnoLetivo);
            var perguntas = surveyQuestions.FirstOrDefault(x => x.ID == Questionarios.Proposta.ID).Perguntas;
            perguntas.AddRange(surveyQuestions.FirstOrDefault(x => x.ID == Questionarios.AutoAvaliacao.ID).Perguntas);
            foreach (var pkt in q)
            {
                var pergunta = perguntas.FirstOrDefault(x => x.ID == pkt.Key);
                var valueToLog = "";
                if (pergunta != null) valueToLog = pergunta.Texto;

                // The command carries who made the change, the current time, the previous answers
                // (an empty list if none) and the new ones, so its print can describe the change.
                Apply(new ApplyQuestion(by, System.DateTime.Now, Questionario.Try(pkt.Key, new List<Resposta>()), valueToLog, pkt.Key, pkt.Value,EstadoAtivade));
            }
        }

        #endregion

        #region "Events"

        public void Apply(ApplyPlurianual c)
        {
            Plurianual = c.plurianual;
        }

        /// <summary>
        /// A history entry is added only when the command's log text is not empty. The stored
        /// answer list is replaced as a whole, not merged.
        /// </summary>
        public void Apply(ApplyQuestion c)
        {
            if (c.GetCommandPrint().LogText != "")
                ListaHistorico.Add(c.GetCommandPrint());
            Questionario[c.questionID] = c.answer;
        }

        public void Apply(ChangeStateCommand c)
        {
            ListaHistorico.Add(c.GetCommandPrint());
            EstadoAtivade = c.state;
        }

        public void Apply(ChangeProponenteCommand c)
        {
            ListaHistorico.Add(c.GetCommandPrint());
        }

        public void Apply(DeleteCommand c)
        {
            ListaHistorico.Add(c.GetCommandPrint());
            Deleted = true;
            DeletedOn = c.CreatedOn;
        }

        public void Apply(LockCommand c)
        {
            ListaHistorico.Add(c.GetCommandPrint());
            Locked = true;
        }

        /// <summary>
        /// The three checks run in sequence, but each target state matches none of the later
        /// checks, so at most one applies. Example: Validada becomes CanceladaValidada and then
        /// stays. Other states are left unchanged, yet the history entry is still added.
        /// </summary>
        public void Apply(ChangeToCancelStateCommand c)
        {
            ListaHistorico.Add(c.GetCommandPrint());
            if (EstadoAtivade==EstadoAtivade.Submetida) EstadoAtivade = EstadoAtivade.CanceladaSubmetida;
            if (EstadoAtivade==EstadoAtivade.Validada) EstadoAtivade = EstadoAtivade.CanceladaValidada;
            if (EstadoAtivade==EstadoAtivade.Aprovada) EstadoAtivade = EstadoAtivade.CanceladaAprovada;
        }

        #endregion

        #region Analysis VIEWS

        /// <summary>
        /// Returns "" for an unanswered question. Otherwise it returns one answer's text, or
        /// several texts joined with ", ". Zero responses give "" through the join.
        /// </summary>
        public string GetAnswer(string questionID)
        {
            if (!Questionario.ContainsKey(questionID))
                return "";
            var qr = Questionario[questionID];
            // Dates are sorted and joined with "; " rather than shown in their stored order.
            if (questionID == Proposta.Datas)
                return string.Join("; ", Datas());
            if (questionID == Proposta.ObjetivosProjEdu) //handle especial para os Objectivos de projeto educativo (livres)
            {
                // Each objective response shows its ID, or its ValorText when the ID is blank.
                // Example: one response with ID "3" and one with ID "" and text "X" give "3, X".
                if (qr.Count() == 1)
                {
                    if (qr.First().ID.Trim() == "") return qr.First().ValorText;
                    else return qr.First().ID;
                }
                else
                {
                    var ids = new List<string>();
                    foreach (var rp in qr)
                    {
                        if (rp.ID.Trim() == "") ids.Add(rp.ValorText);
                        else ids.Add(rp.ID);
                    }

                    return string.Join(", ", ids);
                }
            }
            if (qr.Count() == 1)
                return qr.First().ValorText;
            else
                return string.Join(", ", qr.Select(x => x.ValorText));
        }

        /// <summary>
        /// Writes into Questionario itself, not a copy, so these extra entries stay in the
        /// activity's answers and show up later in GetAnswer and GetAnalysisDataAval.
        /// </summary>
        public Dictionary<string, List<Resposta>> GetAnalysisData(bool refresh=true)
        {
            var d = Questionario;
            // The state entry's key serves as a marker: with refresh false and the entries already
            // present, nothing is rebuilt.
            if (!refresh && d.ContainsKey("0cccd7e6-c9b0-40f7-a40f-cce2657b62be"))
                return d;

            var estadoText = EstadoAtivade.GetDescription();
            var estadoList = new List<Resposta>();
            estadoList.Add(new Resposta() {ID = estadoText, ValorText = estadoText});
            d["0cccd7e6-c9b0-40f7-a40f-cce2657b62be"] = estadoList;//estado

            var list = new List<Resposta>();
            string anwser = "";
            // The reason text is looked up only for a positive reason ID; otherwise the entry
            // holds ID "0" and an empty text.
            if (IDMotivoCancelamento > 0)
            {
                anwser = QuestionarioService.GetMotivoById(IDMotivoCancelamento).Texto; 
            }
            list.Add(new Resposta() { ID = IDMotivoCancelamento.ToString(), ValorText = anwser});
            d["233f8451-defa-4fdd-948c-7a65d4679ee2"] = list;//Motivo de cancelamento

            var listUti = new List<Resposta>();
            // The stored NomeUtilizador is used when present; if not, the name is fetched from
            // UserNameCache.
            listUti.Add(new Resposta() { ID = IDUtilizador.ToString(), ValorText = string.IsNullOrEmpty(NomeUtilizador) ? UserNameCache.GetUserFullName(IDUtilizador):NomeUtilizador });
            d["8d3c13e9-2dd1-4e3f-b8e7-bb30da363ece"] = listUti;//criador da atividade

            var listNum = new List<Resposta>();
            listNum.Add(new Resposta() { ID = Numero.ToString(), ValorText = Numero.ToString() });
            d["65c2705a-f8b0-42f8-bb3f-4a93eef4c592"] = listNum;//número sequencial da atividade

            return d;
        }

        /// <summary>
        /// Returns the live answer dictionary without adding entries, though entries from an
        /// earlier GetAnalysisData call remain in it.
        /// </summary>
        public Dictionary<string, List<Resposta>> GetAnalysisDataAval()
        {
            return Questionario;
        }

        #endregion
    }
}
