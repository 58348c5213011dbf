/*
 * Checks shared helpers of the core library, each test on its own values. The helpers covered are
 * licence checking, which refuses every input, a progress reporter that clamps its value and
 * forwards each report to a callback, IPv4 range tests, a mean, a serialize and deserialize round
 * trip, embedded text resources and proportional image resizing.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Linq;
using System.Resources;
using MilaLia.Core.Extensions;
using MilaLia.Core.Extensions.Statistical;
using MilaLia.Core.Shared;
using Xunit;

// Two classes here draw with System.Drawing; Mono's libgdiplus is not safe to use from parallel
// test classes, so the tests run one at a time.
[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace MilaLia.Core.Tests
{
    public class SharedTests
    {
        [Fact]
        public void LicenseWeb_RefusesEveryLicence()
        {
            // An empty licence and a non-empty but invalid one both end as Unlicensed. A null
            // licence text still constructs and reports version 0.
            Assert.Equal(LicenseWeb.State.Unlicensed, new LicenseWeb("").LicenseState);
            Assert.Equal(LicenseWeb.State.Unlicensed, new LicenseWeb("bm90IGEgbGljZW5jZQ==").LicenseState);
            Assert.Equal(0, new LicenseWeb(null).Version);
            Assert.Empty(LicenseWeb.ServiceUrls());                             // none configured here
        }

        [Fact]
        public void ProgressReporter_KeepsTheValueInItsRangeAndTheLastTexts()
        {
            var seen = new List<string>();
            // The callback records the value and status of each report, so the list shows both
            // when the reporter calls it and what it passes.
            var bar = new ProgressReporter { OnReportProgress = p => seen.Add(p.Value + " " + p.Status) };
            // SetMinMax itself reports once. The first entry, "1 " with an empty status, shows the
            // value moved up to the new minimum.
            bar.SetMinMax(1, 4);
            bar.ReportProgress(2, "Abriu a ligação", "A comunicar");
            // A report with only a value keeps the previous status and message. The value 9 is
            // above the maximum and comes through as 4.
            bar.ReportProgress(9);
            Assert.Equal(4, bar.Value);                                          // kept within 1..4
            Assert.Equal("Abriu a ligação", bar.Message);
            Assert.Equal(new[] { "1 ", "2 A comunicar", "4 A comunicar" }, seen);
            // A minimum above the maximum is rejected rather than swapped.
            Assert.Throws<ArgumentException>(() => bar.SetMinMaxProgressBar(5, 1));
            // With no callback set, reporting does nothing visible and must not throw.
            new ProgressReporter().ReportProgress(50, "no one listens");
        }

        [Theory]
        [InlineData("10.0.0.5", "10.0.0.1", "10.0.0.20", true)]
        [InlineData("10.0.0.20", "10.0.0.1", "10.0.0.20", true)]
        [InlineData("10.0.1.5", "10.0.0.1", "10.0.0.20", false)]
        [InlineData("::1", "10.0.0.1", "10.0.0.20", false)]
        [InlineData("escola", "10.0.0.1", "10.0.0.20", false)]
        public void IpAddressIsInRange(string ip, string start, string end, bool inside)
        {
            // Both ends of the range count as inside. An IPv6 address or text that is no address
            // gives false, not an exception.
            Assert.Equal(inside, IpAdresses.IpAddressIsInRange(ip, start, end));
        }

        [Fact]
        public void Mean_IsZeroForNoValues()
        {
            // (10 + 15) / 2 = 12.5 for an int list. An empty array gives 0 rather than a division
            // error.
            Assert.Equal(12.5, Average.Mean(new List<int> { 10, 15 }));
            Assert.Equal(0, Average.Mean(new double[0]));
        }

        [Fact]
        public void WcfSerialization_RoundTrips()
        {
            var dt = new DataTable();
            dt.Columns.Add("Nome", typeof(string));
            dt.Rows.Add("Ana");
            // The table goes through serialization and back, and the copy keeps its column and row
            // value.
            var back = dt.Serialize().Deserialize<DataTable>();
            Assert.Equal("Ana", back.Rows[0]["Nome"]);
            Assert.Equal("", dt.TableName);                                     // the caller's table is left as it was

            var d = new Dictionary<string, string> { { "a", "1" } };
            // A generic dictionary round trips through the static form of the same calls.
            Assert.Equal("1", WcfSerialization.Deserialize<Dictionary<string, string>>(WcfSerialization.Serialize(d))["a"]);
        }

        [Fact]
        public void LoadEmbeddedText_ReadsTheCallersResource()
        {
            // The text comes back exactly as stored, trailing newline included. The second call
            // shows that the resource name is matched without regard to case.
            Assert.Equal("select 1 -- Q_Teste\n", "Q_Teste.sql".LoadEmbeddedText());
            Assert.Equal("select 1 -- Q_Teste\n", EmbeddedResourceLoader.LoadEmbeddedText("q_teste.SQL"));
            // A name that matches no resource throws instead of returning null or empty text.
            Assert.Throws<MissingManifestResourceException>(() => EmbeddedResourceLoader.LoadEmbeddedText("Nao_Existe.sql"));
        }

        [Fact]
        public void ResizeAs_KeepsTheProportionOfAMissingSide()
        {
            using (var bmp = new Bitmap(400, 200))
            {
                // A width of 200 with height 0 scales the 400 by 200 bitmap by 0.5, so the height
                // becomes 100. The JPEG bytes are read back to check this.
                using (var half = Image.FromStream(new MemoryStream(bmp.ResizeAs(ImageFormat.Jpeg, 200, 0))))
                    Assert.Equal(new Size(200, 100), half.Size);
                // Only the height is given: 50 / 200 = 0.25, so the width is 400 × 0.25 = 100.
                using (var tall = bmp.ResizeAs(height: 50).ToImage())
                {
                    Assert.Equal(new Size(100, 50), tall.Size);
                    Assert.Equal(ImageFormat.Png.Guid, tall.RawFormat.Guid);    // a bitmap in memory has no format of its own
                }
                // With both sides 0 the image keeps its own size.
                using (var same = bmp.ResizeAs(0, 0).ToImage())
                    Assert.Equal(new Size(400, 200), same.Size);
            }
        }
    }
}
