// Stand-in for CrystalDecisions.CrystalReports.Engine (Crystal Reports for .NET): a report keeps the text of its
// formula fields; nothing is rendered.
using System.Collections.Generic;

namespace CrystalDecisions.CrystalReports.Engine
{
    public class ReportDocument
    {
        public DataDefinition DataDefinition { get; } = new DataDefinition();
    }

    /// <summary>The base of a report class made by the designer.</summary>
    public class ReportClass : ReportDocument
    {
    }

    public class DataDefinition
    {
        public FormulaFieldDefinitions FormulaFields { get; } = new FormulaFieldDefinitions();
    }

    /// <summary>The report's formula fields by name; a name not yet set is added on first use.</summary>
    public class FormulaFieldDefinitions
    {
        private readonly Dictionary<string, FormulaFieldDefinition> fields = new Dictionary<string, FormulaFieldDefinition>();

        public FormulaFieldDefinition this[string fieldName]
        {
            get
            {
                if (!fields.TryGetValue(fieldName, out var field))
                    fields[fieldName] = field = new FormulaFieldDefinition(fieldName);
                return field;
            }
        }
    }

    public class FormulaFieldDefinition
    {
        public FormulaFieldDefinition(string formulaName) { FormulaName = formulaName; }

        public string FormulaName { get; }

        /// <summary>The formula, in the report's formula syntax.</summary>
        public string Text { get; set; }
    }
}
