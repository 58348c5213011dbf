using MilaLia.Core;
using MilaLia.Core.Shared;
using static PAAServices.Data.Connection;
using PAAServices.Data.Models;
using ServiceStack.OrmLite;
using System.Linq;

namespace PAAServices.Atividades
{
    public class ActivityImageService
    {
        public static ImageActivity GetImage(int IdActivity)
        {
            using (var db = DBFactory.OpenDbConnection())
            {
                // Returns the first image link for the activity, or null if there is none.
                return db.Select<ImageActivity>(x => x.IdActivity == IdActivity).FirstOrDefault();
            }
        }

        /// <summary>
        /// Serve para Inserir ou guardar o vínculo entre a Atividade e a imagem 
        /// </summary>
        /// <param name="img">Vínculo entre a atividade e a imagem</param>
        /// <returns>Retorna o objecto inserido ou atualizado</returns>
        public static ImageActivity Save(ImageActivity img)
        {
            using (var db = DBFactory.OpenDbConnection())
            {
                if (img.IsNew())
                {
                   // The Save extension inserts the record and writes the new ID back into img.
                   db.Save(img);
                }
                else
                {
                    db.Update<ImageActivity>(img);
                }

            }
            return img;
        }

        /// <summary>
        /// Apaga o vínculo entre a Atividade
        /// </summary>
        /// <param name="id">Id do vinculo na tabela que liga a imagem a atividade</param>
        public static void Delete(int id)
        {
            using (var db = DBFactory.OpenDbConnection())
            {
                // Removes only the link row. The ID here is the link's ID, not the activity's ID.
                db.DeleteById<ImageActivity>(id);
            }
        }
    }
}
