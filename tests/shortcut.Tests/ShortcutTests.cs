/*
 * Builds a scratch folder of start-menu links, starts the Small Basic program's main on a
 * background thread and drives its window from the test thread. The controls belong to the
 * program's thread, so every read and click goes through Invoke. After the click the test checks
 * the log lines and reads the copied links back with LDShell.
 */
using System;
using System.IO;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using LitDev;
using Microsoft.SmallBasic.Library;
using NUnit.Framework;

namespace shortcut.Tests
{
    // The window needs a display: run under xvfb-run when DISPLAY is unset.
    public class ShortcutTests
    {
        const string Menu = "Microsoft/Windows/Start Menu/Programs/";

        // S1: shortcuts from the machine-wide menu, the per-user menu and per-user subfolders, the
        // first of them empty: its entry of subfolder_shortcuts is missing, so item 1 reads as "" and the
        // last subfolder's shortcut is left out. A subfolder gives its first shortcut by name.
        [Test]
        public void ApplyCopiesEachShortcutWithItsIconAndCountsThem()
        {
            string dir = Path.Combine(TestContext.CurrentContext.WorkDirectory, "S1");
            if (Directory.Exists(dir)) Directory.Delete(dir, true);
            Directory.CreateDirectory(dir);
            // The working folder moves first: on Linux, paths such as C:/ProgramData/ and
            // D:/materialos/ have no leading slash, so they are relative and land inside the
            // scratch folder.
            Directory.SetCurrentDirectory(dir);
            // Mono takes the per-user application data folder from XDG_CONFIG_HOME, so that folder
            // resolves to the AppData tree created below.
            Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Path.Combine(dir, "AppData"));
            foreach (string d in new[] { "C:/ProgramData/" + Menu, "AppData/" + Menu + "Accessories", "AppData/" + Menu + "Games", "AppData/" + Menu + "Office", "D:/materialos/icons", "D:/materialos/new_shortcuts" })
                Directory.CreateDirectory(d);
            LDShell.ShellLinkSet("C:/ProgramData/" + Menu + "Editor.lnk", "C:\\Tools\\editor.exe", "-n", "C:\\Tools", "Edit", "C:\\Tools\\editor.exe,0", "", "1");
            LDShell.ShellLinkSet("AppData/" + Menu + "Browser.lnk", "C:\\Tools\\browser.exe", "", "C:\\Tools", "", "C:\\Tools\\browser.exe,0", "", "1");
            LDShell.ShellLinkSet("AppData/" + Menu + "Games/Chess.lnk", "C:\\Games\\chess.exe", "", "C:\\Games", "", "", "", "1");
            LDShell.ShellLinkSet("AppData/" + Menu + "Games/Checkers.lnk", "C:\\Games\\checkers.exe", "", "C:\\Games", "", "", "", "1");
            LDShell.ShellLinkSet("AppData/" + Menu + "Office/Notes.lnk", "C:\\Office\\notes.exe", "", "C:\\Office", "", "", "", "1");
            // The icon files only need to exist. Editor and Checkers get one, while Browser has
            // none and keeps its own.
            System.IO.File.WriteAllText("D:/materialos/icons/editor.ico", "");
            System.IO.File.WriteAllText("D:/materialos/icons/checkers.ico", "");

            new Thread(_SmallBasicProgram._Main) { IsBackground = true }.Start();
            Form form = null;
            TextBox log = null;
            // The loop polls every 100 ms for up to 30 s. While no window is open, form and log
            // stay null and the loop goes on.
            for (int n = 0; n < 300 && log?.Text != "Click 'apply' to start!"; n++)
            {
                Thread.Sleep(100);
                form = Application.OpenForms.Cast<Form>().FirstOrDefault();
                log = (TextBox)form?.Invoke((Func<TextBox>)(() => form.Controls.OfType<TextBox>().FirstOrDefault()));
            }
            Assert.That(form, Is.Not.Null, "no window: run under xvfb-run when DISPLAY is unset");
            Assert.That(form.Text, Is.EqualTo("Apply MaterialOS"));

            // Invoke blocks until PerformClick has run the click handler, so the log read next
            // holds what the handler wrote.
            form.Invoke((Action)(() => form.Controls.OfType<Button>().Single().PerformClick()));
            string text = (string)form.Invoke((Func<string>)(() => log.Text));
            form.Invoke((Action)form.Close);

            // The first line is skipped. The count of 4 includes the empty entry, while Chess and
            // Notes are not copied.
            Assert.That(text.Split('\n').Skip(1), Is.EqualTo(new[] {
                "Applied icon for Editor", "Keeping default icon for Browser", "Keeping default icon for ", "Applied icon for Checkers", "Finished (4) objects" }));
            string output = "D:/materialos/new_shortcuts/";
            // A matched icon becomes a backslash path into the icons folder, while the arguments
            // and target carry over.
            Assert.That((string)LDShell.ShellLinkGet(output + "Editor.lnk", "Icon"), Is.EqualTo("D:\\materialos\\icons\\editor.ico"));
            Assert.That((string)LDShell.ShellLinkGet(output + "Editor.lnk", "Args"), Is.EqualTo("-n"));
            Assert.That((string)LDShell.ShellLinkGet(output + "Browser.lnk", "Icon"), Is.EqualTo("C:\\Tools\\browser.exe,0"));
            Assert.That((string)LDShell.ShellLinkGet(output + "Checkers.lnk", "Icon"), Is.EqualTo("D:\\materialos\\icons\\checkers.ico"));
            Assert.That((string)LDShell.ShellLinkGet(output + "Checkers.lnk", "Target"), Is.EqualTo("C:\\Games\\checkers.exe"));
        }
    }
}
