/*
 * Update step 19 saves again every activity of the school-year-2023 plan that has Numero 0 and is
 * not Inactive, in ascending Id order. A missing plan or an empty activity list ends the step.
 * Exceptions are caught and ignored.
 */
using System;
using System.Linq;
using PAAServices.Atividades;
using PAAServices.PlanosAnuais;

namespace PAAServices
{
	class V19 : UpdateBase
	{
		protected override string Description
		{
			get { return "Preenche numeração das atividades."; }
		}

		protected override int VersionNumber
		{
			get { return 19; }
		}

		protected override void Run()
		{
			try
			{
				var plano = PlanoAnualService.GetByAnoLetivo(2023);
				if (plano == null)
					return;

				var atividades = AtividadeService.Get(plano.Id);
				if (atividades == null || !atividades.Any())
					return;

				// Ordering by Id makes the saves run in a fixed order rather than in whatever
				// order the service returned.
				foreach(var a in atividades.OrderBy(x => x.Id))
				{
					if (a.Numero == 0 && a.EstadoAtivade != EstadoAtivade.Inativa)
						AtividadeService.Save(a);
				}
			}
			catch (Exception e)
			{
			}
		}
	}
}
