using System;
using System.Collections.Generic;
using System.Linq;

namespace PAAServices.Atividades
{
    public class AtividadeCronologiaComparer : IComparer<Atividade>
    {
        // Compara duas atividades módulo-a-módulo, pela ordem
        // seguinte de precedência: módulo, N meses, N dias
        // Assim, um trabalho de campo de setembro, devakia começar antes dum de junho
        public int Compare(Atividade x, Atividade y)
        {
            // A period of 0 is mapped to 4, so activities with no term sort after terms 1 to 3.
            int periodoX = x.Periodo() == 0 ? 4 : x.Periodo();
            int periodoY = y.Periodo() == 0 ? 4 : y.Periodo();
            int moduloPorPeriodo = periodoX.CompareTo(periodoY);
            if (moduloPorPeriodo != 0)
                return moduloPorPeriodo;
            else
            {
                // When the periods are equal, activities with months come before those without,
                // whatever their dates.
                if (x.Meses().Any() && !y.Meses().Any())
                    return -1;
                else if (!x.Meses().Any() && y.Meses().Any())
                    return 1;
                else
                {
                    DateTime dataX = PrimeiraDataOrdenavel(x);
                    DateTime dataY = PrimeiraDataOrdenavel(y);
                    int dataPorData = dataX.CompareTo(dataY);
                    return (dataPorData == 0) ? 0 : dataPorData;
                }
            }
        }

        // Retorna a primeira data possível da atividade em questão.
        // Se tb forem indeterminada os meses, retorna 31/12/3000; indeterminado deve ser o de quarta prioridade.
        // Se não, retorna o mês, com ultimo dia do mês e 23:59 de hora.
        private static DateTime PrimeiraDataOrdenavel(Atividade atv)
        {
            if (!atv.Datas().Any())
            {
                if (!atv.Meses().Any())
                {
                    // With no dates and no months, a far-future date makes the activity sort last.
                    return new DateTime(3000, 12, 31);
                }
                int primeiroMes = 0;
                // Months September to December open the school year, so when any of them is
                // present the earliest of those wins over a lower month number such as 3.
                var outros = new int[] { 9, 10, 11, 12 };
                var mOrd = atv.Meses().Intersect(outros.ToList());
                if(mOrd.Count() > 0)
                    primeiroMes = mOrd.Min();
                else
                    primeiroMes = atv.Meses().Min();
                if (primeiroMes == 0)
                {
                    return new DateTime(3000, 12, 31);
                }
                // Se o mês for de Set a Dez, considera que a atividade ocorrerá no ano letivo anterior
                int anoMinMes = primeiroMes > 8 ? atv.AnoLetivo : atv.AnoLetivo + 1;
                // The last day and 23:59:59 are used, so a month-only activity sorts after any
                // dated one in that month. For example, February in school year 2023 gives
                // 29-02-2024 23:59:59.
                int diasMes = DateTime.DaysInMonth(anoMinMes, primeiroMes);
                return new DateTime(anoMinMes, primeiroMes, diasMes, 23, 59, 59);
            }
            else
            {
                return atv.Datas()
                    .Select(d => new DataOrdenavelAtividade(d))
                    .OrderBy(o => o.Data)
                    .Select(s => s.Data)
                    .First();
            }
        }

        private class DataOrdenavelAtividade
        {
            public DateTime Data { get; set; }
            public DataOrdenavelAtividade(string dataAmigavel)
            {
                if (dataAmigavel == "")
                    dataAmigavel = "31-12-3000 das 23:59";
                var amigaviis = dataAmigavel.Split(' ').First().Split('-').Select(t => int.Parse(t)).ToArray();
                // The text is split on spaces and the third piece is taken as the hour and minute,
                // so "05-10-2023 das 14:30" gives 14:30. The seconds are always set to 1.
                var temposAmigaviis = dataAmigavel.Split(' ').Skip(2).First().Split(':').Select(t => int.Parse(t)).ToArray();
                Data = new DateTime(amigaviis[2], amigaviis[1], amigaviis[0], temposAmigaviis[0], temposAmigaviis[1], 1);
            }
        }
    }
}
