/*
 * Pairs a user ID, kept as a string, with its profiles and the time of their last change.
 */
using System;
using System.Collections.Generic;

namespace PAAServices.Utilizadores
{
    public class PerfilUtilizador
    {
		public string IDUtilizador { get; set; }
        public List<Perfil> Perfis { get; set; }
        public DateTime DataAlteracao { get; set; }

	}
}
