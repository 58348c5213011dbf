/*
 * Six fixed user profiles held as static instances; GetAll gathers them into a new array on each
 * call and Get searches that array by ID, so profiles built elsewhere with the public constructor
 * are never found by Get.
 */
using System.Linq;

namespace PAAServices.Utilizadores
{
    public class Perfil
    {
        public int ID { get; set; }
        public string Designacao { get; set; }

        public static Perfil Get(int id)
        {
            // Returns null for any ID outside 1 to 6.
            return PAAServices.Utilizadores.Perfil.GetAll().FirstOrDefault(x => x.ID == id);
        }

        public static Perfil[] GetAll()
        {
            // Array order is not ID order: Coordenador (ID 6) comes before Gestor (4).
            return new Perfil[]
                {
                    Perfil.Proponente,
                    Perfil.Aprovador,
                    Perfil.Validador,
                    Perfil.Coordenador,
                    Perfil.Gestor,
                    Perfil.Consulta
                };
        }

        public Perfil(int id, string designacao)
        {
            ID = id;
            Designacao = designacao;
        }

        public static Perfil Proponente = new Perfil(1, "Proponente");
        public static Perfil Aprovador = new Perfil(2, "Aprovador");
        public static Perfil Validador = new Perfil(3, "Validador");
        public static Perfil Gestor = new Perfil(4, "Gestor");
        public static Perfil Consulta = new Perfil(5, "Consulta");
        public static Perfil Coordenador = new Perfil(6, "Coordenador");
    }
}
