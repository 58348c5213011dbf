// Stand-in for Telerik.Reporting.Drawing (Telerik Reporting): units, positions, sizes, margins,
// styles, style sheets, conditional formatting rules and colour palettes, kept as set.
using System;
using System.Collections.Generic;
using System.Drawing;

namespace Telerik.Reporting.Drawing
{
    public enum UnitType { Pixel, Point, Pica, Inch, Mm, Cm }
    public enum HorizontalAlign { Left, Center, Right, Justify }
    public enum VerticalAlign { Top, Middle, Bottom }
    public enum BorderType { None, Solid, Dashed, Dotted, Double }
    public enum ImageSizeMode { AutoSize, Center, Normal, ScaleProportional, Stretch }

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

        // Points per unit (1 inch = 72 pt = 96 px = 6 pica = 2.54 cm).
        private static double PointsPer(UnitType t)
        {
            switch (t)
            {
                case UnitType.Pixel: return 72.0 / 96.0;
                case UnitType.Point: return 1;
                case UnitType.Pica: return 12;
                case UnitType.Inch: return 72;
                case UnitType.Mm: return 72 / 25.4;
                default: return 72 / 2.54;
            }
        }

        public Unit To(UnitType type) => new Unit(Value * PointsPer(Type) / PointsPer(type), type);

        public static Unit operator +(Unit a, Unit b) => new Unit(a.Value + b.To(a.Type).Value, a.Type);
        public static Unit operator -(Unit a, Unit b) => new Unit(a.Value - b.To(a.Type).Value, a.Type);

        public override string ToString()
        {
            string suffix = Type == UnitType.Pixel ? "px" : Type == UnitType.Point ? "pt" : Type.ToString().ToLowerInvariant();
            return Value.ToString("0.###", System.Globalization.CultureInfo.InvariantCulture) + suffix;
        }
    }

    public struct PointU
    {
        public Unit X { get; }
        public Unit Y { get; }
        public PointU(Unit x, Unit y) { X = x; Y = y; }
    }

    public struct SizeU
    {
        public Unit Width { get; set; }
        public Unit Height { get; set; }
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

    /// <summary>A value for each side of a box; a side that was never set gives Default.</summary>
    public class Sides<T> where T : struct
    {
        private readonly T?[] sides = new T?[4];
        private T? value;
        public T Default { get => value ?? default(T); set => this.value = value; }
        public T Left { get => sides[0] ?? Default; set => sides[0] = value; }
        public T Right { get => sides[1] ?? Default; set => sides[1] = value; }
        public T Top { get => sides[2] ?? Default; set => sides[2] = value; }
        public T Bottom { get => sides[3] ?? Default; set => sides[3] = value; }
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

    public interface ISelector
    {
        bool Selects(object item);
    }

    public class TypeSelector : ISelector
    {
        public Type Type { get; }
        public TypeSelector(Type type) { Type = type; }
        public bool Selects(object item) => item != null && Type.IsInstanceOfType(item);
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
        public List<Color> Colors { get; } = new List<Color>();
        public void AddColors(params Color[] colors) => Colors.AddRange(colors);
    }
}
