/*
 * Print scope choices: Global or one of three periods; Global is the default.
 */
namespace PAAServices.Impressao
{
    public enum Momento
    {
        Global,
        Periodo1,
        Periodo2,
        Periodo3
    }
}
