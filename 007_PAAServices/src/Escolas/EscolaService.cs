/*
 * Reads and writes schools in SisoDb, and each method opens its own session. Save inserts when Id
 * is zero and updates otherwise. To check or move a school's use, the code goes through the Turma
 * documents that point to a school by its Id. SincEscolas adds or updates schools by exact name
 * from the agrupamento list and from the recorrente school record.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using PAAServices.Data;
using PAAServices.Turmas;
using SisoDb;
using InovarDal.DALIDENT;

namespace PAAServices.Escolas {
    public class EscolaService {
        /// <summary>
        /// Returns the first school whose coordinator matches, or a new empty Escola with Id 0
        /// instead of null when none matches.
        /// </summary>
        public static Escola GetEscolaCoordenador(int idCoordenador) {
            using (ISession session = DB.GetSession()) {
                var lista = session.Query<Escola>().Where(x=> x.idCoordenador == idCoordenador).ToList();
                List<Escola> result = lista.Select(x => x).ToList();

                if (result.Count() > 0) {
                    return result.FirstOrDefault();
                }
            }
            return new Escola();
        }

        public static Escola Save(Escola a)
        {
            using (ISession session = DB.GetSession())
            {
                if (a.IsNew())
                    session.Insert<Escola>(a);
                else
                    session.Update<Escola>(a);
            }
            return a;
        }

        /// <summary>
        /// True when at least one Turma points to this school's Id, since the school itself keeps
        /// no list of its classes.
        /// </summary>
        public static bool VerificaEscolaEmUso(Escola a)
        {
            using (ISession session = DB.GetSession())
            {
                var lista = session.Query<Turma>().Where(x => x.Escola.Id == a.Id).Count();
                return lista > 0;
            }
        }

        public static void UpdateEscolaEmUsoPara(int idEscolaOrigem, int idEscolaDestino) {

            using (ISession session = DB.GetSession())
            {
                // Each matching Turma is saved through TurmaService rather than through this
                // session, which stays open around the loop.
                var lista = session.Query<Turma>().Where(x => x.Escola.Id == idEscolaOrigem).ToList();

                foreach (Turma t in lista) {
                    // alterar a ido escola
                    t.Escola.Id = idEscolaDestino;
                    TurmaService.Save(t);
                }
            }

        }

        public static List<Escola> Get()
        {
            using (ISession session = DB.GetSession())
            {
                var lista = session.Query<Escola>().ToList();
                return lista.Select(x => x).ToList();
            }
        }

        /// <summary>
        /// The stored schools with these Ids; an Id with no school is skipped.
        /// </summary>
        public static List<Escola> GetByIds(IEnumerable<int> ids)
        {
            using (ISession session = DB.GetSession())
            {
                return session.GetByIds<Escola>(ids.ToArray()).ToList();
            }
        }

        public static void Delete(Escola a)
        {
            using (ISession session = DB.GetSession())
            {
                // Deletes by Id without checking VerificaEscolaEmUso, so any check for classes
                // that still use the school is left to the caller.
                session.DeleteByQuery<Escola>(x => x.Id == a.Id);
            }
        }

        /// <summary>
        /// Names match exactly and with case. Each new school is added to escolasPAA, so a later
        /// source with the same name is not inserted a second time.
        /// </summary>
        public static void SincEscolas(bool temAlunos, bool temProfissional, bool temRecorrente) {

            List<Escola> escolasPAA = EscolaService.Get();

            if (temAlunos) {
                EscolasAgrupamentoCollection escolas = new EscolasAgrupamentoCollection();
                escolas.Load();

                foreach (EscolasAgrupamento escola in escolas)
                {
                    Escola escolaPAA = escolasPAA.FirstOrDefault(x => x.Nome == escola.NomeEscola);
                    if (escolaPAA == null)
                    {
                        Escola newEscola = new Escola() { Nome = escola.NomeEscola, Sigla = escola.Sigla, Inativa = !escola.Activa };
                        EscolaService.Save(newEscola);
                        escolasPAA.Add(newEscola);
                    }
                    else {
                        // An existing school gets only its Inativa flag refreshed from Activa, and
                        // its Sigla and coordinator keep their stored values.
                        escolaPAA.Inativa = !escola.Activa;
                        EscolaService.Save(escolaPAA);
                    }
                }
            }
            if (temRecorrente) {
                // Reads the Escola built with 1, finds its MISI record by school code, and adds a
                // school with an empty Sigla only when no school of that name exists yet.
                InovarRecorrenteDAL.DAL.Escola escola1 = new InovarRecorrenteDAL.DAL.Escola(1);
                InovarRecorrenteDAL.DAL.EscolasMISI misi = new InovarRecorrenteDAL.DAL.EscolasMISI(InovarRecorrenteDAL.DAL.EscolasMISI.Columns.Cod_Escola, escola1.CodigoEscola);
                var apPAA = escolasPAA.FirstOrDefault(x => x.Nome == misi.Nome);
                if (apPAA == null)
                {
                
                        Escola newEscola = new Escola() { Nome = misi.Nome, Sigla = "" };
                        EscolaService.Save(newEscola);
                        escolasPAA.Add(newEscola);
                }
            }
        }
    }

}
