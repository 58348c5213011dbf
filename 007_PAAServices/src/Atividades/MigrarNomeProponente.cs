using System;
using System.ComponentModel.DataAnnotations;
using MilaLia.Core.Extensions;
using System.Linq;

namespace PAAServices.Atividades
{
    /// <summary>
    /// One-off job that fills an empty NomeUtilizador on activities with a name taken from their
    /// history text.
    /// </summary>
    public class MigrarNomeProponente
    {
        /*Este serviço serve para tratar da migração do nome do proponente para as entidades que foram criadas antes
         * do update que passou esta informação a ser registada também na entidade. Toda a informação que esta estava 
         * no historico e que a partir do momento deste update passou a estar também na entidade.
         */

        private static object mySemaforo = new object();

      /// <summary>
      /// The static lock makes concurrent calls run one after another instead of migrating the same
      /// activities twice.
      /// </summary>
      public void Run()
        {
            var gotLock = false;
            try
            {
                // The ref flag ensures the lock is released only when it was actually taken, even
                // if Enter throws.
                System.Threading.Monitor.Enter(mySemaforo, ref gotLock);
                var checkNomes = DateTime.Now;

                //Só corre até 18/07/2024 e depois deixa de lá entrar
                if (checkNomes > new DateTime(2024, 7, 18))
                    return;
                //Pesquisa todos os planos anuais para encontrar as atividades submetidas e que não tem o campo
                //do proponente preenchido
                var plans = PlanosAnuais.PlanoAnualService.Get();
                // Goes through every annual plan and every activity in each one. Activities that
                // already have a name are left untouched.
                foreach (var plan in plans)
                {
                    var atividades = AtividadeService.Get(plan.Id);
                    foreach (var atividade in atividades)
                    {
                        //Só quero atividades que não tenham o proponente registado na entidade e que
                        //estejam submetidas ou que tenham atividade havido registando uma alteração do proponente
                        if (string.IsNullOrEmpty(atividade.NomeUtilizador))
                        {
                            //Vou buscar a lista do historico e coloco num array para depois pesquisar
                            var logs = atividade.ListaHistorico.Select(x => x.LogText).ToList();
                            //Atividade já teve mudança de proponente registada
                            var changeProponente = logs.LastOrDefault(x => x.StartsWith("Proponente alterado para "));

                            // A proposer-change entry takes priority over the submission entry.
                            // The latest entry of each kind is used.
                            if(changeProponente != null)
                            {
                                //Vou buscar o nome do proponente introduzido na lista
                                string[] stringSeparators = new string[] { " por " };
                                var nomeProponente = changeProponente.Replace("Proponente alterado para ", "").Split(stringSeparators, System.StringSplitOptions.None);
                                if (nomeProponente.Count() > 0)
                                {
                                    // Strips " a " plus a 19-character dd/mm/yyyy hh:mm:ss
                                    // timestamp, 22 characters in all. For example, "Ana a
                                    // 01/02/2023 10:00:00" becomes "Ana". A shorter remainder
                                    // makes Substring throw.
                                    atividade.NomeUtilizador = nomeProponente.First().Substring(0, nomeProponente.First().Length - 22);
                                }
                                // Saves even when no name was taken from the entry.
                                AtividadeService.Save(atividade);
                            }
                            else
                            {
                                //Vou buscar a última entrada de submissão
                                var submitted = logs.LastOrDefault(x => x.StartsWith("Estado alterado para Submetida a "));
                                //Tenho que retirar o nome do utilizados
                                if(submitted != null)
                                {
                                    string[] stringSeparators = new string[] { " por " };
                                    // After the prefix the text is "{date} por {user}". Splitting
                                    // on " por " leaves the user as the last part.
                                    var submittedUser= submitted.Replace("Estado alterado para Submetida a ", "").Split(stringSeparators, System.StringSplitOptions.None);
                                    if (submittedUser.Count() > 0)
                                    {
                                        // Takes the last part, so a user name that itself contains
                                        // " por " is cut short.
                                        atividade.NomeUtilizador = submittedUser.Last();
                                    }
                                    //e preenchendo o campo de nomeProponente na entidade
                                    AtividadeService.Save(atividade);
                                }
                            }


                        }
                    }
                }

            }
            finally
            {
                // Runs on every exit path, including the early return after the cutoff date.
                if (gotLock) System.Threading.Monitor.Exit(mySemaforo);
            }
        }
    }
}
