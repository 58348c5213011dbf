/*
 * Checks grid extensions: moving rows and making them current with and without paging, sorting a
 * text column by number, deciding when a cell click is to be ignored, and working out page size
 * and the page of a line. Grid builds a one-column grid without the new-row line and tags each row
 * with its 1-based position, so moves can be traced through the tags.
 */
using System.ComponentModel;
using System.Linq;
using Gizmox.WebGUI.Forms;
using MilaLia.Gizmox.Extensions;
using Xunit;

namespace MilaLia.Gizmox.Tests
{
    public class DataGridsTests
    {
        private static DataGridView Grid(params string[] values)
        {
            // Without the add-row line, row counts equal the number of values. The height of 300
            // and header height of 25 are what CalculatePageSize works from.
            var grid = new DataGridView { AllowUserToAddRows = false, Height = 300, ColumnHeadersHeight = 25 };
            grid.Columns.Add(new DataGridViewTextBoxColumn { Name = "Value" });
            for (var i = 0; i < values.Length; i++)
            {
                grid.Rows.Add(values[i]);
                // Tags 1, 2, 3 record the original order.
                grid.LastRow().Tag = i + 1;
            }
            return grid;
        }

        private static string[] Values(DataGridView grid) =>
            grid.Rows.Cast<DataGridViewRow>().Select(r => (string)r.Cells[0].Value).ToArray();

        [Fact]
        public void MoveRowAndSelectMovesTheRowAndMakesItCurrent()
        {
            var grid = Grid("a", "b", "c");
            using (new Screen(grid))
            {
                // Row 0 moved to index 2 lands last, and each tag moves with its row.
                grid.MoveRowAndSelect(0, 2);
                Assert.Equal(new[] { "b", "c", "a" }, Values(grid));
                Assert.Equal(new[] { 2, 3, 1 }, grid.Rows.GetTags<int>());
                Assert.Equal(2, grid.CurrentRow.Index);
                Assert.True(grid.Rows[2].Selected);

                // Moving back with paging restores the order, and the current page reads 1
                // afterward.
                grid.MoveRowAndSelectWithPagging(2, 0);
                Assert.Equal(new[] { "a", "b", "c" }, Values(grid));
                Assert.Equal(1, grid.CurrentPage);
            }
        }

        [Fact]
        public void SortIntegerColumnSortsByNumberAndOnlyThatOnce()
        {
            var grid = Grid("10", "9", "100");
            var column = (DataGridViewColumn)grid.Columns[0];
            using (new Screen(grid))
            {
                // As text these values would sort 10, 100, 9. The integer sort orders them by
                // number.
                grid.SortIntegerColumn(column, ListSortDirection.Ascending);
                Assert.Equal(new[] { "9", "10", "100" }, Values(grid));
                grid.SortIntegerColumn(column, ListSortDirection.Descending);
                Assert.Equal(new[] { "100", "10", "9" }, Values(grid));
                // A later plain sort compares text again.
                grid.Sort(grid.Columns[0], ListSortDirection.Ascending);
                Assert.Equal(new[] { "10", "100", "9" }, Values(grid));
            }
        }

        [Fact]
        public void SkipCellClickSkipsHeadersEmptyGridsAndGridsWithoutCurrentRow()
        {
            var grid = Grid("a", "b");
            using (new Screen(grid))
            {
                grid.SelectAndSetCurrentRow(1);
                Assert.Equal(1, grid.CurrentRow.Index);
                // A click on an existing row while a current row exists is handled.
                Assert.False(grid.SkipCellClick(new DataGridViewCellEventArgs(0, 1)));
                // Row index -1 is the header, and row 2 is past the last row.
                Assert.True(grid.SkipCellClick(new DataGridViewCellEventArgs(0, -1)));
                Assert.True(grid.SkipCellClick(new DataGridViewCellEventArgs(0, 2)));
                grid.CurrentCell = null;
                // With no current cell there is no current row, so the click is skipped.
                Assert.True(grid.SkipCellClick(new DataGridViewCellEventArgs(0, 0)));
                grid.Clear();
                Assert.False(grid.HasRows());
                Assert.True(grid.SkipCellClick(new DataGridViewCellEventArgs(0, 0)));
                // Selecting a row in an empty grid must not throw.
                grid.SelectAndSetCurrentRow(0);
            }
        }

        [Fact]
        public void CalculatePageSizeCountsTheRowsThatFitBelowTheHeader()
        {
            var grid = Grid(Enumerable.Range(0, 20).Select(i => i.ToString()).ToArray());
            grid.RowTemplate.Height = 25;
            foreach (DataGridViewRow row in grid.Rows) row.Height = 25;
            // With 20 rows of 25 in a 300-high grid under a 25-high header, the page holds 9 rows.
            // An empty grid gives 0.
            grid.CalculatePageSize();
            Assert.Equal(9, grid.ItemsPerPage);

            grid.Clear();
            grid.CalculatePageSize();
            Assert.Equal(0, grid.ItemsPerPage);
        }

        [Fact]
        public void SetPageToLineGoesToTheLinesPageOnlyWithInternalPaging()
        {
            var grid = Grid("a");
            grid.ItemsPerPage = 10;
            // Without internal paging the page stays 0.
            grid.SetPageToLine(25);
            Assert.Equal(0, grid.CurrentPage);
            grid.UseInternalPaging = true;
            grid.SetPageToLine(25);
            Assert.Equal(3, grid.CurrentPage);
        }
    }
}
