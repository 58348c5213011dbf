/*
 * Holds a four-part version number and an optional log URL, read from a file or from the web.
 */
namespace BelmeRex.API.DTO
{
    public class Version
    {
        public Version() { }

        public int Major { get; set; }
        public int Minor { get; set; }
        public int Build { get; set; }
        public int Revision { get; set; }
        public string LogURL { get; set; }
    }
}
