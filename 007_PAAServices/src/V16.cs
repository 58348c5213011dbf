/*
 * Fills the 2017 plan's period start and end dates from the Inovar Alunos school-year record. It
 * first checks that the InovarAlunos database has at least one M_Turma row for 2017. It then loads
 * the 2017 plan, copies the three periods' dates onto it and saves it. Any exception, including a
 * failed query, ends the step without reporting an error.
 */
using System;
using InovarDal.DALIDENT;
using MilaLia.Core;
using PAAServices.PlanosAnuais;
using PAAServices.Questionarios;
using System.Linq;

namespace PAAServices
{
    internal class V16 : UpdateBase
    {
        protected override string Description
        {
            get { return "Preenche calendário escolar com datas por defeito do Inovar Alunos."; }
        }

        protected override int VersionNumber
        {
            get { return 16; }
        }

        protected override void Run()
        {
            try
            {
                var test = SQL.Q(SQL.BDs.InovarAlunos, "SELECT TOP(1) * FROM M_Turma WHERE AnoLectivo = 2017",
                    SQL.EmptyParam);

                if (test.Rows.Count <= 0)
                    return;

                var plano = PlanoAnualService.Get().Where(x => x.AnoLetivo == 2017).FirstOrDefault();

                if (plano == null)
                    return;

                // Loads the AnoLectivo row whose Ano column is 2017. Its P1 to P3 dates map onto
                // inicio1p to inicio3p and fim1p to fim3p.
                var aa = new AnoLectivo(AnoLectivo.Columns.Ano, 2017);
                plano.inicio1p = aa.P1DataInicio;
                plano.inicio2p = aa.P2DataInicio;
                plano.inicio3p = aa.P3DataInicio;

                plano.fim1p = aa.P1DataFim;
                plano.fim2p = aa.P2DataFim;
                plano.fim3p = aa.P3DataFim;

                PlanoAnualService.Save(plano);
            }
            catch 
            {
            }
        }
    }
}
