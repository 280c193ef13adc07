/*
 * NUnit test of the HTML export. It clears the data held by the DBManager singleton, saves four
 * ObjectivesManager entries with different dates and flag sets plus six objectives, exports a date
 * range into a file, and checks that each heading with its list items appears in the output.
 */
using System;
using System.IO;

using NUnit.Framework;

namespace personalplanner
{

	[TestFixture]
	public class ExporterTest
	{
		private DBManager dbm;

		[SetUp]
		public void Setup()
		{
			dbm = DBManager.Instance;
		}

		/// <summary>
		/// Testeaza exportul in format HTML.
		/// </summary>
		[Test]
		public void ExportToHTML()
		{
			dbm.DeleteAllObjectives();
			dbm.DeleteAllObjectivesManager();

			StreamWriter sw = File.CreateText("tamtam.html");


			// The three flags pick the heading kind that the assertions expect: all true gives a
			// Day heading, only the last gives Year, the last two give Month, and none gives
			// Lifetime.
			ObjectivesManager objMgr = new ObjectivesManager(DateTime.Today, true, true, true);
			ObjectivesManager objMgr_1 = new ObjectivesManager(DateTime.Today.AddMonths(-3), false, false, true);
			ObjectivesManager objMgr_2 = new ObjectivesManager(DateTime.Today.AddYears(1), false, true, true);
			ObjectivesManager objMgr_3 = new ObjectivesManager(DateTime.Today.AddYears(1), false, false, false);

			dbm.SaveObjectivesManager(objMgr);
			dbm.SaveObjectivesManager(objMgr_1);
			dbm.SaveObjectivesManager(objMgr_2);
			dbm.SaveObjectivesManager(objMgr_3);

			Objective obj1 = new Objective("Day1", "description", true, objMgr);
			Objective obj2 = new Objective("Day2", "decrierea", false, objMgr);
			Objective obj3 = new Objective("Year1", "decrierea", false, objMgr_1);
			Objective obj4 = new Objective("Month1", "decrierea", false, objMgr_2);
			Objective obj5 = new Objective("Life1", "decrierea", false, objMgr_3);
			Objective obj6 = new Objective("Life2", "decrierea", true, objMgr_3);


			objMgr.AddObjective(obj1);
			objMgr.AddObjective(obj2);
			objMgr_1.AddObjective(obj3);
			objMgr_2.AddObjective(obj4);
			objMgr_3.AddObjective(obj5);
			objMgr_3.AddObjective(obj6);

			dbm.SaveObjective(obj1);
			dbm.SaveObjective(obj2);
			dbm.SaveObjective(obj3);
			dbm.SaveObjective(obj4);
			dbm.SaveObjective(obj5);
			dbm.SaveObjective(obj6);
			
			// The range runs from three months back to two years ahead, so it covers every dated
			// manager above.
			Exporter.ExportToHTML(DateTime.Today.AddMonths(-3), DateTime.Today.AddYears(2), sw);
			String html = File.ReadAllText("tamtam.html");
			StringAssert.Contains("<h3>Day: " + DateTime.Today.ToLongDateString() + "</h3><ul><li>Day1</li><li>Day2</li></ul>", html);
			StringAssert.Contains("<h1>Year: " + DateTime.Today.AddMonths(-3).Year + "</h1><ul><li>Year1</li></ul>", html);
			// The month heading pairs today's month number with next year's year, because objMgr_2
			// is dated one year from today.
			StringAssert.Contains("<h2>Month: " + DateTime.Today.Month + " " + DateTime.Today.AddYears(1).Year + "</h2><ul><li>Month1</li></ul>", html);
			StringAssert.Contains("<h1>Lifetime: </h1><ul><li>Life1</li><li>Life2</li></ul>", html);
			
		}



	}
}
