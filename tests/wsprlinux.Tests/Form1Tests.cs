// Jobs R1, R2, R5, R7 through Form1 (needs a display: run under xvfb-run).
using System;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using NUnit.Framework;
using wsprlinux;

namespace wsprlinux.Tests
{
    /// <summary>
    /// SetUp gives each test a new scratch folder and form. TearDown closes the form if the test
    /// didn't, restores the working folder and deletes the scratch folder.
    /// </summary>
    [TestFixture]
    public class Form1Tests
    {
        string dir, olddir;
        Form1 form;

        [SetUp]
        public void SetUp()
        {
            olddir = Environment.CurrentDirectory;
            dir = Priv.NewDir();
            // These fields are reached through the type, not an instance, so they are cleared here
            // or one test's values would carry into the next.
            info.callsign = info.qthloc = info.qrg = info.band = info.mycall = info.friendcallsign = info.spotband = "";
            form = Priv.NewForm(dir);
        }

        void CloseForm()
        {
            // What closing the window runs: stops the web helper and the maps, saves the config.
            Priv.Call(form, "Form1_FormClosing_1", null, null);
            form.Dispose();
            // Nulling the field tells TearDown the form is already closed, so it doesn't close it
            // twice.
            form = null;
        }

        [TearDown]
        public void TearDown()
        {
            if (form != null) CloseForm();
            Environment.CurrentDirectory = olddir;
            Directory.Delete(dir, true);
        }

        [Test]
        public void R1_SetupKeepsGoodCallAndLocatorAcrossRestartAndRefusesBadOnes()
        {
            TextBox call = Priv.Get<TextBox>(form, "tb_call"), loc = Priv.Get<TextBox>(form, "tb_qthloc");
            // A good value is entered before each bad one. The bad value must turn the box red and
            // leave the stored call at the last good one, in upper case.
            call.Text = "dl1abc";
            loc.Text = "JO31LK";
            call.Text = "DL1ABC!";
            loc.Text = "JO3";
            Assert.AreEqual(Color.Red, call.BackColor);
            Assert.AreEqual(Color.Red, loc.BackColor);
            Assert.AreEqual("DL1ABC", info.callsign);

            CloseForm();
            // With info cleared, the values checked after the new Form1 can only come from what
            // CloseForm saved.
            info.callsign = info.qthloc = "";
            form = new Form1();
            Assert.AreEqual("DL1ABC", info.callsign);
            Assert.AreEqual("JO31LK", info.qthloc);
            Assert.AreEqual("DL1ABC", Priv.Get<TextBox>(form, "tb_call").Text);
            Assert.AreEqual("DL1ABC JO31LK", Priv.Get<Label>(form, "lb_callsign").Text);
        }

        [Test]
        public void R2_BandEntrySetsBandQrgAndStatusLine()
        {
            ComboBox band = Priv.Get<ComboBox>(form, "comboBox1");
            // The item text, spaces included, must match the entry exactly, or IndexOf gives -1
            // and nothing is selected.
            band.SelectedIndex = band.Items.IndexOf("  40m   7.0386 MHz");
            Assert.AreEqual("40", info.band);
            Assert.AreEqual("7.0386", info.qrg);
            Assert.AreEqual("7.0386 MHz", Priv.Get<ToolStripStatusLabel>(form, "lb_info").Text);
        }

        [Test]
        public void R5_DecoderSpotFileFillsListInTimeAndCallLayout()
        {
            File.WriteAllText(Path.Combine(dir, "ALL_WSPR.TXT"),
                "261218 1050   5 -21  0.3  14.097010  G4XYZ IO91 30  0     1    0\n" +
                "261218 1052   7 -18  0.1  14.097120  DL1ABC JO31 37 -1     1    0\n" +
                "261218 1054   6 -15  0.2  14.097125  DL1ABC JO31 37  0     1    0\n");
            Priv.Call(form, "loadSpots");
            var list = Priv.Get<kmBindingList<string>>(form, "liste");
            Assert.AreEqual(3, list.Count);
            // The newest spot comes first, and the call is padded so the grid starts in a fixed
            // column.
            StringAssert.StartsWith("261218 1054 -15 14.097125 DL1ABC   JO31 37", list[0]);
            StringAssert.Contains("G4XYZ", list[2]);

            // With cb_sort checked each call appears once, DL1ABC with its 10:54 frequency. The
            // same list object is refilled, so list still points at it.
            Priv.Get<CheckBox>(form, "cb_sort").Checked = true;
            Priv.Call(form, "loadSpots");
            CollectionAssert.AreEqual(new[] { "DL1ABC     14.097125  37", "G4XYZ      14.097010  30" }, list);
        }

        [Test]
        public void R6_ComparisonListPaintsWithNoItem()
        {
            var lb = Priv.Get<ListBox>(form, "listBox3");
            using (var bm = new Bitmap(100, 20))
            using (var g = Graphics.FromImage(bm))
                Assert.DoesNotThrow(() => Priv.Call(form, "listBox3_DrawItem", lb,
                    new DrawItemEventArgs(g, lb.Font, new Rectangle(0, 0, 100, 20), -1, DrawItemState.Focus)));
        }

        [Test]
        public void R7_MapButtonMarksTheReceivedLocators()
        {
            var web = Priv.Get<webthread>(form, "getweb");
            // The fill holds info.listlock, so it can't overlap other code holding that lock on
            // the list.
            lock (info.listlock) web.myRXqthlocs.AddRange(new[] { "JO01", "FN31pr" });
            Priv.Call(form, "button4_Click", null, EventArgs.Empty);
            var m = Priv.Get<map>(form, "mymap");
            m.stop();
            Bitmap b = m.getPic();
            // The expected pixels fit x = 640·(lon+180)/360 and y = 480·(90−lat)/180, truncated.
            // For example, 1.04 E, 51.52 N gives 321.8, 102.6, which becomes (321, 102), and 72.71
            // W, 41.73 N gives (190, 128).
            Assert.AreEqual(new Size(640, 480), b.Size);
            // JO01 (centre 51.52 N, 1.04 E) and FN31PR (41.73 N, 72.71 W) on a 640 x 480 world grid.
            Assert.AreEqual(Color.Red.ToArgb(), b.GetPixel(321, 102).ToArgb());
            Assert.AreEqual(Color.Red.ToArgb(), b.GetPixel(190, 128).ToArgb());
            // A point far from both marks must not be red, so a canvas painted red throughout
            // fails.
            Assert.AreNotEqual(Color.Red.ToArgb(), b.GetPixel(500, 400).ToArgb());
        }
    }
}
