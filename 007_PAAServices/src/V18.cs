/*
 * Update step 18 adds five default cancellation reasons, each active and official, unless
 * GetMotivos(true) already returns some. Any exception is caught and ignored, so a failure leaves
 * the step silently incomplete.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Web;
using PAAServices.Questionarios;

namespace PAAServices
{
	class V18 : UpdateBase
	{
		protected override string Description
		{
			get { return "Adiciona motivos por defeito."; }
		}

		protected override int VersionNumber
		{
			get { return 18; }
		}

		protected override void Run()
		{
			try
			{
				// If any reason already exists, all inserts are skipped, so running the step again
				// adds nothing.
				if(QuestionarioService.GetMotivos(true).Any())
					return;

				var motivos = new List<string> {$"Indisponibilidade de recursos externos"
					,$"Indisponibilidade de recursos internos"
					,$"Condições climatéricas adversas"
					,$"Substituição por outra atividade"
					,$"Outro"};
				
				foreach(var motivo in motivos)
				{
					var m = new MotivoCancelamento{Ativo = true,Oficial = true, Texto = motivo};
					QuestionarioService.Save(m);
				}
			}
			catch (Exception e)
			{
			}
		}
	}
}
