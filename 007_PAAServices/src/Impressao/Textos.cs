/*
 * Holds a set of text lines for printing, keyed by type, moment and school year, and looks up a
 * line's text by matching an enum value against each line's IdEnum. Id 0 marks a record that has
 * not been stored yet.
 */
using PAAServices.DadosEscola;
using PAAServices.Log;
using PAAServices.PlanosAnuais;
using SisoDb;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.Serialization;

namespace PAAServices.Impressao
{
    public class Textos
    {
        public int Id { get; set; }

        public TipoTextos Tipo { get; set; }

        public int Momento { get; set; }

        public List<Linha> Linhas { get; set; }


        public int AnoLetivo { get; set; }

        public bool IsNew()
        {
            if (Id == 0)
                return true;
            else
                return false;
        }
        public class Linha
        {
            public int IdEnum { get; set; }
            public string Descricao { get; set; }
            public string TextoDescription { get; set; }

            /// <summary>
            /// Left out of data-contract serialization.
            /// </summary>
            [IgnoreDataMember]
            public bool isGraph { get; set; }
        }

        public string Get(TextosServices.ItemsEstatisticaAvaliacaoPAA tipo)
        {
            // The first line whose IdEnum equals the enum's integer value wins. No match gives an
            // empty string, so callers never receive null. Linhas must not be null.
            var linha = this.Linhas.FirstOrDefault(x => x.IdEnum == (int)tipo);
            if (linha == null)
                return "";
            else
                return linha.TextoDescription;
        }

        public string Get(TextosServices.ItemsEstatisticaPAA tipo)
        {
                var linha = this.Linhas.FirstOrDefault(x => x.IdEnum == (int)tipo);
                if (linha == null)
                    return "";
                else
                    return linha.TextoDescription;        }
    }
}
