/*
 * Update step 21 replaces one exact SMTP host value in the school data with another and saves it;
 * any other value is left untouched. Exceptions are caught and ignored.
 */
using System;
using System.Data.SqlClient;
using System.Security.Policy;
using PAAServices.DadosEscola;
using PAAServices.Email;
using PAAServices.PlanosAnuais;

namespace PAAServices
{
	class V21 : UpdateBase
	{
		protected override string Description
		{
			get { return "Atualiza servidor smtp."; }
		}

		protected override int VersionNumber
		{
			get { return 21; }
		}

		protected override void Run()
		{
			try
			{
				var de = DadosEscolaService.Get();
				// The comparison is exact and case-sensitive.
				if (de.SMTP == "smtp-antigo.example")
				{
					de.SMTP = "smtp.example";
					DadosEscolaService.Save(de);
				}
			}
			catch (Exception e)
			{
			}
		}
	}
}
