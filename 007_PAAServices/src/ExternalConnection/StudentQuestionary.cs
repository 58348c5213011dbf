/*
 * Pairs a student's processo and school year with one activity's questionnaire and a flag that
 * says whether it was already answered.
 */
using PAAServices.Questionarios;

namespace PAAServices.ExternalConnection
{
    public class StudentQuestionary
    {
        public string processo { get; set; }
        public int anoLetivo { get; set; }

        public string NomeAtividade { get; set; }
        public int IDAtividade { get; set; }
        public Questionario questionario { get; set; }
        public bool JaRespondido { get; set; }
    }
}
