// Stand-in for the Graph item of Telerik Reporting: its data, category and series groups, coordinate
// systems with their axes and scales, and its series, kept as set; nothing is drawn.
using System.Collections.Generic;
using Telerik.Reporting.Drawing;

namespace Telerik.Reporting
{
    /// <summary>
    /// Only two arrange modes exist in this stub, while Telerik Reporting's GraphSeriesArrangeMode
    /// also has Stacked and Overlapped.
    /// </summary>
    public enum GraphSeriesArrangeMode { Clustered, Stacked100 }

    public class GraphGroup
    {
        public string Name { get; set; }
        public List<Grouping> Groupings { get; } = new List<Grouping>();
        public List<Sorting> Sortings { get; } = new List<Sorting>();
    }

    public abstract class Scale
    {
        public int SpacingSlotCount { get; set; } = 1;
    }
    public class CategoryScale : Scale { }
    public class NumericalScale : Scale
    {
        public double? Minimum { get; set; }
        public double MinorStep { get; set; }
    }

    public class GraphAxis
    {
        public string Name { get; set; }
        public Scale Scale { get; set; }
        public Style Style { get; } = new Style();
        public string Title { get; set; }
    }

    public abstract class GraphCoordinateSystem
    {
        public string Name { get; set; }
    }
    public class CartesianCoordinateSystem : GraphCoordinateSystem
    {
        public GraphAxis XAxis { get; set; }
        public GraphAxis YAxis { get; set; }
    }
    public class PolarCoordinateSystem : GraphCoordinateSystem
    {
        public GraphAxis RadialAxis { get; set; }
        public GraphAxis AngularAxis { get; set; }
    }

    public class LegendItem
    {
        public string Value { get; set; }
        public Style Style { get; } = new Style();
    }

    public class Legend
    {
        public Style Style { get; } = new Style();
    }

    public abstract class GraphSeries
    {
        public GraphGroup CategoryGroup { get; set; }
        public GraphGroup SeriesGroup { get; set; }
        public GraphCoordinateSystem CoordinateSystem { get; set; }
        public LegendItem LegendItem { get; } = new LegendItem();
        public ColorPalette ColorPalette { get; set; }
        public string DataPointLabel { get; set; }
        public Unit DataPointLabelOffset { get; set; }
    }

    public class BarSeries : GraphSeries
    {
        /// <summary>Value expressions: X for horizontal bars and polar slices, Y for vertical bars.</summary>
        public string X { get; set; }
        public string Y { get; set; }
        public GraphSeriesArrangeMode ArrangeMode { get; set; }
    }

    public class Graph : ReportItem
    {
        public object DataSource { get; set; }
        public string NoDataMessage { get; set; }
        public Legend Legend { get; } = new Legend();
        public Style PlotAreaStyle { get; } = new Style();
        public List<GraphGroup> CategoryGroups { get; } = new List<GraphGroup>();
        public List<GraphGroup> SeriesGroups { get; } = new List<GraphGroup>();
        public List<GraphCoordinateSystem> CoordinateSystems { get; } = new List<GraphCoordinateSystem>();
        public List<GraphSeries> Series { get; } = new List<GraphSeries>();
    }
}
