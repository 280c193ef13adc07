// One test for each job of the goal-planner library that the first commit's tests leave out.
// Zip and URLReader join paths with backslashes: run with MONO_IOMAP=all.
using System;
using System.IO;
using System.Windows.Forms;
using ICSharpCode.SharpZipLib.Zip;
using NUnit.Framework;

namespace personalplanner
{
	[TestFixture]
	public class JobsTest
	{
		[Test]
		public void EncDecRoundTrip()
		{
			// EncDec has to meet three rules here: the cipher text differs from the plain text,
			// the same key restores it, and a wrong key returns null rather than throwing or
			// giving other text.
			string cipher = EncDec.Encrypt("Get some sun", "secret");
			Assert.AreNotEqual("Get some sun", cipher);
			Assert.AreEqual("Get some sun", EncDec.Decrypt(cipher, "secret"));
			Assert.IsNull(EncDec.Decrypt(cipher, "wrong"));
		}

		[Test]
		public void ExportKeepsPageHeadBeforeHeading()
		{
			// Both tables are emptied first, so the export sees only the two managers saved below.
			DBManager.Instance.DeleteAllObjectives();
			DBManager.Instance.DeleteAllObjectivesManager();
			ObjectivesManager lifetime = new ObjectivesManager(DateTime.Today, false, false, false);
			DBManager.Instance.SaveObjectivesManager(lifetime);
			Objective goal = new Objective("Get some sun", "d", false, lifetime);
			lifetime.AddObjective(goal);
			DBManager.Instance.SaveObjective(goal);
			// This manager is dated a year back and has its own goal, which the expected HTML
			// leaves out, so an export for today alone must skip it.
			ObjectivesManager lastYear = new ObjectivesManager(DateTime.Today.AddYears(-1), false, false, true);
			DBManager.Instance.SaveObjectivesManager(lastYear);
			Objective old = new Objective("Out of range", "d", false, lastYear);
			lastYear.AddObjective(old);
			DBManager.Instance.SaveObjective(old);
			string file = Path.GetTempFileName();
			// The writer is handed over unclosed and the file is read straight after, so the
			// export has to flush or close it for the text to be there.
			Exporter.ExportToHTML(DateTime.Today, DateTime.Today, File.CreateText(file));
			Assert.AreEqual("<html><head><title> Personal Planner </title></head><body><h1>Lifetime: </h1><ul><li>Get some sun</li></ul></body></html>",
				File.ReadAllText(file).Trim());
			File.Delete(file);
		}

		[Test]
		public void ZipIsReadableBySharpZipLib()
		{
			// A new folder named by a Guid keeps each run apart and lets the finally block remove
			// everything in one call.
			string dir = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString());
			Directory.CreateDirectory(dir);
			string file = Path.Combine(dir, "goals.txt");
			File.WriteAllText(file, "Get some sun");
			try
			{
				// Compression must report success and leave goals.zip beside the source, with the
				// .txt extension replaced by the suffix given, and SharpZipLib must find the entry
				// under the bare file name.
				Assert.IsTrue(new Zip(file).Compression(9, file, ".zip"));
				using (ZipFile zip = new ZipFile(Path.Combine(dir, "goals.zip")))
				using (StreamReader reader = new StreamReader(zip.GetInputStream(zip.GetEntry("goals.txt"))))
					Assert.AreEqual("Get some sun", reader.ReadToEnd());
			}
			finally
			{
				Directory.Delete(dir, true);
			}
		}

		[Test]
		public void UrlWrittenIsRead()
		{
			// The shortcut goes beside the running program (the test host here): remove it after.
			URLReader.WriteBuyUrl("http://planner.example/buy");
			try
			{
				Assert.AreEqual("http://planner.example/buy", URLReader.GetUrl("BUYLNK"));
			}
			finally
			{
				File.Delete(Path.Combine(Application.StartupPath, "buy.url"));
			}
		}

		[Test]
		public void PasswordCheck()
		{
			// Checks are case-sensitive, and two hashes of the same password differ. A plain
			// SHA512 hash made by Hash is still accepted.
			Password p = new Password();
			p.SetInitialPassword("gigi");
			Assert.IsTrue(p.CheckPassword(p.PasswordHash, "gigi"));
			Assert.IsFalse(p.CheckPassword(p.PasswordHash, "Gigi"));
			Password same = new Password();
			same.SetInitialPassword("gigi");
			Assert.AreNotEqual(p.PasswordHash, same.PasswordHash);
			Assert.IsTrue(p.CheckPassword(new Hash("SHA512").Encrypt("gigi"), "gigi"));
		}

		[Test]
		public void RegSettingsValuesAndTrialDate()
		{
			// The false argument lets the delete pass when the key is absent. A set value reads
			// back even before CreateRegEntries, which turns confirm-exit back on and leaves today
			// as the trial date.
			Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree(RegSettings.regPath, false);
			RegSettings.SetConfirmExit(false);
			Assert.IsFalse(RegSettings.IsConfirmExit());
			RegSettings.CreateRegEntries();
			Assert.IsTrue(RegSettings.IsConfirmExit());
			RegSettings.SetConfirmExit(false);
			Assert.IsFalse(RegSettings.IsConfirmExit());
			Assert.AreEqual(DateTime.Today, RegSettings.GetTrialDate());
		}
	}
}
