/*
 * Reads every stored group from DBManager.Instance and checks each against the range with
 * Utils.MyDayIsBetween, using the group's flags. It then writes one line of HTML per group in the
 * range (a lifetime group always is): a heading chosen by the flag combination, followed by a
 * list of its objectives' text. The writer
 * is closed at the end, so the caller cannot use it afterwards.
 */
using System;
using System.IO;

namespace personalplanner
{
	public class Exporter
	{
		public static void ExportToHTML(DateTime startDate, DateTime endDate, StreamWriter htmlFile){
			String html = "";
			ObjectivesManagersCollection ObjectivesManagers_collection;
			ObjectivesManagers_collection=DBManager.Instance.GetAllObjectivesManagers();
			for(int i = 0; i < ObjectivesManagers_collection.Count; i ++){
				// Groups outside the range are skipped; a lifetime group is always inside it.
				bool isBetween = Utils.MyDayIsBetween(startDate, endDate, ObjectivesManagers_collection[i].Date, ObjectivesManagers_collection[i].Day,ObjectivesManagers_collection[i].Month, ObjectivesManagers_collection[i].Year);
				if(!isBetween) continue;
				html = "<html><head><title> Personal Planner </title></head><body>";
			//If lifetime
				if( (ObjectivesManagers_collection[i].Day.Equals(false) ) && (ObjectivesManagers_collection[i].Month.Equals(false)) && (ObjectivesManagers_collection[i].Year.Equals(false))){
					html += "<h1>Lifetime: </h1>";
				}
			//If day
				else if((ObjectivesManagers_collection[i].Day.Equals(true) ) && (ObjectivesManagers_collection[i].Month.Equals(true) ) && (ObjectivesManagers_collection[i].Year.Equals(true))){
					html += "<h3>Day: "+ObjectivesManagers_collection[i].Date.ToLongDateString()+"</h3>";
				}		
			//If month
				else if((ObjectivesManagers_collection[i].Day.Equals(false) ) && (ObjectivesManagers_collection[i].Month.Equals(true) ) && (ObjectivesManagers_collection[i].Year.Equals(true))){
					// The month heading shows the numeric month, not its name, followed by the
					// year.
					html += "<h2>Month: "+ObjectivesManagers_collection[i].Date.Month.ToString()+" "+ObjectivesManagers_collection[i].Date.Year.ToString()+"</h2>";		
				}		
			//If year
				else if((ObjectivesManagers_collection[i].Day.Equals(false) ) && (ObjectivesManagers_collection[i].Month.Equals(false) ) && (ObjectivesManagers_collection[i].Year.Equals(true))){
					html += "<h1>Year: "+ObjectivesManagers_collection[i].Date.Year.ToString()+"</h1>";		
				}
				// The objective list is written for every group in the range, including groups
				// that match no heading.
				html += "<ul>";
				foreach( Objective objective in ObjectivesManagers_collection[i].MyObjectivesCollection){
					html +="<li>"+objective.Text+"</li>";
				}
				html +="</ul></body></html>";
				htmlFile.WriteLine(html);
			}
			htmlFile.Close();
		}
	}
}
