// Stand-in for ServiceStack.OrmLite's OrmLiteConfig: the dialect used where no connection names one.
namespace ServiceStack.OrmLite
{
    public static class OrmLiteConfig
    {
        public static IOrmLiteDialectProvider DialectProvider { get; set; } = SqlServerDialect.Provider;
    }
}
