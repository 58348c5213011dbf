/*
 * Plain data holder pairing a field name and series name with chart values, kept as an array or
 * keyed by string.
 */
using System.Collections.Generic;

namespace PAAServices.Graficos
{
    public class InfoGrafico
    {
        public string FieldName { get; set; }
        public string SerieName { get; set; }
        public double[] Value { get; set; }
        public Dictionary<string, double> DicValues { get; set; }
    }
}
