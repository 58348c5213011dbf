/*
 * Copies RespostaObrigatoria and PodeSerDesativada of the Orcamento question from the default
 * Proposta questionnaire into each school year's questionnaire. Years come from the distinct Ano
 * values of D_AnoLectivo in the Inovar database, from 2014 on. Each year is converted to int, its
 * questionnaire list loaded, the matching question updated in place and the whole list saved.
 */
using System;
using System.Linq;
using MilaLia.Core;
using MilaLia.Core.Extensions.Data;
using PAAServices.Questionarios;

namespace PAAServices
{
    class V4 : UpdateBase
    {
        protected override string Description
        {
            get { return "Alterar 'Cursto (Escola)' para não obrigatoria'."; }
        }

        protected override int VersionNumber
        {
            get { return 4; }
        }

        protected override void Run()
        {
            var custosSchools = SQL.Q(SQL.BDs.Inovar, "select Ano from D_AnoLectivo where Ano >= 2014", SQL.EmptyParam).Distinct("Ano");

            // Alterar em cada ano de questionario.
            var QtoChange = QuestionarioService.QuestionarioDefault().First(x => x.ID == Proposta.ID).Perguntas.First(f => f.ID == Proposta.Orcamento);

            foreach (var schoolYear in custosSchools)
            {
                var qs = QuestionarioService.Get(
                    Convert.ToInt32(schoolYear));

                var p = qs.Find(x => x.ID == Proposta.ID).Perguntas.Find(x => x.ID == QtoChange.ID);
                // Only these two flags are copied; the year's question keeps its stored text and
                // options.
                p.RespostaObrigatoria = QtoChange.RespostaObrigatoria;
                p.PodeSerDesativada = QtoChange.PodeSerDesativada;

                QuestionarioService.Save(qs, Convert.ToInt32(schoolYear));
            }
        }
    }
}
