// Stand-in for the report items of Telerik Reporting: the report, its sections, groups, text boxes,
// picture boxes and panels. Each keeps what is set; nothing is laid out or rendered.
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Drawing.Printing;
using Telerik.Reporting.Drawing;

namespace Telerik.Reporting
{
    /// <summary>
    /// Only three docking styles exist in this stub, while Telerik Reporting's DockingStyle also
    /// has Bottom, Left and Right.
    /// </summary>
    public enum DockingStyle { None, Top, Fill }
    public enum PageBreak { None, BeforeAndAfter, Both }

    public class ReportItemCollection : Collection<ReportItemBase>
    {
        public void AddRange(IEnumerable<ReportItemBase> items) { foreach (var i in items) Add(i); }
    }

    public abstract class ReportItemBase
    {
        public string Name { get; set; }
        public ReportItemCollection Items { get; } = new ReportItemCollection();
        public Style Style { get; } = new Style();
        /// <summary>Same as Style.Visible.</summary>
        public bool Visible { get => Style.Visible; set => Style.Visible = value; }
        public List<FormattingRule> ConditionalFormatting { get; } = new List<FormattingRule>();
        public List<Binding> Bindings { get; } = new List<Binding>();
    }

    public abstract class ReportItem : ReportItemBase
    {
        public PointU Location { get; set; }
        public SizeU Size { get; set; }
        public Unit Width { get => Size.Width; set => Size = new SizeU(value, Size.Height); }
        public DockingStyle Docking { get; set; }
        public bool KeepTogether { get; set; } = true;
        public string StyleName { get; set; }
    }

    public abstract class TextItemBase : ReportItem
    {
        public string Value { get; set; } = "";
        public bool CanGrow { get; set; } = true;
        public bool Multiline { get; set; }
        public string Format { get; set; }
    }

    public class TextBox : TextItemBase { }
    public class HtmlTextBox : TextItemBase { }

    public class PictureBox : ReportItem
    {
        /// <summary>An image, the bytes of one, or an expression.</summary>
        public object Value { get; set; }
        public ImageSizeMode Sizing { get; set; }
    }

    public class Panel : ReportItem { }

    public abstract class ReportSectionBase : ReportItemBase
    {
        public Unit Height { get; set; }
        public bool KeepTogether { get; set; } = true;
        public PageBreak PageBreak { get; set; }
    }

    public class DetailSection : ReportSectionBase { }
    public class ReportHeaderSection : ReportSectionBase { }
    public class ReportFooterSection : ReportSectionBase { }
    public class PageHeaderSection : ReportSectionBase
    {
        public bool PrintOnFirstPage { get; set; } = true;
    }
    public class PageFooterSection : ReportSectionBase { }
    public class GroupHeaderSection : ReportSectionBase
    {
        public bool PrintOnEveryPage { get; set; }
    }
    public class GroupFooterSection : ReportSectionBase { }

    public class Group
    {
        public string Name { get; set; }
        public GroupHeaderSection GroupHeader { get; set; }
        public GroupFooterSection GroupFooter { get; set; }
        public List<Grouping> Groupings { get; } = new List<Grouping>();
    }

    public class GroupCollection : Collection<Group>
    {
        public void AddRange(IEnumerable<Group> groups) { foreach (var g in groups) Add(g); }
    }

    public class StyleSheet : List<StyleRule> { }

    public class PageSettings
    {
        public bool Landscape { get; set; }
        public MarginsU Margins { get; set; }
        public PaperKind PaperKind { get; set; }
    }

    public class Report : ReportItemBase, ISupportInitialize, IReportDocument, System.IDisposable
    {
        /// <summary>A report holds no resources here.</summary>
        public void Dispose() { }

        /// <summary>A report prints itself alone.</summary>
        public ReportCollection Reports => new ReportCollection { this };

        /// <summary>The data the report binds to: an object, a list, a DataTable or an ObjectDataSource.</summary>
        public object DataSource { get; set; }
        public GroupCollection Groups { get; } = new GroupCollection();
        public PageSettings PageSettings { get; } = new PageSettings();
        public StyleSheet StyleSheet { get; } = new StyleSheet();
        public Unit Width { get; set; }
        public void BeginInit() { }
        public void EndInit() { }
    }
}
