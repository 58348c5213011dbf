/*
 * Reads the teachers whose Apagado value is not zero, together with their linked user id, name and
 * ModifiedOn date, from the aaPAA database. It builds a dictionary from user id to name and change
 * date, and hands it to ObjectPressister under the fixed name "ProfessoresQueForamDesativados".
 */
using System;
using System.Collections.Generic;
using MilaLia.Core.Shared;
using System.Data;
using MilaLia.Core;
using MilaLia.Core.Extensions.Data;

namespace PAAServices.ExternalConnection
{
    public class UnactiveTeachers
    {
        public class AlteracoesEstadoProfessores
        {
            public string Nome { get; set; }
            public DateTime DataAlteracao { get; set; }

        }

        public static void Run()
        {
            string SQL = "select p.ModifiedOn, l.FK_Utilizador, p.Nome FROM D_Professor p join D_LigacaoUtilizadorProfessor l on FK_Professor = PK_Professor where Apagado <> 0";
            DataTable dt = MilaLia.Core.SQL.Q(BdItem.aaPAA, SQL);

            var dic = new Dictionary<int, AlteracoesEstadoProfessores>();

            foreach (DataRow r in dt.Rows)
            {
                // Each column is read through DataRows.Try; ModifiedOn is given 1 January 1900 as
                // its default and FK_Utilizador is given 1.
                DateTime mo = DataRows.Try(r, "ModifiedOn", new DateTime(1900, 01, 01));
                int idUtilizador = DataRows.Try(r, "FK_Utilizador", 1);
                string Nome = DataRows.Try(r, "Nome");
                // Keys use the absolute user id, so rows with -5 and 5 share one entry, and the
                // row read last wins.
                dic[Math.Abs(idUtilizador)] = new AlteracoesEstadoProfessores { Nome = Nome, DataAlteracao = mo };

            }

            ObjectPressister.SerializeModel<Dictionary<int, UnactiveTeachers.AlteracoesEstadoProfessores>>(dic, "ProfessoresQueForamDesativados");
        }
    }
}
