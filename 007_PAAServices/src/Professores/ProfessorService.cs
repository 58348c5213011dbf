/*
 * Lists the user ids linked to professor records that are not marked deleted. One query joins the
 * professor table to the user-professor link table and filters it, and the rows are then reduced
 * in memory to a list of ints.
 */
using MilaLia.Core.Extensions.Data;
using InovarDal.DALIDENT;
using System.Linq;

namespace PAAServices.Professores
{
    public class ProfessorService
    {

        /// <summary>
        /// Devolve os ids dos utilizadores ligados ao ficheiro Professor
        /// </summary>
        public static System.Collections.Generic.List<int> GetIDsUtilizadoresProfessores()
        {
            // The inner join keeps only professors that have a link row. Rows with Apagado = 0
            // pass the filter. The first result table is passed to the Distinct<int> extension on
            // the user-key column, and the result becomes a list.
            return
                InovarDal.DALIDENT.DALIDENTShared.DB.Select(LigacaoUtilizadorProfessor.Columns.Fk_Utilizador)
                .From(Professor.Schema).InnerJoin(LigacaoUtilizadorProfessor.Fk_ProfessorColumn, Professor.Pk_ProfessorColumn)
                .Where(Professor.Columns.Apagado).IsEqualTo(0).ExecuteDataSet().Tables[0]
                    .Distinct<int>(LigacaoUtilizadorProfessor.Columns.Fk_Utilizador).ToList();
        }

    }
}
