// Stand-in for Nancy 1.x DynamicDictionary: the route parameters, read as members (parameters.id).
using System;
using System.Collections.Generic;
using System.Dynamic;

namespace Nancy
{
    /// <summary>
    /// Names read as their raw values, or null when missing; Nancy wraps them in
    /// DynamicDictionaryValue.
    /// </summary>
    public class DynamicDictionary : DynamicObject
    {
        private readonly Dictionary<string, object> values = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase);

        public object this[string name]
        {
            get { object v; return values.TryGetValue(name, out v) ? v : null; }
            set { values[name] = value; }
        }

        public override bool TryGetMember(GetMemberBinder binder, out object result)
        {
            result = this[binder.Name];
            return true;
        }
    }
}
