/*
 * Stores and reads AvaliacaoParticipanteNaoAluno records, opening one DB session per call. Unlike
 * AvaliacaoDinamizadorService, saving touches no activity counter. Lookups return an empty list or
 * a blank unsaved record rather than null.
 */
using SisoDb.Linq;
using System;
using System.Collections.Generic;
using System.Linq;

namespace PAAServices.Atividades
{
    public class AvaliacaoParticipanteNaoAlunoService
    {
        public static AvaliacaoParticipanteNaoAluno Save(AvaliacaoParticipanteNaoAluno a)
        {
            using (var session = DB.GetSession())
            {
                // Id decides the path: 0 inserts, and any other value updates the stored record.
                if (a.IsNew())
                    session.Insert(a);
                else
                    session.Update(a);
            }
            return a;
        }

        public static List<AvaliacaoParticipanteNaoAluno> Get(int idUtilizador)
        {
            using (var session = DB.GetSession())
            {
                var avals = session.Query<AvaliacaoParticipanteNaoAluno>().Where(x => x.IdUtilizador == idUtilizador).ToList();

                if (avals.Count() == 0)
                    return new List<AvaliacaoParticipanteNaoAluno>();

                return avals.ToList();
            }
        }

        public static AvaliacaoParticipanteNaoAluno Get(int idUtilizador, int idAtiv)
        {
            using (var session = DB.GetSession())
            {
                var avals = session.Query<AvaliacaoParticipanteNaoAluno>().Where(x => x.IdUtilizador == idUtilizador && x.IdAtividade == idAtiv).ToList();

                // With no match, returns an unsaved record with user and activity filled in, so
                // saving it inserts a new one.
                if (avals.Count() == 0)
                    return new AvaliacaoParticipanteNaoAluno { IdUtilizador = idUtilizador, IdAtividade = idAtiv };

                // If several records match, only the first is returned.
                return avals.First();
            }
        }

        public static List<AvaliacaoParticipanteNaoAluno> GetAvaliacoesDaAtividade(int idAtiv)
        {
            using (var session = DB.GetSession())
            {
                // Gives an empty list when the activity has no evaluations.
                var avals = session.Query<AvaliacaoParticipanteNaoAluno>().Where(x => x.IdAtividade == idAtiv).ToList();

                return avals.ToList();
            }
        }
    }
}
