// Job R8 (DDS board on a serial port): class serial and Form1 against the board stand-in
// (stubs/ddsboard) behind a socat pty linked as /dev/ttyUSB17, and Form1's parsing of the board's
// messages. The test host runs with the pty shim preloaded (see wsprlinux.Tests.csproj).
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.IO.Ports;
using System.Linq;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using NUnit.Framework;
using wsprlinux;

namespace wsprlinux.Tests
{
    /// <summary>
    /// Reflection helpers shared by all fixtures to reach the form's and the serial object's
    /// private fields and handlers.
    /// </summary>
    static class Priv
    {
        public static T Get<T>(object o, string name)
        {
            // GetField returns null for an unknown name, so a misspelt field ends in a
            // NullReferenceException. A wrong T throws InvalidCastException.
            return (T)o.GetType().GetField(name, BindingFlags.NonPublic | BindingFlags.Instance).GetValue(o);
        }

        public static void Call(object o, string name, params object[] args)
        {
            // Invokes every non-public instance method with that name and that many parameters,
            // and drops their return values. With no match nothing runs and no error is raised.
            foreach (var m in o.GetType().GetMethods(BindingFlags.NonPublic | BindingFlags.Instance))
                if (m.Name == name && m.GetParameters().Length == args.Length)
                    m.Invoke(o, args);
        }

        // A fresh working folder for one test.
        public static string NewDir()
        {
            // The N format gives 32 hex digits without hyphens; the folder is only named here, not
            // created.
            return Path.Combine(Path.GetTempPath(), "wsprlinux-" + Guid.NewGuid().ToString("N"));
        }

        public static Form1 NewForm(string dir)
        {
            // CreateDirectory also makes the parent folder, so this single call creates the test
            // folder and its wav folder.
            Directory.CreateDirectory(Path.Combine(dir, "wav"));
            // Both the process folder and info.cwd must point at the test folder before the form
            // is built.
            Environment.CurrentDirectory = info.cwd = dir;
            return new Form1();
        }

        // What closing the window runs (stops the web helper), then the temp folder goes.
        public static void CloseForm(Form1 form, string dir, string olddir)
        {
            Call(form, "Form1_FormClosing_1", null, null);
            form.Dispose();
            // The previous folder is restored first, then the whole test folder is deleted with
            // its contents.
            Environment.CurrentDirectory = olddir;
            Directory.Delete(dir, true);
        }
    }

    [TestFixture]
    public class SerialTests
    {
        /// <summary>
        /// OpenBoard waits until the program's chosen port name equals this link, which socat
        /// creates in StartBoard.
        /// </summary>
        const string Link = "/dev/ttyUSB17";
        Process socat;
        string log, dir, olddir;
        serial s;

        [OneTimeSetUp]
        public void StartBoard()
        {
            log = Path.GetTempFileName();
            string board = Path.Combine(TestContext.CurrentContext.TestDirectory, "ddsboard.exe");
            // exec makes socat replace bash, so socat.Id is socat's own process and the kill in
            // StopBoard reaches it. Error output of socat and the board program goes to the log
            // file the tests read.
            var psi = new ProcessStartInfo("bash", "-c \"exec socat PTY,link=" + Link + ",raw,echo=0 EXEC:'mono " + board + "' 2>" + log + "\"");
            psi.UseShellExecute = false;
            // Removing LD_PRELOAD keeps the shim named in the header out of socat and the board
            // program started here.
            psi.EnvironmentVariables.Remove("LD_PRELOAD");
            socat = Process.Start(psi);
            // Waits at most 50 × 100 ms = 5 s for the board to write ready into the log.
            for (int i = 0; i < 50 && !File.ReadAllText(log).Contains("ready"); i++)
                Thread.Sleep(100);
        }

        [OneTimeTearDown]
        public void StopBoard()
        {
            Process.Start("kill", socat.Id.ToString()).WaitForExit(); // TERM: socat removes its link
            // The log is deleted only after socat has exited.
            socat.WaitForExit();
            File.Delete(log);
        }

        [SetUp]
        public void SetUp()
        {
            // modemportopen is static, so every test begins with it false and a new serial object.
            info.modemportopen = false;
            s = new serial();
        }

        [TearDown]
        public void TearDown()
        {
            // Closes the serial object's private port, so the next test can open the link again.
            Priv.Get<SerialPort>(s, "sp").Close();
            info.modemportopen = false;
        }

        // Calls Open as the serial timer does until the port is ours (a board of a running
        // program on another /dev/ttyUSB is passed over).
        void OpenBoard(Func<bool> open)
        {
            // At most 100 tries, 100 ms apart. A successful open on another device name counts as
            // a miss, and the flag is cleared before the next try.
            for (int i = 0; i < 100 && !(open() && info.SerialPortname == Link); i++)
            {
                info.modemportopen = false;
                Thread.Sleep(100);
            }
        }

        // One serial timer tick without a form: resend, read, take a confirmation.
        bool Pump(int ticks)
        {
            // Runs at most ticks rounds and stops early once IsReady. Each round resends, reads
            // one reply, and passes the character after "#%" to CheckConfirmation: "#%5" gives
            // "5".
            for (int i = 0; i < ticks && !s.IsReady(); i++)
            {
                s.WriteSerial();
                string r = s.ReadSerial();
                if (r != null && r.StartsWith("#%"))
                    s.CheckConfirmation(r.Substring(2, 1));
                Thread.Sleep(100);
            }
            return s.IsReady();
        }

        [Test]
        public void Open_TakesTheUsbPortWhoseBoardGreets()
        {
            OpenBoard(s.Open);
            Assert.IsTrue(info.modemportopen);
            Assert.AreEqual(Link, info.SerialPortname);
        }

        [Test]
        public void Frame_IsConfirmedByTheBoardAndDequeued()
        {
            OpenBoard(s.Open);
            // A three-byte frame with command '5' and value 12. Right after queuing it is not
            // confirmed; within 30 rounds, about 3 s, the board must confirm it and log interval
            // 12.
            s.WriteSerialFrame(new byte[] { (byte)'5', 12, (byte)'\n' }, 3);
            Assert.IsFalse(s.IsReady());
            Assert.IsTrue(Pump(30));
            StringAssert.Contains("interval 12", File.ReadAllText(log));
        }

        [Test]
        public void FrameWithBadCrc_IsNotConfirmedAndStaysQueued()
        {
            OpenBoard(s.Open);
            // The buffer goes out as it stands. The board logs a bad CRC for it and sends no
            // confirmation, so all 30 rounds pass without IsReady.
            s.WriteSerialBuffer(new byte[] { 0x4E, 0x7A, 0xE7, 0x45, 2, (byte)'Q', (byte)'1', 1, 2, 3, 4 });
            Assert.IsFalse(Pump(30));
            StringAssert.Contains("bad CRC on frame 'Q'", File.ReadAllText(log));
        }

        [Test]
        public void R8_FormConnectsEnablesDdsControlsAndSendsIntervalAndNextTx()
        {
            olddir = Environment.CurrentDirectory;
            dir = Priv.NewDir();
            var form = Priv.NewForm(dir);
            try
            {
                s = Priv.Get<serial>(form, "ser");
                // Uses the form's own serial object and its timer handler, so the form's labels
                // and controls are updated as in normal use.
                OpenBoard(() => { Priv.Call(form, "serial_timer_Tick", null, EventArgs.Empty); return info.modemportopen; });
                Assert.AreEqual("U02-DDS: connected", Priv.Get<Label>(form, "lb_u02dds").Text);
                Assert.AreEqual(Link, Priv.Get<ToolStripStatusLabel>(form, "statuslabel_serial").Text);
                Assert.IsTrue(Priv.Get<GroupBox>(form, "gb_dds1").Enabled);

                var status = Priv.Get<ToolStripStatusLabel>(form, "statuslabel_serial");
                Priv.Get<TextBox>(form, "tb_interval").Text = "14";
                // Typing 14 and running the button handler must get the interval to the board and
                // a next-TX time back into the status label, within at most 100 timer ticks about
                // 100 ms apart.
                Priv.Call(form, "button5_Click");
                for (int i = 0; i < 100 && !status.Text.StartsWith(" next TX "); i++)
                {
                    Priv.Call(form, "serial_timer_Tick", null, EventArgs.Empty);
                    Thread.Sleep(100);
                }
                StringAssert.StartsWith(" next TX ", status.Text);
                StringAssert.Contains("interval 14", File.ReadAllText(log));
            }
            finally
            {
                Priv.CloseForm(form, dir, olddir);
            }
        }
    }

    [TestFixture]
    public class BoardMessageTests
    {
        string dir, olddir;
        Form1 form;

        [SetUp]
        public void SetUp()
        {
            olddir = Environment.CurrentDirectory;
            dir = Priv.NewDir();
            form = Priv.NewForm(dir);
        }

        [TearDown]
        public void TearDown()
        {
            Priv.CloseForm(form, dir, olddir);
        }

        // What the serial timer does with a line read from the port.
        void Receive(string text)
        {
            // Appends to the private msg buffer and parses it as the serial timer would. Any
            // unfinished message stays in msg for the next call.
            form.GetType().GetField("msg", BindingFlags.NonPublic | BindingFlags.Instance).SetValue(form, Priv.Get<string>(form, "msg") + text);
            Priv.Call(form, "ProcessString");
        }

        [Test]
        public void Messages_AreCutAtTheNextHashOrCarriageReturn_AndFillTheDdsSettings()
        {
            // Text before the first # is dropped, and "#512" ends at the carriage return and sets
            // the interval to 12. "#B1510" lacks a terminator, so it waits in msg until "\r"
            // arrives.
            Receive("xx#512\r#B1510");
            Assert.AreEqual("12", Priv.Get<TextBox>(form, "tb_interval").Text);
            Assert.AreEqual("#B1510", Priv.Get<string>(form, "msg"));
            Receive("");
            Assert.AreNotEqual("1510", Priv.Get<TextBox>(form, "tb_offset").Text, "no terminator yet");
            Receive("\r");
            Assert.AreEqual("1510", Priv.Get<TextBox>(form, "tb_offset").Text);
            Receive("#K2000\r");
            Receive("#J1\r");
            Receive("#Q0\r");
            // As the asserts below show, K sets tb_zf, J1 checks tuning, Q0 unchecks auto level,
            // and 3 followed by 20 sets comboBox2.
            Receive("#320\r");
            Assert.AreEqual("2000", Priv.Get<TextBox>(form, "tb_zf").Text);
            Assert.IsTrue(Priv.Get<CheckBox>(form, "cb_tuning").Checked);
            Assert.IsFalse(Priv.Get<CheckBox>(form, "cb_autolevel").Checked);
            Assert.AreEqual("20", Priv.Get<ComboBox>(form, "comboBox2").Text);
        }

        [Test]
        public void Confirmation_DequeuesOnlyTheFrameOfThatCommand()
        {
            serial ser = Priv.Get<serial>(form, "ser");
            // With the queue emptied, the interval change below queues exactly one frame, the '5'
            // command.
            Priv.Get<Queue<byte[]>>(ser, "txbuf").Clear();
            Priv.Get<TextBox>(form, "tb_interval").Text = "12";
            ser.WriteSerial();
            // A confirmation for '3' leaves the '5' frame queued; only "#%5" removes it.
            Receive("#%3\r");
            Assert.IsFalse(ser.IsReady());
            Receive("#%5\r");
            Assert.IsTrue(ser.IsReady());
            // a late repeat of that reply, with the queue empty and then with a new frame not yet sent
            Receive("#%5\r");
            Priv.Get<TextBox>(form, "tb_interval").Text = "13";
            Receive("#%5\r");
            Assert.IsFalse(ser.IsReady());
        }

        [Test]
        public void ModeSwitch_FromTuningSendsOnlyTheNewMode()
        {
            // Tuning mode is selected first and the queue is cleared afterwards, so only frames
            // caused by the switch back are left.
            Priv.Get<RadioButton>(form, "radioButton2").Checked = true;
            var txbuf = Priv.Get<Queue<byte[]>>(Priv.Get<serial>(form, "ser"), "txbuf");
            txbuf.Clear();
            Priv.Get<RadioButton>(form, "radioButton3").Checked = true;
            // Byte 5 of a frame holds the command letter, as the 'Q' in the bad-CRC test's buffer
            // shows; exactly one frame, 'W', must be queued.
            CollectionAssert.AreEqual(new[] { (byte)'W' }, txbuf.Select(f => f[5]));
        }

        [Test]
        public void TxProgress_ShowsElapsedTimeAndPower_AndEndsAtOneMinuteFifty()
        {
            var status = Priv.Get<ToolStripStatusLabel>(form, "statuslabel_serial");
            var bar = Priv.Get<ToolStripProgressBar>(form, "ts_progbar_wsprtx");
            // "#0" followed by a time is shown as the next transmission time.
            Receive("#010:56\r");
            Assert.AreEqual(" next TX 10:56", status.Text);
            Receive("#P370\r");
            // Per the asserts, P370 is shown as 37 dBm and #9150 sets the bar to 150 with 01:44
            // shown as elapsed time while txing is true.
            Receive("#9150\r");
            Assert.AreEqual(150, bar.Value);
            Assert.AreEqual("01:44 37 dBm", status.Text);
            Assert.IsTrue(Priv.Get<bool>(form, "txing"));
            // #9159 ends the transmission: the bar returns to 0 and txing becomes false.
            Receive("#9159\r");
            Assert.AreEqual(0, bar.Value);
            Assert.IsFalse(Priv.Get<bool>(form, "txing"));
        }

        [Test]
        public void LevelAndPower_AreClampedOrCleared()
        {
            var level = Priv.Get<TrackBar>(form, "tb_rflevel");
            // Level readings are held between 12 and 16383: 0 is raised to 12 and 20000 is cut to
            // 16383.
            Receive("#L0\r");
            Assert.AreEqual(12, level.Value);
            Receive("#L20000\r");
            Assert.AreEqual(16383, level.Value);
            // As 370 shows 37 dBm, -105 shows -10 dBm, while -115 leaves no power text at all.
            Receive("#P-105\r");
            Assert.AreEqual("-10 dBm", Priv.Get<string>(form, "spower"));
            Receive("#P-115\r");
            Assert.AreEqual("", Priv.Get<string>(form, "spower"));
        }
    }
}
