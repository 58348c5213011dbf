// Stand-in for CrystalDecisions.Shared (Crystal Reports for .NET): the export formats the parts name.
namespace CrystalDecisions.Shared
{
    public enum ExportFormatType
    {
        RichText,
        WordForWindows,
        Excel,
        PortableDocFormat,
        Text,
    }
}
