/*
 * Checks control extensions of the web forms library: moving list view items, saving column
 * widths, hiding and showing a photo, finding and disposing child controls, and the text returned
 * when no caller address can be reached.
 */
using System.Linq;
using Gizmox.WebGUI.Forms;
using MilaLia.Gizmox.Extensions;
using Xunit;

namespace MilaLia.Gizmox.Tests
{
    public class ControlsTests
    {
        [Fact]
        public void ListViewMoveItemCountsTheTargetAfterRemoval()
        {
            var list = new ListView { View = System.Windows.Forms.View.Details };
            list.Columns.Add("Nome", 120);
            list.Columns.Add("Sala", 60);
            list.AddItem("a", "1");
            list.AddItem("b", "2");
            list.AddItem("c", "3");
            // The item is removed before it is inserted, so target 2 counts in the shortened list
            // and the item ends last. Its sub-items go with it.
            list.MoveItem(0, 2);
            Assert.Equal(new[] { "b", "c", "a" }, list.Items.Cast<System.Windows.Forms.ListViewItem>().Select(i => i.Text));
            Assert.Equal("1", list.Items[2].SubItems[1].Text);
            // Widths come back in column order. A list without columns gives an empty array.
            Assert.Equal(new[] { 120, 60 }, list.SaveColumnWidths());
            Assert.Empty(new ListView().SaveColumnWidths());
        }

        [Fact]
        public void FotoShowsAPhotoGivenAfterAnEmptyOne()
        {
            var foto = new MilaLia.Gizmox.XP.Foto();
            using (new Screen(foto))
            using (var png = new System.IO.MemoryStream())
            {
                var picture = Screen.Field<PictureBox>(foto, "PictFoto");
                foto.MostraFoto();
                // With no photo set, the picture box is hidden.
                Assert.False(picture.Visible);

                new System.Drawing.Bitmap(2, 2).Save(png, System.Drawing.Imaging.ImageFormat.Png);
                // A real 2 by 2 PNG becomes the photo. The next MostraFoto must show the box again
                // after it was hidden.
                foto.FotoParaControlo = new global::Gizmox.WebGUI.Common.ImageResourceHandle(png.ToArray(), "image/png");
                foto.MostraFoto();
                Assert.True(picture.Visible);
            }
        }

        [Fact]
        public void FindControlsSearchesDepthFirstFromTheParent()
        {
            var inner = new Panel { Name = "inner" };
            var b1 = new Button { Name = "b1" };
            var b2 = new Button { Name = "b2" };
            var b3 = new Button { Name = "B3" };
            inner.Controls.Add(b2);
            var outer = new Panel { Name = "outer" };
            outer.Controls.AddRange(new System.Windows.Forms.Control[] { inner, b1, b3 });

            // The parent itself is included when it matches. The search then goes depth first, so
            // inner's child b2 comes before outer's later buttons.
            Assert.Equal(new[] { outer, inner }, outer.FindControls<Panel>());
            Assert.Equal(new[] { b2, b1, b3 }, outer.FindControls<Button>());
            Assert.Same(b2, outer.FindControl<Button>());
            Assert.Same(b1, outer.FindControl<Button>("b1"));
            // Names are compared with case, so "b3" does not find the button named "B3".
            Assert.Null(outer.FindControl<Button>("b3"));
            // No match gives null rather than throwing.
            Assert.Null(outer.FindControl<Label>());
        }

        [Fact]
        public void DisposeChildrenDisposesEveryDescendantButNotTheParent()
        {
            var inner = new Panel();
            var button = new Button();
            inner.Controls.Add(button);
            var outer = new Panel();
            var label = new Label();
            outer.Controls.Add(inner);
            outer.Controls.Add(label);
            // Descendants at every depth are disposed, while the parent stays usable.
            outer.DisposeChildren();
            Assert.True(label.IsDisposed);
            Assert.True(button.IsDisposed);
            Assert.True(inner.IsDisposed);
            Assert.False(outer.IsDisposed);
        }

        [Fact]
        public void GetCallerIPNamesTheMissingLink()
        {
            // A null control gives a marker text instead of throwing.
            Assert.Equal("no_control", ((Control)null).GetCallerIP());
            // Outside a web request there is a context but no HttpContext.
            Assert.Equal("no_httpcontext", new Button().GetCallerIP());
        }
    }
}
