/*
 * Holds the shared string constants: the data set, table and column names for the XML-stored data
 * and its schema file, config property names, form names, and the texts shown in labels and
 * message boxes. All members are public static and not readonly, so any code can reassign them at
 * run time.
 */
using System;

namespace personalplanner
{
	public class Constants
	{
		public Constants()
		{
		}
		
		/// <summary>
		/// STRUCTURE:
		/// </summary>
		public static String DATASET_NAME = "MyDataSet";
		/// <summary>
		/// These are the three table names; each OBJECTIVES_, TIMEINTERVAL_ and CONFIG_ constant
		/// below is a column name carrying the prefix of its table.
		/// </summary>
		public static String TABLE_OBJECTIVES = "objectives"; 
		public static String TABLE_TIMEINTERVAL = "timeInterval";
		public static String TABLE_CONFIG = "config";
		public static String OBJECTIVES_ID = "obj_id";
		public static String OBJECTIVES_TEXT = "obj_text";
		public static String OBJECTIVES_DESCRIPTION = "obj_description"; 
		public static String OBJECTIVES_ACCOMPLISHED = "obj_accomplished";
		public static String OBJECTIVES_TI_ID = "obj_ti_id";
		public static String TIMEINTERVAL_ID = "ti_id";
		public static String TIMEINTERVAL_DATE = "ti_date";
		public static String TIMEINTERVAL_HASDAY = "ti_hasday";
		public static String TIMEINTERVAL_HASMONTH = "ti_hasmonth";
		public static String TIMEINTERVAL_HASYEAR = "ti_hasyear";
		public static String CONFIG_ID = "conf_id";
		public static String CONFIG_PROP_NAME = "conf_prop_name";
		public static String CONFIG_PROP_VALUE = "conf_prop_value";
		/// <summary>
		/// Unlike the conf_ column names above, these three values carry no column prefix.
		/// </summary>
		public static String CONFIG_PASSWORD = "Password";
		public static String CONFIG_EXIT_CONFIRMATION = "Exit";
		public static String CONFIG_LOGOUT_CONFIRMATION = "Logout";
		public static String XMLSCHEMA_FILE_NAME = "schema.XML";
		public static String XMLDB_FILE_NAME = "db.XML";

		
				
		/// <summary>
		/// Labels for various controls:
		/// </summary>
		public static String APP_NAME = "Goal Aware";
		/// <summary>
		/// Static initializers run in textual order, so APP_NAME must stay declared above ABOUT and
		/// LABEL; if it were moved below them it would still be null here, and ABOUT would read
		/// just "About ".
		/// </summary>
		public static String ABOUT = "About " + APP_NAME;
		public static String VERSION = "1.0.0";
		public static String LABEL = APP_NAME + " home page: ";
		public static String HOMEPAGE = "http://www.planner-home.example";
		
		public static String FILLFORM = "FillPasswordForm";
		public static String ADDOBJECTIVE = "AddObjective";
		public static String EDITOBJECTIVE = "EditObjective";
		public static String EXPORTOBJECTIVE = "ExportObjective";
		public static String CHANGEPASSWORD = "ChangeObjective";
		
		public static String TEXTLABEL = " In order to protect your privacy, you will be requested to "+ 
			" enter a password each time you open the application." +
			"This will make sure that others will not be able to acces the information " + 
			"you enter in this application. " +
			"Since this is the first time you start the application, you must choose a password. " +
			"Please enter a password in the textboxes below. ";

		/// <summary>
		/// These are the confirmation prompts for exit, logout and delete, followed by the
		/// empty-field message and the two password validation messages.
		/// </summary>
		public static String EXITLABEL = "Are you sure you want to exit?"; 
		public static String LOGOUTLABEL = "Are you sure you want to logout?"; 
		public static String DELETELABEL = "Are you sure you want to delete this item?"; 
		public static String EMPTYTEXTBOXLABEL = "Please fill in all the textboxes.";
		public static String NEWPASSLABEL = "The new passwords do not match.";
		public static String OLDPASSLABEL = "Your old password is not correct.";
		
	}
}
