/*
 * Renames a login in the Utilizador table with one parameterised UPDATE, and throws
 * ArgumentException when no row had the old login.
 */
using System;
using System.Data.SqlClient;

namespace MembershipRolesProfiles.MembershipRolesProfilesBLL
{
    /// <summary>The accounts' table (Utilizador: PK_Utilizador, Login, Email) of the membership database.</summary>
    public static class UtilizadoresBLL
    {
        public static void ChangeLogin(string connectionString, string login, string novoLogin)
        {
            using (var cn = new SqlConnection(connectionString))
            using (var cmd = new SqlCommand("UPDATE Utilizador SET Login = @novoLogin WHERE Login = @login", cn))
            {
                cmd.Parameters.AddWithValue("@novoLogin", novoLogin);
                cmd.Parameters.AddWithValue("@login", login);
                cn.Open();
                // ExecuteNonQuery counts changed rows, so every row with that login is renamed.
                if (cmd.ExecuteNonQuery() == 0)
                    throw new ArgumentException("Utilizador desconhecido: " + login, nameof(login));
            }
        }
    }
}
