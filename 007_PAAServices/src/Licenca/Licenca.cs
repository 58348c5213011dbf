/*
 * Carries one stored license value with its version and record id.
 */
namespace PAAServices.Licenca
{
    public class Licenca
    {
        public int Id { get; set; }
        public string LicencaValue { get; set; }
        public string Versao { get; set; }
    }
}
