using System;
using System.Collections.Generic;
using System.Data.SqlClient;

namespace MembershipRolesProfiles.RGPD
{
    // The RGPD (GDPR) access log: who saw which fields of whose personal data, where and when. 004's RGPD_Helper
    // fills these and saves them with RGPD_LogStore.

    /// <summary>A person whose data was seen, or the user who saw it: its kind (Aluno, EE, Utilizador, ...), its id
    /// and the database the id belongs to.</summary>
    public class RGPD_LOG_Entidade
    {
        public string Tipo { get; set; }
        public int Id { get; set; }
        public int BaseDados { get; set; }
        public string Nome { get; set; }
    }

    /// <summary>One access: who saw which fields of whom.</summary>
    public class RGPD_Log
    {
        public int Id { get; set; }
        public DateTime Data { get; set; }
        public string Ip { get; set; }
        public string Modulo { get; set; }
        public string Vista { get; set; }
        public RGPD_LOG_Entidade Utilizador { get; set; }
        public List<RGPD_LOG_Entidade> Entidades { get; set; } = new List<RGPD_LOG_Entidade>();
        public List<string> Campos { get; set; } = new List<string>();
    }

    /// <summary>
    /// The log's tables in the membership database: RGPD_Log (one row per access) and RGPD_Log_Entidade (one row per
    /// person seen), created when missing.
    /// </summary>
    public static class RGPD_LogStore
    {
        private const string CriaTabelas =
            "IF OBJECT_ID('dbo.RGPD_Log') IS NULL CREATE TABLE dbo.RGPD_Log (PK_RGPD_Log int IDENTITY(1,1) PRIMARY KEY, Data datetime NOT NULL, " +
            "Ip nvarchar(50), Modulo nvarchar(255), Vista nvarchar(255), UtilizadorTipo nvarchar(50), UtilizadorId int NOT NULL DEFAULT 0, " +
            "UtilizadorBaseDados int NOT NULL DEFAULT 0, UtilizadorNome nvarchar(255), Campos nvarchar(max)); " +
            "IF OBJECT_ID('dbo.RGPD_Log_Entidade') IS NULL CREATE TABLE dbo.RGPD_Log_Entidade (PK_RGPD_Log_Entidade int IDENTITY(1,1) PRIMARY KEY, " +
            "FK_RGPD_Log int NOT NULL, Tipo nvarchar(50), Id int NOT NULL, BaseDados int NOT NULL DEFAULT 0, Nome nvarchar(255));";

        /// <summary>Stores the access and the people seen in one transaction; sets and returns the log's id. A log
        /// with nobody seen is not stored (0).</summary>
        public static int Save(string connectionString, RGPD_Log log)
        {
            if (log == null || log.Entidades == null || log.Entidades.Count == 0) return 0;
            using (var cn = new SqlConnection(connectionString))
            {
                cn.Open();
                using (var cria = new SqlCommand(CriaTabelas, cn)) cria.ExecuteNonQuery();
                using (var tr = cn.BeginTransaction())
                {
                    var utilizador = log.Utilizador ?? new RGPD_LOG_Entidade();
                    using (var cmd = new SqlCommand(
                        "INSERT INTO dbo.RGPD_Log (Data, Ip, Modulo, Vista, UtilizadorTipo, UtilizadorId, UtilizadorBaseDados, UtilizadorNome, Campos) " +
                        "VALUES (@data, @ip, @modulo, @vista, @utipo, @uid, @ubd, @unome, @campos); SELECT CAST(SCOPE_IDENTITY() AS int)", cn, tr))
                    {
                        cmd.Parameters.AddWithValue("@data", log.Data == default(DateTime) ? DateTime.Now : log.Data);
                        cmd.Parameters.AddWithValue("@ip", (object)log.Ip ?? DBNull.Value);
                        cmd.Parameters.AddWithValue("@modulo", (object)log.Modulo ?? DBNull.Value);
                        cmd.Parameters.AddWithValue("@vista", (object)log.Vista ?? DBNull.Value);
                        cmd.Parameters.AddWithValue("@utipo", (object)utilizador.Tipo ?? DBNull.Value);
                        cmd.Parameters.AddWithValue("@uid", utilizador.Id);
                        cmd.Parameters.AddWithValue("@ubd", utilizador.BaseDados);
                        cmd.Parameters.AddWithValue("@unome", (object)utilizador.Nome ?? DBNull.Value);
                        cmd.Parameters.AddWithValue("@campos", string.Join(", ", log.Campos ?? new List<string>()));
                        log.Id = (int)cmd.ExecuteScalar();
                    }
                    foreach (var e in log.Entidades)
                    {
                        using (var cmd = new SqlCommand(
                            "INSERT INTO dbo.RGPD_Log_Entidade (FK_RGPD_Log, Tipo, Id, BaseDados, Nome) VALUES (@log, @tipo, @id, @bd, @nome)", cn, tr))
                        {
                            cmd.Parameters.AddWithValue("@log", log.Id);
                            cmd.Parameters.AddWithValue("@tipo", (object)e.Tipo ?? DBNull.Value);
                            cmd.Parameters.AddWithValue("@id", e.Id);
                            cmd.Parameters.AddWithValue("@bd", e.BaseDados);
                            cmd.Parameters.AddWithValue("@nome", (object)e.Nome ?? DBNull.Value);
                            cmd.ExecuteNonQuery();
                        }
                    }
                    tr.Commit();
                }
            }
            return log.Id;
        }
    }
}
