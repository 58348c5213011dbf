/*
 * Sets Deleted to false on every stored Atividade by running a SisoDb maintenance migration from
 * Atividade to itself, returning Migrate for each item. If the migration throws, it falls back to
 * loading all activities in a session and saving each one through AtividadeService.
 */
using System;
using System.Linq;
using MilaLia.Core;
using MilaLia.Core.Extensions.Data;
using PAAServices.Atividades;

namespace PAAServices
{
    class V5 : UpdateBase
    {
        protected override string Description
        {
            get { return "Adicionar Deleted e DeletedOn as atividades."; }
        }

        protected override int VersionNumber
        {
            get { return 5; }
        }

        protected override void Run()
        {
            try
            {
                DB.GetConnection().Maintenance.Migrate<Atividade, Atividade>((source, target) =>
                {
                    target.Deleted = false;

                    return SisoDb.Maintenance.MigrationStatuses.Migrate;
                });
            }
            catch (Exception)
            {
                // The migration's exception is discarded here, so only exceptions raised by this
                // fallback escape the step.
                using (var s = DB.GetSession())
                    foreach(var a in s.Query<Atividade>().ToList().Select(x=>x).ToList())
                        AtividadeService.Save(a);    
            }
        }
    }
}
