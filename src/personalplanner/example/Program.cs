// Stores two goals for today through DBManager (db.XML in the working directory), exports them
// with Exporter to goals.html and prints that file.
using System;
using System.IO;
using personalplanner;

class Program
{
	static void Main()
	{
		DBManager dbm = DBManager.Instance;
		ObjectivesManager today = dbm.GetOrCreateOMByDate(DateTime.Today, true, true, true);
		dbm.SaveObjective(new Objective("Run 5 km", "before work", false, today));
		dbm.SaveObjective(new Objective("Read a chapter", "in the evening", false, today));
		Exporter.ExportToHTML(DateTime.Today, DateTime.Today.AddMonths(1), File.CreateText("goals.html"));
		Console.WriteLine(File.ReadAllText("goals.html"));
	}
}
