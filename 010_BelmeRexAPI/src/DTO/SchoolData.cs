/*
 * Carries the school details that Client writes and Server.GetSchoolData reads back from
 * schooldatachanged.update.
 */
using MilaLia.Core.Shared;

namespace BelmeRex.API.DTO {
    public class SchoolData {
        public SchoolData() { }
        public AppItem App { get; set; }
        public string Name { get; set; }
        public string PrintName { get; set; }
        public string NIF { get; set; }
        public string ClientCod { get; set; }
        public string Email { get; set; }
    }
}
