/*
 * Stores and reads AvaliacaoDinamizador records, opening one DB session per call. Saving a new
 * record also increments the linked activity's NumeroRespostasDinamizadores, so the counter rises
 * once per insert and never on an update. Lookups return an empty list or a blank unsaved record
 * instead of null. Saving that blank record takes the insert path and bumps the counter.
 */
using SisoDb.Linq;
using System;
using System.Collections.Generic;
using System.Linq;

namespace PAAServices.Atividades
{
    public class AvaliacaoDinamizadorService
    {
        public static AvaliacaoDinamizador Save(AvaliacaoDinamizador a)
        {
            using (var session = DB.GetSession())
            {
                if (a.IsNew())
                {
                    session.Insert(a);
                    //Valida se já existe avaliação da atividade. Caso já exista atualiza a mesma. Caso contrário incrementa por 1 o número de respostas do dinamizador.
                    var atividade = session.Query<Atividade>().Where(x => x.Id == a.IdAtividade).ToList().FirstOrDefault();
                    // Precondition: an Atividade whose Id equals IdAtividade must exist, since
                    // FirstOrDefault gives null otherwise. For example, a counter of 2 becomes 3
                    // on the first save of a new evaluation.
                    atividade.NumeroRespostasDinamizadores = atividade.NumeroRespostasDinamizadores + 1;
                    AtividadeService.Save(atividade);
                }
                else
                    session.Update(a);
            }
            return a;
        }

        public static List<AvaliacaoDinamizador> Get(int idUtilizador)
        {
            using (var session = DB.GetSession())
            {
                var avals = session.Query<AvaliacaoDinamizador>().Where(x => x.IdUtilizador == idUtilizador).ToList();

                if (avals.Count() == 0)
                    return new List<AvaliacaoDinamizador>();

                return avals.ToList();
            }
        }

        public static AvaliacaoDinamizador Get(int idUtilizador, int idAtiv)
        {
            using (var session = DB.GetSession())
            {
                var avals = session.Query<AvaliacaoDinamizador>().Where(x => x.IdUtilizador == idUtilizador && x.IdAtividade == idAtiv).ToList();

                // With no match, returns a record with Id 0 and user and activity already set, so
                // a later Save inserts it.
                if (avals.Count() == 0)
                    return new AvaliacaoDinamizador { IdUtilizador = idUtilizador, IdAtividade = idAtiv };

                // If several records match, only the first is returned.
                return avals.First();
            }
        }

        public static List<AvaliacaoDinamizador> GetAvaliacoesDaAtividade(int idAtiv)
        {
            using (var session = DB.GetSession())
            {
                // Gives an empty list when the activity has no evaluations.
                var avals = session.Query<AvaliacaoDinamizador>().Where(x => x.IdAtividade == idAtiv).ToList();

                return avals.ToList();
            }
        }
    }
}
