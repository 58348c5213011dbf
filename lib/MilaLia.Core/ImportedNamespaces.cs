// Namespaces that callers import (C# using directives in 007) but from which they use nothing
// yet. A C# using needs its namespace to exist, and a namespace exists through a type in it.

namespace MilaLia.Core.Data
{
    internal static class NamespaceMarker { }
}

namespace MilaLia.Core.Collections
{
    internal static class NamespaceMarker { }
}

namespace MilaLia.Core.Extensions.Linq
{
    internal static class NamespaceMarker { }
}

namespace MilaLia.Core.Extensions.String
{
    internal static class NamespaceMarker { }
}
