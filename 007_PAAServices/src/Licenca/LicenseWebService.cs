/*
 * Reads, writes and fetches license data for the school. A license string is fetched over SOAP by
 * trying each service URL in turn, then parsed to learn its version. It is saved through OrmLite
 * to the Licenca table, one row per version. The fetch and save methods catch their exceptions and
 * keep the text in fields exposed as read-only properties, so callers check those after a call
 * instead of catching. The server date is read separately through a SQL query.
 */
using MilaLia.Core;
using MilaLia.Core.Extensions;
using MilaLia.Core.Extensions.Data;
using MilaLia.Core.Shared;
using static PAAServices.Data.Connection;
using PAAServices.DadosEscola;
using PAAServices.Data.Models;
using ServiceStack.OrmLite;
using System;
using System.Data;
using System.Linq;
using System.ServiceModel;

namespace PAAServices.Licenca
{
    public class LicenseWebService
    {
        /// <summary>
        /// Each field holds the text of the last exception caught by the matching method, and that
        /// method resets it at the start of each call.
        /// </summary>
        string _LastErrorGetLicenseFromWebService = "";
        string _LastErrorSetLicenseToBDByWebService;

        public Boolean VerificaTabelaLicencaTemDados(string Versao)
        {
            using (IDbConnection con = DBFactory.OpenDbConnection())
            {
                // True when at least one row has exactly this version.
                if (con.Select<Data.Models.Licenca>(x => x.Versao == Versao).Count > 0)
                    return true;
                else
                    return false;
            }
        }

        public Licenca LeLicencaDaBaseDados(string v)
        {
            using (IDbConnection con = DBFactory.OpenDbConnection())
            {
                // Loads every row and filters in memory. With several rows for the version, the
                // first one returned is used.
                var l = con.Select<Data.Models.Licenca>().ToList().Where(f => f.Versao == v).Select(x => new Licenca { Id = x.ID, LicencaValue = x.LicencaValue, Versao = x.Versao}).FirstOrDefault();
                // No match gives a Licenca with Id 0 and empty strings rather than null.
                if (l == null)
                    return new Licenca { Id = 0, LicencaValue = "", Versao = ""};
                else
                    return l;
            }
        }

        public Licenca GravaLicenca(Licenca l)
        {
            // The school record supplies FK_Escola for the row.
            var dados = DadosEscolaService.Get();
            using (IDbConnection con = DBFactory.OpenDbConnection())
            {
                var totalRow = con.Select<Data.Models.Licenca>().Where(x => x.Versao == l.Versao).ToList();
                var row = new Data.Models.Licenca();
                // Reusing the existing row's ID makes Save update that row, so each version keeps
                // one row. ID 0 makes it insert. Both branches set CreatedOn and ModifiedOn to
                // now.
                if (totalRow.Count() > 0)
                {
                    row = new Data.Models.Licenca {
                                                    ID = totalRow.First().ID,
                                                    FK_Escola = dados.Id,
                                                    LicencaValue = l.LicencaValue,
                                                    Versao = l.Versao,
                                                    CreatedBy = "",
                                                    ModifiedBy = "",
                                                    CreatedOn = DateTime.Now,
                                                    ModifiedOn = DateTime.Now
                                                };
                }
                else
                {
                    row = new Data.Models.Licenca {
                                                    ID = 0,
                                                    FK_Escola = dados.Id,
                                                    LicencaValue = l.LicencaValue,
                                                    Versao = l.Versao,
                                                    CreatedBy = "",
                                                    ModifiedBy = "",
                                                    CreatedOn = DateTime.Now,
                                                    ModifiedOn = DateTime.Now
                                                };
                }
                con.Save(row);
                // Copies the saved row's ID back into the argument, which is also returned.
                l.Id = row.ID;
                return l;
            }

        }

        public DateTime DaDataServidor()
        {
            string sql = "SELECT CONVERT(DATETIME, GETDATE(), 105) AS Data";
            var table = SQL.Q(BdItem.Inovar, sql, SQL.EmptyParam);
            // With a result row, the first cell is converted, passing 1 January 1900 as
            // FirstCell's default. With no rows, today's local date at midnight is returned.
            if (table.Rows.Count != 0)
                return Convert.ToDateTime(table.FirstCell(new DateTime(1900, 1, 1)));
            else
                return new DateTime(DateTime.Now.Year, DateTime.Now.Month, DateTime.Now.Day);
        }
        public string LastErrorGetLicenseFromWebService
        {
            get { return _LastErrorGetLicenseFromWebService; }
        }
        public string GetLicenseFromWebService(AppItem appitem, string nomeImpressao, string nif, int major)
        {
            _LastErrorGetLicenseFromWebService = "";
            var retString = "";
            // URLs are tried in order. After a reply, the next pass parses that string, and a
            // Valid state stops the loop, so later URLs are contacted only while no valid license
            // is held.
            foreach (string u in LicenseWeb.ServiceUrls())
            {
                try
                {
                    var jaTenhoUmaLicenca = new LicenseWeb(retString);
                    if (jaTenhoUmaLicenca.LicenseState == LicenseWeb.State.Valid)
                        break;
                    LicenseService.LicensesSoapClient ws = new LicenseService.LicensesSoapClient();
                    System.ServiceModel.EndpointAddress endPoint = new System.ServiceModel.EndpointAddress(u);
                    ws.Endpoint.Address = endPoint;
                    retString = ws.GetLicenseData((int)appitem, nomeImpressao, nif, major);
                }
                catch (Exception ex)
                {
                    // A failing URL records its exception and the loop moves on to the next one. A
                    // later success does not clear this text.
                    _LastErrorGetLicenseFromWebService = ex.ToString();
                }
            }
            // The last reply received, or an empty string when no URL answered.
            return retString;
        }
        public string LastErrorSetLicenseToBDByWebService
        {
            get { return _LastErrorSetLicenseToBDByWebService; }
        }

        public void SetLicenseToBDByWebService(int major)
        {
            _LastErrorSetLicenseToBDByWebService = "";
            try
            {
                var appitem = MilaLia.Core.Shared.AppItem.PAA;
                var nome = DadosEscolaService.Get();
                string licenca = GetLicenseFromWebService(appitem, nome.Nome, nome.Nif, major);
                // Only a non-empty reply is stored. Its version, as parsed by LicenseWeb, becomes
                // Versao, so GravaLicenca updates any row that already holds that version.
                if (!string.IsNullOrEmpty(licenca))
                {
                    LicenseWeb lw = new LicenseWeb(licenca);
                    Licenca l = new Licenca { Id = 0, Versao = Convert.ToString(lw.Version), LicencaValue = licenca };
                    GravaLicenca(l);
                }
            }
            catch (Exception exception)
            {
                _LastErrorSetLicenseToBDByWebService = exception.ToString();
            }
        }
    }
}
