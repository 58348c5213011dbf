/*
 * Checks that EscapeToHTML turns each line break into a br tag and leaves existing HTML tags as
 * they are.
 */
using System;
using Xunit;

namespace PAAServices.Tests
{
    public class EmailTests
    {
        [Fact]
        public void AMailBodyTurnsLineBreaksIntoHtmlBreaksAndKeepsItsMarkup()
        {
            var corpo = "Motivo:" + Environment.NewLine + Environment.NewLine + "<b>datas</b>";

            Assert.Equal("Motivo:<br /><br /><b>datas</b>", corpo.EscapeToHTML());
        }
    }
}
