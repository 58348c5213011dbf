// Stand-in for Telerik.Reporting.Drawing (Telerik Reporting): units, positions, sizes, margins,
// styles, style sheets, conditional formatting rules and colour palettes, kept as set.
using System;
using System.Collections.Generic;
using System.Drawing;

namespace Telerik.Reporting.Drawing
{
    /// <summary>
    /// Each enum here has only some of the members of its Telerik Reporting namesake: the library's
    /// UnitType also has Inch, VerticalAlign also has Bottom, and BorderType also has Dashed and
    /// Dotted.
    /// </summary>
    public enum UnitType { Pixel, Point, Mm, Cm }
    public enum HorizontalAlign { Left, Center, Right }
    public enum VerticalAlign { Top, Middle }
    public enum BorderType { None, Solid, Double }
    public enum ImageSizeMode { AutoSize, ScaleProportional, Stretch }

    /// <summary>A length with its unit; arithmetic converts the right operand to the left's unit.</summary>
    public struct Unit
    {
        public double Value { get; }
        public UnitType Type { get; }

        public Unit(double value) : this(value, UnitType.Pixel) { }
        public Unit(double value, UnitType type) { Value = value; Type = type; }

        public static Unit Cm(double value) => new Unit(value, UnitType.Cm);
        public static Unit Mm(double value) => new Unit(value, UnitType.Mm);
        public static Unit Point(double value) => new Unit(value, UnitType.Point);

        // Points per unit (1 inch = 72 pt = 96 px = 2.54 cm).
        private static double PointsPer(UnitType t)
        {
            switch (t)
            {
                case UnitType.Pixel: return 72.0 / 96.0;
                case UnitType.Point: return 1;
                case UnitType.Mm: return 72 / 25.4;
                default: return 72 / 2.54;
            }
        }

        private Unit To(UnitType type) => new Unit(Value * PointsPer(Type) / PointsPer(type), type);

        public static Unit operator +(Unit a, Unit b) => new Unit(a.Value + b.To(a.Type).Value, a.Type);
        public static Unit operator -(Unit a, Unit b) => new Unit(a.Value - b.To(a.Type).Value, a.Type);
    }

    public struct PointU
    {
        public Unit X { get; }
        public Unit Y { get; }
        public PointU(Unit x, Unit y) { X = x; Y = y; }
    }

    public struct SizeU
    {
        public Unit Width { get; }
        public Unit Height { get; }
        public SizeU(Unit width, Unit height) { Width = width; Height = height; }
    }

    public struct MarginsU
    {
        public Unit Left { get; }
        public Unit Right { get; }
        public Unit Top { get; }
        public Unit Bottom { get; }
        public MarginsU(Unit left, Unit right, Unit top, Unit bottom) { Left = left; Right = right; Top = top; Bottom = bottom; }
    }

    /// <summary>A value for each side of a box.</summary>
    public class Sides<T> where T : struct
    {
        public T Default { get; set; }
        public T Left { get; set; }
        public T Right { get; set; }
        public T Top { get; set; }
        public T Bottom { get; set; }
    }
    public class BorderColor : Sides<Color> { }
    public class BorderStyle : Sides<BorderType> { }
    public class BorderWidth : Sides<Unit> { }
    public class Padding : Sides<Unit> { }

    public class Font
    {
        public bool Bold { get; set; }
        public Unit Size { get; set; } = Unit.Point(10);
    }

    public class Style
    {
        public bool Visible { get; set; } = true;
        public Color BackgroundColor { get; set; }
        public Color Color { get; set; }
        public Color LineColor { get; set; }
        public Unit LineWidth { get; set; }
        public HorizontalAlign TextAlign { get; set; }
        public VerticalAlign VerticalAlign { get; set; }
        public Font Font { get; } = new Font();
        public BorderColor BorderColor { get; } = new BorderColor();
        public BorderStyle BorderStyle { get; } = new BorderStyle();
        public BorderWidth BorderWidth { get; } = new BorderWidth();
        public Padding Padding { get; } = new Padding();
    }

    public interface ISelector { }

    public class TypeSelector : ISelector
    {
        public Type Type { get; }
        public TypeSelector(Type type) { Type = type; }
    }

    public class StyleRule
    {
        public List<ISelector> Selectors { get; } = new List<ISelector>();
        public Style Style { get; } = new Style();
    }

    /// <summary>A style that applies to an item when every filter holds for the data (see Filter.Matches).</summary>
    public class FormattingRule
    {
        public List<Filter> Filters { get; } = new List<Filter>();
        public Style Style { get; } = new Style();
    }

    public class ColorPalette
    {
        private readonly List<Color> colors = new List<Color>();
        public void AddColors(params Color[] colors) => this.colors.AddRange(colors);
    }
}
