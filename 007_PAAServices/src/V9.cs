/*
 * Numbers the Estrutura records of each school year from 1 upward in order of Nome, and saves each
 * one through EstruturaService.
 */
using System.Linq;
using PAAServices.Estruturas;

namespace PAAServices
{
    class V9 : UpdateBase
    {
        protected override string Description
        {
            get { return "Adiciona campo ordem na estrutura."; }
        }

        protected override int VersionNumber
        {
            get { return 9; }
        }

        protected override void Run()
        {
            using(var s = DB.GetSession())
            {
                var estruturas = s.Query<Estrutura>().ToList().Select(x => x).ToList();

                foreach (var ano in estruturas.Select(x => x.AnoLetivo).Distinct())
                {
                    int ordem = 0;

                    // The counter restarts for each AnoLetivo: a year holding B and A gives A
                    // Ordem 1 and B Ordem 2. Equal names keep the order the query returned,
                    // because OrderBy is stable.
                    foreach (var estrutura in estruturas.Where(t => t.AnoLetivo == ano).OrderBy(x => x.Nome))
                    {
                        ordem++;

                        estrutura.Ordem = ordem;

                        EstruturaService.Save(estrutura);
                    }
                }
            }
        }
    }
}
