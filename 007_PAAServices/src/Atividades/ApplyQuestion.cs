/*
 * Records an edit to one questionnaire answer, keeping both the old and new answer lists and the
 * activity state at edit time. GetCommandPrint turns it into a history line only when the activity
 * is approved and some new value is absent from the old values; otherwise it returns an entry with
 * empty text.
 */
using MilaLia.Core.Extensions;
using static PAAServices.Questionarios.PerguntaComRespostas;
using System;
using System.Collections.Generic;
using System.ComponentModel.DataAnnotations;
using System.Linq;

namespace PAAServices.Atividades
{
    public class ApplyQuestion : ImCommand
    {
        public string CreatedBy { get; set; }
        public DateTime CreatedOn { get; set; }

        public EstadoAtivade state { get; set; }
        public string questionID { get; set; }
        public string questionText { get; set; }
        
        public List<Resposta> oldAnswer { get; set; }
        public List<Resposta> answer { get; set; }

        public ApplyQuestion() { }

        public ApplyQuestion(string by, DateTime on, List<Resposta> oldAnswer, string questionText, 
            string questionID, List<Resposta> answer, EstadoAtivade state)
        {
            this.questionID = questionID;
            CreatedBy = by;
            CreatedOn = on;
            this.oldAnswer = oldAnswer;
            this.questionText = questionText;
            this.answer = answer;
            this.state = state;
        }

        public RegistoHistorico GetCommandPrint()
        {
            // Edits made while the activity is in any state other than Aprovada never produce
            // history text, whatever the answers.
            if (state != EstadoAtivade.Aprovada)
                return new RegistoHistorico() { LogText = "" };

            //Só deverá registar as respostas que efetivamente sofrerem alteração
            if (!answer.Any(x => !oldAnswer.Any(f => x.ValorText == f.ValorText)))
                return new RegistoHistorico() { LogText = "" };


                // Reached only when at least one new ValorText is absent from the old list. For
                // example, old A with new B is logged, while old A and B with new A logs nothing,
                // because only new values are checked against old ones.
                var entry = new RegistoHistorico();

            // Only the old values appear in the text, joined by ';'; for example, old values A and
            // B print as 'A;B'.
            entry.LogText = $"Resposta a pergunta '{questionText}' alterada de '{String.Join(";", oldAnswer.Select(x => x.ValorText).ToList())}' a {CreatedOn.To_ddmmyyyyhhmmss()} por {CreatedBy}";
            return entry;
        }
    }
}
