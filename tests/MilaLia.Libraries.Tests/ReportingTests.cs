/*
 * Checks that AsBook makes a book with the report as its first page and that AddPage appends the
 * next, so Reports lists both in that order.
 */
using MilaLia.Reporting;
using Telerik.Reporting;
using Xunit;

namespace MilaLia.Libraries.Tests
{
    public class ReportingTests
    {
        [Fact]
        public void AsBookThenAddPage_GatherTheReportsInOrder()
        {
            Report primeira = new Report(), segunda = new Report();
            var book = primeira.AsBook();
            book.AddPage(segunda);

            Assert.Equal(new[] { primeira, segunda }, book.Reports);
        }
    }
}
