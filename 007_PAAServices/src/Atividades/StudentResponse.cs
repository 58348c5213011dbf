/*
 * Holds one student's answers to an activity questionnaire. StudentResponseService finds it by
 * Processo together with IdAtividade.
 */
using static PAAServices.Questionarios.PerguntaComRespostas;
using System.Collections.Generic;
using System.ComponentModel.DataAnnotations;
using System.Xml.Serialization;

namespace PAAServices.Atividades
{
    public class StudentResponse
    {       
        public int Id { get; set; }
        public int IdAtividade { get; set; }
        public string IdQuestionario { get; set; }
        public int AnoLetivo { get; set; }
        public string Processo { get; set; }

        /// <summary>
        /// The constructor does not set this flag, so it starts false.
        /// </summary>
        public bool JaRespondido { get; set; }
        public Dictionary<string, List<Resposta>> Respostas { get; set; }

        /// <summary>
        /// Id 0 means unsaved, so StudentResponseService.Save inserts the record.
        /// </summary>
        public bool IsNew()
        {
            return Id == 0;
        }

        /// <summary>
        /// Processo starts as an empty string rather than null, and the answer map starts empty.
        /// </summary>
        public StudentResponse()
        {
            Id = 0;
            IdAtividade = 0;
            IdQuestionario = "";
            AnoLetivo = 0;
            Processo = "";
            Respostas = new Dictionary<string, List<Resposta>>();
        }
    }
}
