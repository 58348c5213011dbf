/*
 * Keeps every user's profiles in a static list loaded once from persisted storage under a fixed
 * key and written back in full on each Update. Get must run before Update, because Update reads
 * Perfis without loading it.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using ServiceStack.Text;

namespace PAAServices.Utilizadores
{
	public class PerfisUtilizadores
	{
		private static string Chave = "Perfis_I9Paa";
		public static List<PerfilUtilizador> Perfis { get; set; }

		public static List<PerfilUtilizador> Get()
		{
			if (Perfis != null)
			{
				return Perfis;
			}

			var model = ObjectPressister.DeSerializeModel<List<PerfilUtilizador>>(Chave);
			Perfis = model == null ? new List<PerfilUtilizador>() : model;
			return Perfis;
		}

		public static PerfilUtilizador Get(int IdU)
		{
			var all = Get();
			var result = new PerfilUtilizador { Perfis = new List<Perfil>() };

			#region verificar se já existe
			// User 5 gets Gestor by default, but a stored entry for that user replaces the result
			// entirely.
			if (IdU == 5)
			{
				result.Perfis.Add(Perfil.Gestor);
			}

			// The int ID is turned into text to match the string IDUtilizador.
			var pu = all.Find(x => x.IDUtilizador == Convert.ToString(IdU));
			if(pu != null)
			{
				result = pu;
			}
			#endregion

			return result;
		}

		/// <summary>
		/// Insere ou atualiza os valores
		/// </summary>
		/// <returns></returns>
		public static List<PerfilUtilizador> Update(PerfilUtilizador pu)
		{
			if (Perfis.FirstOrDefault(x => x.IDUtilizador == pu.IDUtilizador) == null)
			{
				Perfis.Add(pu);
			}
			else
			{
				#region update
				foreach (var item in Perfis.Where(x => x.IDUtilizador == pu.IDUtilizador))
				{
                    item.DataAlteracao = pu.DataAlteracao;
					// Every matching entry, duplicates included, gets the same list reference as
					// pu.
					item.Perfis = pu.Perfis;
				}
				#endregion
			}

			ObjectPressister.SerializeModel(Perfis, Chave);

			return Perfis;
		}
	}
}
