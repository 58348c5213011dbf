/*
 * Creates or updates teachers' login accounts and links each account to a teacher record.
 * UpsertUser finds the teacher by nif and UpsertUserMadeira by identity number; each then looks up
 * the linked account key. With no account, it creates one with the "Pessoal Docente" role,
 * replaces any links for either side, gives it the Proponente and Consulta profiles and inserts a
 * name row. Otherwise it changes the password and login and updates the name row. GravaDocente
 * saves a teacher record, writing only the fields that were given.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Web;
using System.Web.Security;
using System.Data;
using System.Data.SqlClient;
using MilaLia.Core;
using MilaLia.Core.Extensions;
using MilaLia.Core.Extensions.Data;
using InovarDal.DALIDENT;
using MembershipRolesProfiles;
using SubSonic;

namespace PAAServices.Utilizadores
{
    public class ImpDocentes
    {
        /// <summary>
        /// Returns false when no account has this login. Otherwise it returns true unless the
        /// teacher linked to that account has the given nif. An account with no linked teacher
        /// gives an empty nifDono, so it counts as in use unless nif is also empty.
        /// </summary>
        public static bool CheckIfLoginIsInUse(string login, string nif)
        {
            var user = InovarMembership.GetUser(login);
            if (user == null)
                return false;

            string nifDono = InovarDal.DALIDENT.DALIDENTShared.DB.Select(Professor.Columns.NumeroContribuinte)
                .From(LigacaoUtilizadorProfessor.Schema)
                .InnerJoin(Professor.Pk_ProfessorColumn, LigacaoUtilizadorProfessor.Fk_ProfessorColumn)
                .Where(LigacaoUtilizadorProfessor.Columns.Fk_Utilizador).IsEqualTo(user.ProviderUserKey)
                .ExecuteDataSet().Tables[0].FirstCell<string>(string.Empty);

            // For example, if the login belongs to the teacher with nif "123", checking with "123"
            // gives false (same person) and "456" gives true.
            return nifDono != nif;
        }

        public static int UpsertUserMadeira(string login, string senha, string email, string username, string nome)
        {
            // 0 when no teacher with this identity number is linked to a user.
            int pkProf = GetUserKeyFromBI(login);
            int pkProfDocente = DaPKProfessorDoBI(login);
            MembershipUser membershipUser = null;

            // A key of 0 means no link, so the lookup is skipped and a new account is created.
            if (pkProf > 0)
                membershipUser = InovarMembership.GetUser(pkProf);

            // Also reached when the link points to a user key the provider does not return.
            if (membershipUser == null) //Caso ainda NÃO Exista
            {
                // CreateUser throws a MembershipCreateUserException when the account cannot be created.
                membershipUser = InovarMembership.CreateUser(login, senha, email);
                Roles.AddUserToRole(membershipUser.UserName, "Pessoal Docente");
                // Removes any existing link of this teacher or of the new user before adding the
                // new one.
                CriaLigacaoEntreUtilizadorEProfessor(Convert.ToInt32(membershipUser.ProviderUserKey), pkProfDocente, username);
                var perfilU = new PerfilUtilizador();
                perfilU.IDUtilizador = Convert.ToString(membershipUser.ProviderUserKey);
                perfilU.DataAlteracao = DateTime.Now;
                perfilU.Perfis = new List<Perfil>();
                perfilU.Perfis.Add(Perfil.Proponente);
                perfilU.Perfis.Add(Perfil.Consulta);
                PerfisUtilizadores.Update(perfilU);

                var p = new SqlParameter("@id", membershipUser.ProviderUserKey);
                var p2 = new SqlParameter("@nome", nome);

                SQL.X(Instancia.I9_Madeira, @"insert into NomesUtilizadores (FK_Utilizador, Nome) values (@id, @nome)", p, p2);
            }
            else //ja existe
            {

                //Actualiza a senha e o login do utilizador
                var ua = new UserAdministration(SQL.GetConnectionString(Instancia.I9_Madeira), Membership.ApplicationName, 1);
                ua.ChangePassword(membershipUser.UserName, senha);
                ua.ChangeLogin(membershipUser.UserName, login);


                var p = new SqlParameter("@id", Convert.ToInt32(membershipUser.ProviderUserKey));
                var p2 = new SqlParameter("@nome", nome);

                // If the user has no name row, nothing is updated, because this branch never
                // inserts one.
                SQL.X(Instancia.I9_Madeira, @"UPDATE NomesUtilizadores SET Nome = @nome WHERE FK_Utilizador = @id", p, p2);
            }

            return Convert.ToInt32(membershipUser.ProviderUserKey);
        }

        /// <summary>
        /// Same flow as UpsertUserMadeira, but keyed by nif. The nif is only used to find the
        /// teacher and is not written anywhere.
        /// </summary>
        public static int UpsertUser(string login, string senha, string nif, string email, string username, string nome)
        {
            int pkProf = GetUserKeyFromNIF(nif);
            int pkProfDocente = DaPKProfessorDoNIF(nif);
            MembershipUser membershipUser = null;

            if (pkProf > 0)
                membershipUser = InovarMembership.GetUser(pkProf);

            if (membershipUser == null) //Caso ainda NÃO Exista
            {
                membershipUser = InovarMembership.CreateUser(login, senha, email);
                Roles.AddUserToRole(membershipUser.UserName, "Pessoal Docente");
                CriaLigacaoEntreUtilizadorEProfessor(Convert.ToInt32(membershipUser.ProviderUserKey), pkProfDocente, username);
                var perfilU = new PerfilUtilizador();
                perfilU.IDUtilizador = Convert.ToString(membershipUser.ProviderUserKey);
                perfilU.DataAlteracao = DateTime.Now;
                perfilU.Perfis = new List<Perfil>();
                perfilU.Perfis.Add(Perfil.Proponente);
                perfilU.Perfis.Add(Perfil.Consulta);
                PerfisUtilizadores.Update(perfilU);

                var p = new SqlParameter("@id", Convert.ToInt32(membershipUser.ProviderUserKey));
                var p2 = new SqlParameter("@nome", nome);

                SQL.X(Instancia.I9_Madeira, @"insert into NomesUtilizadores (FK_Utilizador, Nome) values (@id, @nome)", p, p2);

            }
            else //ja existe
            {
                //Actualiza a senha e o login do utilizador
                var ua = new UserAdministration(SQL.GetConnectionString(Instancia.I9_Madeira), Membership.ApplicationName, 1);
                ua.ChangePassword(membershipUser.UserName, senha);
                ua.ChangeLogin(membershipUser.UserName, login);

                // pkProf is the key the account was just found by, so it matches the account's
                // provider key.
                var p = new SqlParameter("@id", pkProf);
                var p2 = new SqlParameter("@nome", nome);

                SQL.X(Instancia.I9_Madeira, @"UPDATE NomesUtilizadores SET Nome = @nome WHERE FK_Utilizador = @id", p, p2);
            }

            return Convert.ToInt32(membershipUser.ProviderUserKey);
        }

        /// <summary>
        /// 0 when no teacher with this nif has a linked user.
        /// </summary>
        private static int GetUserKeyFromNIF(string nif)
        {
            return InovarDal.DALIDENT.DALIDENTShared.DB.Select(LigacaoUtilizadorProfessor.Columns.Fk_Utilizador)
                .From(Professor.Schema)
                .InnerJoin(LigacaoUtilizadorProfessor.Fk_ProfessorColumn, Professor.Pk_ProfessorColumn)
                .Where(Professor.Columns.NumeroContribuinte).IsEqualTo(nif).ExecuteDataSet().Tables[0].FirstCell<int>(0);
        }

        private static int DaPKProfessorDoNIF(string nif)
        {
            return new Professor(Professor.Columns.NumeroContribuinte, nif).Pk_Professor;
        }

        private static int GetUserKeyFromBI(string bi)
        {
            return InovarDal.DALIDENT.DALIDENTShared.DB.Select(LigacaoUtilizadorProfessor.Columns.Fk_Utilizador)
                .From(Professor.Schema)
                .InnerJoin(LigacaoUtilizadorProfessor.Fk_ProfessorColumn, Professor.Pk_ProfessorColumn)
                .Where(Professor.Columns.NumID).IsEqualTo(bi).ExecuteDataSet().Tables[0].FirstCell<int>(0);
        }

        private static int DaPKProfessorDoBI(string bi)
        {
            return new Professor(Professor.Columns.NumID, bi).Pk_Professor;
        }

        /// <summary>
        /// Deletes first, so the new link is the only one left for this teacher and this user.
        /// </summary>
        private static void CriaLigacaoEntreUtilizadorEProfessor(int pkuser, int pkprof, string user)
        {
            ApagaLigacaoPeloUtilizadorOuProfessor(pkprof, pkuser);
            var lig = new LigacaoUtilizadorProfessor();
            lig.Fk_Professor = pkprof;
            lig.Fk_Utilizador = pkuser;
            lig.Save(user);
        }

        private static void ApagaLigacaoPeloUtilizadorOuProfessor(int pkProfessor, int pkUtilizador)
        {
            // In(0, …) also deletes any link rows whose teacher or user key is 0.
            InovarDal.DALIDENT.DALIDENTShared.DB.Delete().From(LigacaoUtilizadorProfessor.Schema)
                .Where(LigacaoUtilizadorProfessor.Columns.Fk_Professor).In(0, pkProfessor)
                .Or(LigacaoUtilizadorProfessor.Columns.Fk_Utilizador).In(0, pkUtilizador)
                .Execute();
        }

        /// <summary>
        /// Loads the teacher record whose key DaPKProfessorDoNIF finds for nif, then overwrites
        /// only the fields that were given. Empty strings and zero ids keep the stored values,
        /// while null strings are not empty and do overwrite them. apagado and externo can only be
        /// set to true here, never cleared. Returns the key after saving.
        /// </summary>
        public static int GravaDocente(string nome, string nomeReduzido, string nif, string email, string telefone, string numId,
            int idEscola, bool apagado, int idPessoal, bool externo, string user)
        {
            Professor novoP;
            // The cast to object selects the one-argument Professor constructor that takes an
            // object.
            novoP = new Professor((object)DaPKProfessorDoNIF(nif));
            if (nome != "")
                novoP.Nome = nome;
            if (nomeReduzido != "")
                novoP.NomeReduzido = nomeReduzido;
            if (nif != "")
                novoP.NumeroContribuinte = nif;
            if (email != "")
                novoP.Email = email;
            if (telefone != "")
                novoP.Telefone = telefone;
            if (numId != "")
                novoP.NumID = numId;
            if (idEscola != 0)
                novoP.Fk_Escola = idEscola;
            if (apagado)
                novoP.Apagado = apagado;
            if (idPessoal != 0)
                novoP.Fk_Pessoal = idPessoal;
            if (externo)
                novoP.ProfessorExternoEscola = externo;

            novoP.Save(user);
            return novoP.Pk_Professor;
        }
    }
}
