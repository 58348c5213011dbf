/*
 * Holds the ID and display name of the activity evaluation questionnaire for other, non-student
 * participants.
 */
namespace PAAServices.Questionarios
{
    public class HeteroAvaliacaoNaoAlunos
    {
        public static string ID = "ee548566-67f8-42c7-bbbe-cdbbc49ca76e";
        public static string Nome = "Avaliação da atividade (outros destinatários)";
    }
}
