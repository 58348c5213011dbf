/*
 * Adds the Equipas question from the default Proposta questionnaire to each school year's Proposta
 * questionnaire that lacks it. Years are the distinct Ano values of D_AnoLectivo in the Inovar
 * database, 2014 and later. For each year the questionnaire list is loaded and the question IDs
 * are checked. The list is saved only when the question was missing.
 */
using System;
using System.Linq;
using MilaLia.Core;
using MilaLia.Core.Extensions.Data;
using PAAServices.Atividades;
using PAAServices.Questionarios;

namespace PAAServices
{
    class V6 : UpdateBase
    {
        protected override string Description
        {
            get { return "Adiciona pergunta 'Equipas de dinamizadores' ao questionario de Proposta."; }
        }

        protected override int VersionNumber
        {
            get { return 6; }
        }

        protected override void Run()
        {
            var custosSchools = SQL.Q(SQL.BDs.Inovar, "select Ano from D_AnoLectivo where Ano >= 2014", SQL.EmptyParam).Distinct("Ano");

            // Alterar em cada ano de questionario.
            var QtoChange = QuestionarioService.QuestionarioDefault().First(x => x.ID == Proposta.ID).Perguntas.First(f => f.ID == Proposta.Equipas);

            foreach (var schoolYear in custosSchools)
            {
                var qs = QuestionarioService.Get(
                    Convert.ToInt32(schoolYear));

                var q = qs.Find(x => x.ID == Proposta.ID);
                var p = q.Perguntas;

                var ids = p.Select(x => x.ID).ToList();

                if (!ids.Contains(QtoChange.ID))
                {
                    // The same default question object is appended for every year that needs it.
                    p.Add(QtoChange);
                    QuestionarioService.Save(qs, Convert.ToInt32(schoolYear));
                }
            }
        }
    }
}
