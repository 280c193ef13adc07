/*
 * Writes each objectives group from the database whose date falls between startDate and endDate
 * into an HTML stream. Each group becomes a complete html document on its own line, with a heading
 * picked from its Day, Month and Year flags and a bulleted list of its objectives' text. The
 * writer is closed when the loop ends, so the caller cannot write to it afterwards.
 */
using System;
using System.IO;

namespace personalplanner
{
	public enum SortOrderEnum
	{
		Ascending,
		Descending
	}

	public class Exporter
	{
		public static void ExportToHTML(DateTime startDate, DateTime endDate, StreamWriter htmlFile)
		{
			//Write content of the html file
			string myFileToWrite = null;

			//For each manager
			ObjectivesManagersCollection myObjectivesManagersCollection = DBManager.Instance.GetAllObjectivesManagers();
			for(int i=0;i<myObjectivesManagersCollection.Count;i++)
			{
				// Lifetime groups are always in the range. Groups outside the range are not
				// written.
				bool isBetween = Utils.MyDayIsBetween(startDate, endDate, myObjectivesManagersCollection[i].Date, myObjectivesManagersCollection[i].Day, myObjectivesManagersCollection[i].Month, myObjectivesManagersCollection[i].Year);
				if(!isBetween) continue;

				// Each group restarts the string with its own html and body tags, so a file with
				// several groups holds several documents one after another.
				myFileToWrite = "<html><head><title> Personal Planner </title></head><body>";

				//If it's Lifetime
				if(myObjectivesManagersCollection[i].Day.Equals(false) && myObjectivesManagersCollection[i].Month.Equals(false) && myObjectivesManagersCollection[i].Year.Equals(false) )
				{
					myFileToWrite += "<h1>Lifetime: </h1>";
				}
					//Or is not a Lifetime
				else
				{
					// All three flags true marks a day, only Month and Year a month, only Year a
					// year; any other mix gets no heading but still writes its list.
					if (myObjectivesManagersCollection[i].Day.Equals(true) && myObjectivesManagersCollection[i].Month.Equals(true) && myObjectivesManagersCollection[i].Year.Equals(true) )
					{
						myFileToWrite += "<h3>Day: " + myObjectivesManagersCollection[i].Date.ToLongDateString() + "</h3>";
					}
					else if (myObjectivesManagersCollection[i].Day.Equals(false) && myObjectivesManagersCollection[i].Month.Equals(true) && myObjectivesManagersCollection[i].Year.Equals(true) )
					{
						// The month is written as a number, so a March group shows "Month: 3"
						// followed by the year.
						myFileToWrite += "<h2>Month: " + myObjectivesManagersCollection[i].Date.Month.ToString() + " " + myObjectivesManagersCollection[i].Date.Year.ToString() + "</h2>";
					}
					else if (myObjectivesManagersCollection[i].Day.Equals(false) && myObjectivesManagersCollection[i].Month.Equals(false) && myObjectivesManagersCollection[i].Year.Equals(true) )
					{
						myFileToWrite += "<h1>Year: " + myObjectivesManagersCollection[i].Date.Year.ToString() + "</h1>";
					}
				}

				//Also write all the objectives
				myFileToWrite += "<ul>";

				foreach (Objective myObjective in myObjectivesManagersCollection[i].MyObjectivesCollection)
				{
					myFileToWrite += "<li>" + myObjective.Text + "</li>";
				}

				myFileToWrite += "</ul></body></html>";

				//Write content to file
				htmlFile.WriteLine(myFileToWrite);
			}

			// Runs even when no group is in range, leaving the stream empty but closed.
			htmlFile.Close();

		}
	}
}
