/*
 * Records whether an attachment is published and on what date; Id 0 marks an unsaved record.
 */
using System;

namespace PAAServices.PlanosAnuais
{
    public class PublicacaoAnexo
    {
        public int Id { get; set; }
        public int IdAnexo { get; set; }
        public bool Publicar { get; set; }
        public DateTime DataPublicacao { get; set; }

        public bool IsNew()
        {
            return Id == 0;
        }
    }
}
