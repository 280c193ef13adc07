// Jobs R3, R4, R6 (the receive chain): Form1 and webthread against the stand-ins in stubs/ (arecord,
// k9an-wsprd around Debian's wsprd, the spot database site on 127.0.0.1), and the parse rules.
using System;
using System.Data;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Net;
using System.Threading;
using System.Windows.Forms;
using NUnit.Framework;
using wsprlinux;

namespace wsprlinux.Tests
{
    // Every fixture's Form1 starts the web thread at once: point it at this machine before any runs.
    [SetUpFixture]
    public class SpotSiteOnThisMachine
    {
        /// <summary>
        /// Writing through the settings indexer changes the value the program reads in this run,
        /// and nothing here saves it.
        /// </summary>
        [OneTimeSetUp]
        public void Point() { Properties.Settings.Default["SpotSite"] = ReceiveChainTests.Site; }
    }

    [TestFixture]
    public class ReceiveChainTests
    {
        /// <summary>
        /// The port here must match the 18473 passed to spotsite in StartSite, or every Page call
        /// returns null.
        /// </summary>
        internal const string Site = "http://127.0.0.1:18473";
        /// <summary>
        /// Five levels up from the test output folder is the folder that holds stubs/, which
        /// StartSite and the R4 test build paths from.
        /// </summary>
        static readonly string Root = Path.GetFullPath(Path.Combine(TestContext.CurrentContext.TestDirectory, "../../../../.."));
        Process site;
        string seed, dir, olddir;

        [OneTimeSetUp]
        public void StartSite()
        {
            // Spots held by the site: minutes ago, call, MHz, snr, drift, grid, dBm, reporter, its grid.
            seed = Path.GetTempFileName();
            // The six seed lines carry two spots from each of the two reporters the R6 test
            // follows, and one spot with each of them as transmitter.
            File.WriteAllLines(seed, new[] {
                "10 K1ABC 14.097040 -15 0 FN42 37 DL1ABC JO62",
                "10 K1ABC 14.097041 -12 0 FN42 37 DL0FRD JO62",
                "20 G4XYZ 14.097125 -20 0 IO91 33 DL1ABC JO62",
                "30 VK2DEF 14.097170 -22 0 QF56 30 DL0FRD JO62",
                "10 DL1ABC 14.097100 -18 0 JO62 37 G4XYZ IO91",
                "12 DL0FRD 14.097090 -9 0 JO62 30 K1ABC FN42" });
            // spotsite gets the port, the seed file and a store file path; StopSite deletes the
            // store beside the seed.
            site = Process.Start(new ProcessStartInfo("mono", Root + "/stubs/spotsite/bin/Debug/net48/spotsite.exe 18473 "
                + seed + " " + seed + ".store") { UseShellExecute = false });
            // Polls for at most 50 × 200 ms = 10 s and stops at the first page that loads. If the
            // site never answers, the tests still run and fail on their own asserts.
            for (int i = 0; i < 50 && Page("findcall=X") == null; i++) Thread.Sleep(200);
        }

        [OneTimeTearDown]
        public void StopSite()
        {
            site.Kill();
            File.Delete(seed);
            File.Delete(seed + ".store");
        }

        /// <summary>
        /// Every query shares the fixed prefix mode=html, band=all and limit=50. A WebException
        /// becomes null, so callers can poll without try blocks.
        /// </summary>
        static string Page(string query)
        {
            try { return new WebClient().DownloadString(Site + "/olddb?mode=html&band=all&limit=50&" + query); }
            catch (WebException) { return null; }
        }

        [SetUp]
        public void SetUp()
        {
            olddir = Environment.CurrentDirectory;
            dir = Priv.NewDir();
            // The info fields are static and outlive a test, so each test starts with all seven
            // cleared to empty strings.
            info.callsign = info.qthloc = info.qrg = info.band = info.mycall = info.friendcallsign = info.spotband = "";
            Directory.CreateDirectory(dir);
            // The process folder and info.cwd both point at the fresh folder, so files the program
            // writes land where the test reads them and TearDown removes them.
            Environment.CurrentDirectory = info.cwd = dir;
        }

        [TearDown]
        public void TearDown()
        {
            Environment.CurrentDirectory = olddir;
            Directory.Delete(dir, true);
        }

        /// <summary>
        /// Runs the closing handler as the window would, with null sender and args, before Dispose.
        /// </summary>
        static void Close(Form1 form)
        {
            Priv.Call(form, "Form1_FormClosing_1", null, null);
            form.Dispose();
        }

        /// <summary>
        /// Calls the timer handler directly, so each test decides exactly when one tick happens.
        /// </summary>
        static void Tick(Form1 form)
        {
            Priv.Call(form, "timer1_Tick", null, EventArgs.Empty);
        }

        /// <summary>
        /// Writes 12001 16-bit samples high byte first, 24002 bytes in all, to wav/dline.out. Only
        /// the low 16 bits of value(i) are kept.
        /// </summary>
        static void Line(string dir, Func<int, int> value)
        {
            var b = new byte[24002];
            for (int i = 0; i < 12001; i++) { b[2 * i] = (byte)(value(i) >> 8); b[2 * i + 1] = (byte)value(i); }
            File.WriteAllBytes(Path.Combine(dir, "wav/dline.out"), b);
        }

        [Test]
        public void R3_SpectrumFileBecomesWaterfallRowAndLevelReading()
        {
            var form = Priv.NewForm(dir);
            try
            {
                // 1200..1800 Hz at 1 px/Hz: column 320 is 1520 Hz (values 3040 and 3041)
                Line(dir, i => i == 3040 || i == 3041 ? 2400 : 500);
                File.WriteAllBytes(Path.Combine(dir, "wav/maxlevel.out"), new byte[] { 127 });
                Tick(form);
                // The tick consumes the spectrum file, so the next Line call starts a new row.
                Assert.IsFalse(File.Exists(Path.Combine(dir, "wav/dline.out")), "file taken");
                var mb = Priv.Get<Bitmap>(form, "mb");
                // The peak column must have the full-level colour, and a column ten pixels to the
                // right must have the 500-level background colour.
                Assert.AreEqual(Color.FromArgb(255, 63, 0).ToArgb(), mb.GetPixel(320, 50).ToArgb());
                Assert.AreEqual(Color.FromArgb(102, 25, 0).ToArgb(), mb.GetPixel(330, 50).ToArgb());
                // one reading of 100 % averaged over four: 25 % of the bar's 162
                Assert.AreEqual(40, Priv.Get<ToolStripProgressBar>(form, "ts_progbar_wsprtx").Value);

                // X-average 3: a flat stretch keeps its level, the peak spreads evenly to both sides
                Priv.Get<ComboBox>(form, "cb_average").Text = "3";
                Line(dir, i => i == 3040 || i == 3041 ? 2400 : 500);
                Tick(form);
                Assert.AreEqual(Color.FromArgb(102, 25, 0).ToArgb(), mb.GetPixel(330, 50).ToArgb());
                // Columns 319 and 321 sit one pixel either side of the peak at 320, so equal
                // colours show an even spread.
                Assert.AreEqual(mb.GetPixel(319, 50), mb.GetPixel(321, 50));

                // the separator line of a new period reloads the spot list
                File.WriteAllText(Path.Combine(dir, "ALL_WSPR.TXT"), "261218 1054   6 -15  0.2  14.097125  G4XYZ IO91 33  0     1    0\n");
                // Every sample at 10000 makes the row that the comment above calls the separator
                // line.
                Line(dir, i => 10000);
                Tick(form);
                Assert.AreEqual(1, Priv.Get<kmBindingList<string>>(form, "liste").Count);
            }
            finally { Close(form); }
        }

        [Test]
        public void R4_RecordingIsDecodedIntoSpotFilesAndUploadedToSite()
        {
            // ln -s with a folder as target makes links named after each file inside the working
            // folder, where the form runs its helpers.
            foreach (string p in new[] { "k9an-wsprd/k9an-wsprd", "fft/fft" })
                Process.Start("ln", "-s " + Root + "/stubs/" + p + " " + dir).WaitForExit();
            // Putting stubs/arecord first on PATH makes the recorder that startRecord launches
            // resolve to the program there.
            Environment.SetEnvironmentVariable("PATH", Root + "/stubs/arecord:" + Environment.GetEnvironmentVariable("PATH"));
            Environment.SetEnvironmentVariable("ARECORD_NOWAIT", "1");
            var form = Priv.NewForm(dir);
            try
            {
                info.callsign = "DL4RRR";
                info.qthloc = "JO62QM";
                Priv.Get<CheckBox>(form, "cb_upload").Checked = true;
                // Starting the recording four minutes back puts it in an earlier period than the
                // empty file created below for the current minute.
                DateTime t = DateTime.UtcNow.AddMinutes(-4);
                Priv.Call(form, "startRecord", t);
                Priv.Get<Process>(form, "proc_arecord").WaitForExit();
                // The empty wav named for the current minute must not add spots: only the three
                // spots of the earlier recording are expected.
                File.Create(Path.Combine(dir, "wav/wspr_" + DateTime.UtcNow.ToString("yyMMdd_HHmm") + ".wav")).Dispose(); // still recording

                Priv.Call(form, "decodeWavFile");
                string sum = Path.Combine(dir, "wsprdsum.out");
                // Waits at most 300 × 100 ms = 30 s, while a decoder still runs or the upload
                // summary file still exists.
                for (int i = 0; i < 300 && (Priv.Get<int>(form, "decoderrunning") > 0 || File.Exists(sum)); i++) Thread.Sleep(100);

                // Spot lines are expected to carry the start time plus one second, as yyMMdd HHmm:
                // a start at 10:47:59 gives 1048.
                string stamp = t.AddSeconds(1).ToString("yyMMdd HHmm");
                string[] spots = File.ReadAllLines(Path.Combine(dir, "ALL_WSPR.TXT"));
                Assert.AreEqual(3, spots.Length);
                Assert.IsTrue(spots.All(s => s.StartsWith(stamp)));
                StringAssert.Contains("14.097040  K1ABC FN42 37", spots[0]);
                // The spot file and the decoder output must hold the same lines in the same order.
                CollectionAssert.AreEqual(spots, File.ReadAllLines(Path.Combine(dir, "wsprd.out")));
                // The summary file being gone is what marks the upload as done.
                Assert.IsFalse(File.Exists(sum), "upload done");
                // The uploaded spots must appear on the site under the reporter call and locator
                // set at the start of this test.
                string page = Page("findreporter=DL4RRR");
                StringAssert.Contains("&nbsp;K1ABC&nbsp;", page);
                StringAssert.Contains("&nbsp;JO62QM&nbsp;", page);
            }
            finally
            {
                Environment.SetEnvironmentVariable("ARECORD_NOWAIT", null);
                Close(form);
            }
        }

        [Test]
        public void R6_PollOfSiteStoresSpotsAndBuildsRxTxListsAndCounts()
        {
            // My call and the friend's call both act as reporter and transmitter in the seed, and
            // spotband ALL adds no frequency limit.
            info.mycall = "DL1ABC";
            info.friendcallsign = "DL0FRD";
            info.spotband = "ALL";
            var web = new webthread();
            // The band is set after the thread is built, then the loop waits at most 200 × 100 ms
            // = 20 s for newdata.
            info.band = "20";
            for (int i = 0; i < 200 && !web.newdata; i++) Thread.Sleep(100);
            // The thread is stopped before the database and the lists are read.
            web.Stop();

            var sql = new MYSQL();
            sql.open();
            // The cutoff uses the same ten-second units as datum. All six seed spots are 10 to 30
            // minutes old, so all six fall after a cutoff six hours back.
            long cutoff = DateTime.UtcNow.AddHours(-6).Ticks / 100000000;
            Assert.AreEqual(6, sql.read("select * from spots where datetime > " + cutoff).Rows.Count);
            sql.close();

            // RX: K1ABC heard by both at one time (the friend stronger), G4XYZ by me only, VK2DEF by the friend
            string[] rx = web.getRXListData();
            // Two reports of one call at one time share a single entry with both snr values. The
            // expected first letters of the three entries are U, M, U.
            CollectionAssert.AreEqual(new[] { 'U', 'M', 'U' }, rx.Select(s => s[0]));
            StringAssert.Contains("K1ABC       -15   14.097040", rx[0]);
            StringAssert.Contains("K1ABC       -12   14.097041", rx[0]);
            StringAssert.Contains("VK2DEF", rx[2]);
            // Counted from the seed: as reporter, my call heard two different calls once each, and
            // so did the friend's call.
            Assert.AreEqual(new[] { 2, 2, 2, 2 }, new[] { web.myRXspots, web.myRXcallsNum, web.urRXspots, web.urRXcallsNum });
            // The locators are those of the calls my call heard, in any order.
            CollectionAssert.AreEquivalent(new[] { "FN42", "IO91" }, web.myRXqthlocs);

            // TX: my signal heard by G4XYZ, the friend's by K1ABC
            string[] tx = web.getTXListData();
            // Only two seed lines have my call or the friend's call as transmitter, one each.
            Assert.AreEqual(2, tx.Length);
            StringAssert.StartsWith("M", tx[0]);
            StringAssert.Contains("G4XYZ", tx[0]);
            StringAssert.Contains("K1ABC", tx[1]);
            Assert.AreEqual(new[] { 1, 1, 1, 1 }, new[] { web.myTXspots, web.myTXcallsNum, web.urTXspots, web.urTXcallsNum });
        }

        [Test]
        public void CallListEntry_ReadsCellsByPositionAndRefusesShortRows()
        {
            // Cells are split on semicolons and stripped of quotes. Calls come out upper case, and
            // 14.097040 MHz becomes 14097040 Hz. The distance 6056 is the eleventh cell, and the
            // eighth cell is not among the checked fields.
            var e = new CallListEntry("\"2026-12-18 10:56\";\"k1abc\";\"14.097040\";\"-13\";\"0\";\"FN42\";\"37\";\"5.012\";\"dl1abc\";\"JO62QM\";\"6056\";\"3763\";");
            Assert.AreEqual(new DateTime(2026, 12, 18, 10, 56, 0).Ticks / 100000000, e.itime);
            Assert.AreEqual(new object[] { "K1ABC", 14097040, -13, "FN42", 37, "DL1ABC", "JO62QM", 6056 },
                new object[] { e.call, e.qrgHz, e.snr, e.qthloc, e.dBm, e.reporter, e.rptr_qthloc, e.distance });
            // A row with too few cells throws IndexOutOfRangeException rather than being padded.
            Assert.Throws<IndexOutOfRangeException>(() => new CallListEntry("\"2026-12-18 10:56\";\"K1ABC\";\"14.097040\";"));
        }

        [Test]
        public void SpotBandFilter_MatchesLongestBandNameFirst()
        {
            var web = new webthread();
            try
            {
                // makeSpotFreq is private and takes no arguments; it reads info.spotband, so each
                // call sets that field first.
                Func<string, string> freq = b => { info.spotband = b; return (string)typeof(webthread).GetMethod("makeSpotFreq",
                    System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance).Invoke(web, null); };
                Assert.AreEqual(" ", freq("ALL"));
                Assert.AreEqual(" AND qrg>12000000 AND qrg<15000000 ", freq("20m"));
                // 2200m must give 100 to 200 kHz and not be taken as 2m because it ends the same
                // way.
                Assert.AreEqual(" AND qrg>100000 AND qrg<200000 ", freq("2200m"));
                Assert.AreEqual(" AND qrg>140000000 AND qrg<150000000 ", freq("2m"));
                // Leading spaces and frequency text after the band name still pick the 23 cm
                // range.
                Assert.AreEqual(" AND qrg>1000000000 AND qrg<1800000000 ", freq(" 23cm 1296.500 MHz"));
            }
            finally { web.Stop(); }
        }

        [Test]
        public void PageWithoutSpotTable_StoresNothing()
        {
            var web = new webthread();
            // The thread is stopped at once, so only the direct call below touches the database.
            web.Stop();
            var poll = typeof(webthread).GetMethod("pollWspr", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance,
                null, new[] { typeof(string), typeof(int), typeof(string) }, null);
            // pollWspr takes the call, the row limit and the page address. The 25 matches limit=25
            // in the address, and the site holds no spot for that call, so the page has no spot
            // table and the call returns false.
            Assert.IsFalse((bool)poll.Invoke(web, new object[] { "N0CALL", 25, Site + "/olddb?mode=html&band=all&limit=25&findcall=N0CALL" }));
            var sql = new MYSQL();
            sql.open();
            Assert.AreEqual(0, sql.read("select * from spots").Rows.Count);
            sql.close();
        }
    }
}
