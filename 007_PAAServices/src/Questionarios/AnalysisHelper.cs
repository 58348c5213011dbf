/*
 * Builds flattened, ordered question lists for analysis views of one year's questionnaires. Each
 * method takes one questionnaire's questions from QuestionarioService.Get(ano). It keeps the
 * top-level ones, those with an empty IDLigacaoPergunta, in Ordem order, and after each one
 * appends its descendants through the recursive GetSubs, which gives a depth-first sequence. Some
 * variants wrap this list with synthetic columns keyed by the GUID constants: a number column
 * first, and state, cancellation-reason, proposer or answer-count columns last.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace PAAServices.Questionarios
{
    public  class AnalysisHelper
    {
        /// <summary>
        /// These GUIDs serve as the IDs of the synthetic Pergunta columns that are added around the
        /// real questions.
        /// </summary>
        public const string Numero = "65c2705a-f8b0-42f8-bb3f-4a93eef4c592";
        public const string Estado = "0cccd7e6-c9b0-40f7-a40f-cce2657b62be";
        public const string CountAnswers = "08ae422e-3e97-461b-8730-7d2cbae6b05c";
        public const string MotivoCancelamento = "233f8451-defa-4fdd-948c-7a65d4679ee2";
        public const string Proponente = "8d3c13e9-2dd1-4e3f-b8e7-bb30da363ece";


        public static List<Pergunta> GetAnalysisQuestionary(int ano)
        {
            // If the year has no questionnaire with Proposta.ID, Find returns null and reading
            // Perguntas throws a NullReferenceException.
            List<Pergunta> perguntas = QuestionarioService.Get(ano).Find(x => x.ID == Proposta.ID).Perguntas;

            List<Pergunta> res = new List<Pergunta>();

            Pergunta n = new Pergunta() { ID = Numero, Ativo = true, Ordem = 0, Texto = "N.º" };
            res.Add(n);


            // Example: top-level A (Ordem 2) and B (Ordem 1), with C linked to A, produce N.º, B,
            // A, C.
            foreach (Pergunta p in perguntas.Where(x => String.IsNullOrEmpty(x.IDLigacaoPergunta)).OrderBy(x => x.Ordem))
            {
                res.Add(p);
                res.AddRange(GetSubs(p.ID, perguntas));
            }
            // These columns are appended after all real questions. The list keeps insertion order,
            // so here their Ordem values of 500 to 502 do not set their place.
            Pergunta e = new Pergunta() { ID = AnalysisHelper.Estado, Ativo = true, Ordem = 500, Texto = "Estado" };
            res.Add(e);

            Pergunta m = new Pergunta() { ID = AnalysisHelper.MotivoCancelamento, Ativo = true, Ordem = 501, Texto = "Motivo cancelamento" };
            res.Add(m);

            Pergunta pro = new Pergunta() { ID = AnalysisHelper.Proponente, Ativo = true, Ordem = 502, Texto = "Proponente" };
            res.Add(pro);

            return res;
        }

        /// <summary>
        /// Returns every descendant of the given question ID, depth-first, with each level ordered
        /// by Ordem. The IDLigacaoPergunta links must form a tree: a question linked to itself
        /// recurses without end.
        /// </summary>
        public static List<Pergunta> GetSubs(String pergunta, List<Pergunta> source)
        {
            List<Pergunta> res = new List<Pergunta>();

            var list = source.FindAll(x => x.IDLigacaoPergunta == pergunta);

            if (!list.Any())
            {
                return res;
            }

            foreach (Pergunta p in list.OrderBy(x => x.Ordem))
            {
                res.Add(p);
                res.AddRange(GetSubs(p.ID, source));
            }

            return res;
        }
        
        public static List<Pergunta> GetAnalysisQuestionaryAutoAval(int ano)
        {

            List<Pergunta> perguntas = QuestionarioService.Get(ano).Find(x => x.ID == AutoAvaliacao.ID).Perguntas;

            List<Pergunta> res = new List<Pergunta>();

            foreach (Pergunta p in perguntas.Where(x => String.IsNullOrEmpty(x.IDLigacaoPergunta)).OrderBy(x => x.Ordem))
            {
                res.Add(p);
                res.AddRange(GetSubs(p.ID, perguntas));
            }

            return res;

        }

        public static List<Pergunta> GetAnalysisQuestionaryPropostaAval(int ano)
        {

            List<Pergunta> perguntas = QuestionarioService.Get(ano).Find(x => x.ID == Proposta.ID).Perguntas;

            List<Pergunta> res = new List<Pergunta>();

            Pergunta n = new Pergunta() { ID = Numero, Ativo = true, Ordem = 0, Texto = "N.º" };
            res.Add(n);

            foreach (Pergunta p in perguntas.Where(x => String.IsNullOrEmpty(x.IDLigacaoPergunta)).OrderBy(x => x.Ordem))
            {
                res.Add(p);
                res.AddRange(GetSubs(p.ID, perguntas));
            }

            // This variant ends with the answer-count column instead of the state, reason and
            // proposer columns.
            Pergunta e = new Pergunta() { ID = AnalysisHelper.CountAnswers, Ativo = true, Ordem = 500, Texto = "Nº respostas" };
            res.Add(e);

            return res;

        }

        public static List<Pergunta> GetAnalysisQuestionaryHeteroAvalGraficos(int ano)
        {

            List<Pergunta> perguntas = QuestionarioService.Get(ano).Find(x => x.ID == HeteroAvaliacao.ID).Perguntas;

            List<Pergunta> res = new List<Pergunta>();

            foreach (Pergunta p in perguntas.Where(x => String.IsNullOrEmpty(x.IDLigacaoPergunta)).OrderBy(x => x.Ordem))
            {
                res.Add(p);
                res.AddRange(GetSubs(p.ID, perguntas));
            }


            return res;

        }

        public static List<Pergunta> GetAnalysisQuestionaryHeteroNaoAlunoAvalGraficos(int ano)
        {

            List<Pergunta> perguntas = QuestionarioService.Get(ano).Find(x => x.ID == HeteroAvaliacaoNaoAlunos.ID).Perguntas;

            List<Pergunta> res = new List<Pergunta>();

            foreach (Pergunta p in perguntas.Where(x => String.IsNullOrEmpty(x.IDLigacaoPergunta)).OrderBy(x => x.Ordem))
            {
                res.Add(p);
                res.AddRange(GetSubs(p.ID, perguntas));
            }


            return res;

        }
    }
}
