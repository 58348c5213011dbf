/*
 * Holds one user's questionnaire answers about one activity in one AnoLetivo, for participants who
 * are not students. AllResponses lists these next to the student responses.
 */
using static PAAServices.Questionarios.PerguntaComRespostas;
using System.Collections.Generic;
using System.ComponentModel.DataAnnotations;
using System.Xml.Serialization;

namespace PAAServices.Atividades
{
    public class AvaliacaoParticipanteNaoAluno
    {
        public int Id { get; set; }
        public int IdAtividade { get; set; }
        public string IdQuestionario { get; set; }
        public int AnoLetivo { get; set; }
        public int IdUtilizador { get; set; }

        public Dictionary<string, List<Resposta>> Respostas { get; set; }

        /// <summary>
        /// Id 0 marks an unsaved record, which AvaliacaoParticipanteNaoAlunoService.Save inserts.
        /// </summary>
        public bool IsNew()
        {
            return Id == 0;
        }

        /// <summary>
        /// Defaults leave the record new, with an empty answer map.
        /// </summary>
        public AvaliacaoParticipanteNaoAluno()
        {
            Id = 0;
            IdAtividade = 0;
            IdQuestionario = "";
            AnoLetivo = 0;
            IdUtilizador = 0;
            Respostas = new Dictionary<string, List<Resposta>>();
        }
    }
}
