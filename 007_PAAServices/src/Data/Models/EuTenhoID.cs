/*
 * Contract for models that expose a settable integer ID.
 */
namespace PAAServices.Data.Models
{
    public interface EuTenhoID
    {
        int ID { get; set; }
    }
}
