/*
 * Maps each user's stored single-session token, with the time it was last replaced, to a table in
 * the dbo schema.
 */
using ServiceStack.DataAnnotations;
using ServiceStack.OrmLite;
using System;

namespace galnevex.SingleSession.Entities
{
    [Schema("dbo")]
    public class TokenSessaoUnica
    {
        [PrimaryKey, AutoIncrement]
        public int Id { get; set; }
        public int IdUtilizador { get; set; }
        public string Token { get; set; }
        public DateTime ModifiedOn { get; set; }
    }
}
