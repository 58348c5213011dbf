/*
 * Exits with 1 on bad arguments and 2 when Service throws; otherwise 0, even when a token is
 * refused.
 */
using System;
using galnevex.SingleSession;

// Issues a session token for a user and origin, validates it, and shows an expired one refused.
// With a third argument (another origin) it also runs Service, which keeps the token in SQL Server.
static class Program
{
    static int Main(string[] args)
    {
        // The user id must parse as an int.
        if (args.Length < 2 || !int.TryParse(args[0], out var idUser))
        {
            Console.WriteLine("usage: SingleSessionToken <idUser> <origin> [otherOrigin]");
            return 1;
        }
        var origin = args[1];

        var token = TokenManager.CreateToken(idUser, origin);
        Console.WriteLine($"token for user {idUser} from '{origin}': {token.Length} characters");
        var valid = TokenManager.ValidateToken(token);
        // Exp minus Iat is the token's lifetime in seconds.
        Console.WriteLine($"valid: user {valid.IdUser}, origin '{valid.Origin}', expires in {valid.Exp - valid.Iat} s");

        // This line passes -60 as the third argument. Validating with true reads IdUser without a
        // null check.
        var expired = TokenManager.CreateToken(idUser, origin, -60);
        Console.WriteLine("expired token: " + (TokenManager.ValidateToken(expired) == null ? "refused" : "accepted"));
        Console.WriteLine("expired token, ignoring expiry: user " + TokenManager.ValidateToken(expired, true).IdUser);

        if (args.Length > 2)
        {
            try
            {
                var service = new Service();
                var stored = service.GetSessionToken(idUser, origin);
                // The null-conditional and ?? print "refused" when TryGetUserId returns null.
                Console.WriteLine($"stored token from '{origin}': user " + (service.TryGetUserId(stored, origin)?.ToString() ?? "refused"));
                Console.WriteLine($"stored token from '{args[2]}': " + (service.TryGetUserId(stored, args[2])?.ToString() ?? "refused"));
                service.ClearSessionToken(idUser);
                Console.WriteLine("after ClearSessionToken: " + (service.TryGetUserId(stored, origin)?.ToString() ?? "refused"));
            }
            catch (Exception ex)
            {
                // GetBaseException reports the innermost exception, such as a SqlException wrapped
                // by another.
                Console.WriteLine("Service needs the SQL Server of App.config: " + ex.GetBaseException().Message);
                return 2;
            }
        }
        return 0;
    }
}
