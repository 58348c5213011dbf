/*
 * Adds the LogoCapaPAA column to the logo table, then fills it from an image stored in the
 * Ficheiros table of the aa database. The image is written into the stored logo through
 * DadosEscolaService.
 */
using System;
using MilaLia.Core.Shared;
using System.Data;
using PAAServices.Data.Models;
using ServiceStack.OrmLite;
using MilaLia.Core.Extensions;
using PAAServices.DadosEscola;

namespace PAAServices.Data.Updates
{
    public class Update_4
    {

        public static void Run()
        {

            using (IDbConnection db = Connection.DBFactory.OpenDbConnection())
            {
                // When this call returns false, the method stops here and no image is copied.
                if (!db.AddColumnIfNotExists<Models.Logo>(f => f.LogoCapaPAA, null, "", true)) return;
            }

            try
            {
                // get the previous
                var dt = MilaLia.Core.SQL.Q(BdItem.aa, "SELECT Ficheiro AS Content, '' AS ContentType  FROM Ficheiros WHERE Nome ='InovarPAA#Destaques#2000'");

                // Only the first row's first column is used; if that value is null or not a byte
                // array, the logo stays unchanged.
                if (dt.Rows.Count > 0)
                {
                    byte[] capafromlogo = dt.Rows[0][0] as byte[];
                    if (capafromlogo != null)
                    {
                        var logo = DadosEscolaService.GetLogo();
                        logo.LogoCapaPAA = capafromlogo;
                        DadosEscolaService.SaveLogo(logo);
                    }
                }
            }catch (Exception)
            {
                // The catch rethrows unchanged, so a failing query or save reaches the caller as
                // it is.
                throw;
            }



        }
    }
}
