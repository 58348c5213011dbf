/*
 * Payload claims of a session token; Exp and Iat are Unix-epoch seconds.
 */
using System;
using Jose;

namespace galnevex.SingleSession
{
    public class SingleSessionToken
    {
        public int IdUser { get; set; }
        public String Origin { get; set; }
        public long Exp { get; set; }
        public long Iat { get; set; }
    }
}
