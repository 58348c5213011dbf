/*
 * Holds the settings for rendering one chart: its data source, type, title, scale, percentage
 * flag, and sizes for the inline and popup views. DataSourceItem carries one series of values with
 * its name and colour. Reset returns the settings to their starting values before the object is
 * reused.
 */
using System.Collections.Generic;
using System.Linq;

namespace PAAServices.ExternalConnection
{
    public class GraphToHtml
    {
        public class DataSourceItem
        {
            public double[] DataFileds { get; set; }
            public string NameField { get; set; }
            public string SerieName { get; set; }
            public string ColorField { get; set; }

            public bool IsEmpty()
            {
                // A series counts as empty when it has no values or its values sum to zero, so a
                // series of 2 and -2 is also treated as empty.
                if (this.DataFileds.Count() == 0) return true;
                return this.DataFileds.Sum(x => x) == 0f;
            }
            public DataSourceItem(string nameField, string serieName, double[] dataFileds, string colorField)
            {
                this.DataFileds = dataFileds;
                this.NameField = nameField;
                this.ColorField = colorField;
                this.SerieName = serieName;
            }
        }

        public List<Graficos.InfoGrafico> DataSource { get; set; }

        public int CurrentChartEscala { get; set; }

        public string CurrentChartTitle { get; set; }

        public GraphToHtml.ChartType SelectedChartType { get; set; }

        public bool PercentageChar { get; set; }

        public int CurrentWidth { get; set; }

        public int CurrentHeight { get; set; }

        public int PopupWidth { get; set; }

        public int PopupHeight { get; set; }

        public int RedLineVal { get; set; }

        /// <summary>
        /// Chart type goes back to Bars and sizes to zero; RedLineVal is not touched here, so it
        /// keeps its value across a reset.
        /// </summary>
        public void Reset()
        {
            this.DataSource = null;
            this.SelectedChartType = GraphToHtml.ChartType.Bars;
            this.CurrentChartTitle = "";
            this.CurrentChartEscala = 0;
            this.PercentageChar = false;
            this.CurrentWidth = 0;
            this.CurrentHeight = 0;
            this.PopupWidth = 0;
            this.PopupHeight = 0;
        }

        public enum ChartType
        {
            Bars,
            Donut,
            StackedBars
        }
    }
}
