/*
 * Lists the audiences an activity can target, each with a readable Description label. Alunos is
 * the default zero value.
 */
using System.ComponentModel;

namespace PAAServices.Atividades
{ 
    public enum Publico
    {
        [Description("Alunos")]
        Alunos,
        [Description("Docentes")]
        Docentes,
        [Description("Pessoal não docente")]
        PessoalNaoDocente,
        [Description("Outro")]
        Outro,
        [Description("Encarregados de educação/Comunidade")]
        EncEduComunidade
    }
}
