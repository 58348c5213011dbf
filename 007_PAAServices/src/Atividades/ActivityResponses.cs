/*
 * Groups an activity's questionnaire answers: AllResponses keeps student responses and non-student
 * participant evaluations in two lists, both created empty so callers can add to them directly.
 */
using System.Collections.Generic;

namespace PAAServices.Atividades
{
    public class ActivityResponses
    {
        public ActivityResponses()
        {
        }
    }

    public class AllResponses
    {
        public List<StudentResponse> Alunos { get; set; }
        public List<AvaliacaoParticipanteNaoAluno> NaoAlunos { get; set; }

        public AllResponses()
        {
            Alunos = new List<StudentResponse>();
            NaoAlunos = new List<AvaliacaoParticipanteNaoAluno>();
        }
    }
}
