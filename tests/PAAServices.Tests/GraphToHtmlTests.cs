/*
 * Checks when a GraphToHtml series counts as empty and what Reset restores.
 */
using PAAServices.ExternalConnection;
using Xunit;

namespace PAAServices.Tests
{
    public class GraphToHtmlTests
    {
        [Fact]
        public void ASeriesWithNothingToPlotIsEmpty()
        {
            // A series is empty when it has no values or every value is 0. One non-zero value,
            // 2.5, makes it plottable.
            Assert.True(new GraphToHtml.DataSourceItem("n", "s", new double[0], "").IsEmpty());
            Assert.True(new GraphToHtml.DataSourceItem("n", "s", new[] { 0d, 0d }, "").IsEmpty());
            Assert.False(new GraphToHtml.DataSourceItem("n", "s", new[] { 0d, 2.5 }, "").IsEmpty());
        }

        [Fact]
        public void ResetReturnsToBarsAndKeepsTheRedLine()
        {
            var g = new GraphToHtml { SelectedChartType = GraphToHtml.ChartType.Donut, CurrentChartTitle = "t", CurrentWidth = 300, RedLineVal = 50 };

            // Reset restores the chart type, title and width but leaves RedLineVal at 50.
            g.Reset();

            Assert.Equal(GraphToHtml.ChartType.Bars, g.SelectedChartType);
            Assert.Equal("", g.CurrentChartTitle);
            Assert.Equal(0, g.CurrentWidth);
            Assert.Equal(50, g.RedLineVal);
        }
    }
}
