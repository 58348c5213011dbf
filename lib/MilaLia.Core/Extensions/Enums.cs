using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Reflection;

namespace MilaLia.Core.Extensions
{
    public static partial class Enums
    {
        /// <summary>The value's [Description], or its name where it has none.</summary>
        public static string GetDescription(this Enum value)
        {
            if (value == null) return "";
            var name = value.ToString();
            var field = value.GetType().GetField(name, BindingFlags.Public | BindingFlags.Static);
            if (field == null) return name;
            var attribute = field.GetCustomAttribute<DescriptionAttribute>(false);
            return attribute != null ? attribute.Description : name;
        }

        /// <summary>The values of enum T as a table with columns Key (the number) and Value (the description).</summary>
        public static DataTable AsDataTable<T>()
        {
            var table = new DataTable(typeof(T).Name);
            table.Columns.Add("Key", typeof(int));
            table.Columns.Add("Value", typeof(string));
            foreach (Enum value in Enum.GetValues(typeof(T)))
                table.Rows.Add(Convert.ToInt32(value), value.GetDescription());
            return table;
        }

        /// <summary>The values of enum T, each number to its description.</summary>
        public static Dictionary<int, string> AsDictionary<T>()
        {
            var dictionary = new Dictionary<int, string>();
            foreach (Enum value in Enum.GetValues(typeof(T)))
                dictionary[Convert.ToInt32(value)] = value.GetDescription();
            return dictionary;
        }
    }
}
