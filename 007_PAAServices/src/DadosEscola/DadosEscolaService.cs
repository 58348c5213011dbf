using System.Linq;
using MilaLia.Core;
using static PAAServices.Data.Connection;
using PAAServices.Data.Models;
using ServiceStack.OrmLite;
using System.Data.SqlClient;

namespace PAAServices.DadosEscola
{
    public class DadosEscolaService
    {

        /// <summary>
        /// Função que guarda as alterações/inserções dos dados da escola
        /// </summary>
        /// <param name="a">Objeto que contem todos os metodos da escola</param>
        /// <returns>P objeto de escola inserido ou editado</returns> 
        public static DadosEscola Save(DadosEscola a)
        {

            // The session's Insert sets the new record's Id on the object, so the returned object
            // carries it.
            using (var db = DB.GetSession())
            {
                if (a.IsNew())
                    db.Insert<DadosEscola>(a);
                else
                    db.Update<DadosEscola>(a);

            }

            return a;
        }

        /// <summary>
        /// Função que verifica as informações da escola
        /// </summary>
        /// <returns>Retorna a informação inserida</returns>  
        public static DadosEscola Get()
        {
            using (var db = DB.GetSession())
            {
                // Only one school record is expected, and the first row returned is used.
                var data = db.Query<DadosEscola>().ToList();

                if (data.Count() == 0)
                {
                    // With no stored record, an unsaved blank object with empty strings is
                    // returned instead of null, so callers can bind to its fields directly.
                    return new DadosEscola
                    {
                        Id = 0,
                        Email = "",
                        Fax = "",
                        Morada = "",
                        Nif = "",
                        Nome = "",
                        Telefone = ""
                    };
                }
                else
                {
                    return data.First();
                }
            }
        }

        public static Logo SaveLogo(Logo o)
        {           
            using (var db = DBFactory.OpenDbConnection())
            {
                // The view object is copied into the table model so that the Save extension can
                // set the generated ID on insert, which is then copied back.
                var l = new Data.Models.Logo{ID=o.ID,Conteudo=o.Conteudo, LogoCapaPAA=o.LogoCapaPAA};
                db.Save(l);
                o.ID = l.ID;
            }
            
            return o;
        }

        public static Logo GetLogo()
        {
            using (var db = DBFactory.OpenDbConnection())
            {
                // Loads every logo row and maps it to the view type.
                var data = db.Select<Data.Models.Logo>().Select(x => new Logo { ID = x.ID, Conteudo = x.Conteudo, LogoCapaPAA = x.LogoCapaPAA});

                if (data.Count() == 0)
                {
                    // With no logo stored, an empty Logo is returned with ID 0 and null byte
                    // arrays.
                    return new Logo();
                }

                return data.First();
            }
        }

        
        
        public static bool EndpointsDisponiveis()
        {
            // Reads the whole school record on every call.
            return DadosEscolaService.Get().DisponibilizarEndPoints;
        }
    }

        public class Logo
        {
            public int ID { get; set; }
            public byte[] Conteudo { get; set; }
            public byte[] LogoCapaPAA { get; set; }
        }
    
}
