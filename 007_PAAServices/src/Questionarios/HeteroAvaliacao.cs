/*
 * Holds the ID and display name of the students' activity evaluation questionnaire.
 */
namespace PAAServices.Questionarios
{
    public class HeteroAvaliacao
    {
        public static string ID = "0edca81c-7365-4f2e-8853-3872a9c457bf";
        public static string Nome = "Avaliação da atividade (alunos)";
    }
}
