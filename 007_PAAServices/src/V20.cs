/*
 * Update step 20 copies the consultation availability flag into the calendar flag on the plan with
 * the highest AnoLetivo and saves it. Exceptions are caught and ignored.
 */
using System;
using System.Linq;
using PAAServices.PlanosAnuais;

namespace PAAServices
{
	class V20 : UpdateBase
	{
		protected override string Description
		{
			get { return "Cria campo para disponibilizar plano para o calendário."; }
		}

		protected override int VersionNumber
		{
			get { return 20; }
		}

		protected override void Run()
		{
			try
			{
				var planos = PlanoAnualService.Get();
				// Max is recomputed for each plan tested. An empty list yields null without Max
				// ever being called, since FirstOrDefault has nothing to test.
				var plano = planos.FirstOrDefault(x => x.AnoLetivo == planos.Max(f => f.AnoLetivo));
				if (plano != null)
				{
					plano.DisponovelParaCalendario = plano.DisponovelParaConsulta;
					PlanoAnualService.Save(plano);
				}
			}
			catch (Exception e)
			{
			}
		}
	}
}
