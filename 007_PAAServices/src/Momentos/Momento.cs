/*
 * A named period of a school year with start and end dates and an active flag. Id 0 marks a period
 * not yet stored.
 */
using SisoDb;
using System;

namespace PAAServices.Momentos
{
    public class Momento
    {
        public int Id { get; set; }

        public int AnoLetivo { get; set; }

        public string Designacao { get; set; }

        public DateTime Inicio { get; set; }

        public DateTime Fim { get; set; }

        public bool Ativo { get; set; }

        public bool IsNew()
        {
            if (Id == 0)
                return true;
            else
                return false;
        }
    }
}
