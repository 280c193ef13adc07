/*
 * Keeps goals and groups in the DataSet that Tabele.CreateDB describes, read from its XML files in
 * the working directory (Tabele.CreateDB makes them when missing) and written again after every
 * change. An objective names its group by obj_ti_id; the password is the config row named
 * Constants.CONFIG_PASSWORD.
 */
using System;
using System.Data;
using System.IO;

namespace personalplanner
{
	public class DBManager
	{
		#region Atributos
		static DBManager instance;
		DataSet set;
		DataTable objectives;
		DataTable timeInterval;
		DataTable config;
		#endregion
		#region Constructores
		
		DBManager()
		{
			if(!File.Exists(Constants.XMLSCHEMA_FILE_NAME) || !File.Exists(Constants.XMLDB_FILE_NAME))
				Tabele.CreateDB();
			set=new DataSet();
			set.ReadXmlSchema(Constants.XMLSCHEMA_FILE_NAME);
			// As in Tabele.CreateDB: an objective may name a group that is not stored.
			set.EnforceConstraints=false;
			set.ReadXml(Constants.XMLDB_FILE_NAME);
			objectives=set.Tables[Constants.TABLE_OBJECTIVES];
			timeInterval=set.Tables[Constants.TABLE_TIMEINTERVAL];
			config=set.Tables[Constants.TABLE_CONFIG];
		}
		
		public static DBManager Instance{
			get{
				if(instance==null)
					instance=new DBManager();
				return instance;
			}
		}
		#endregion
		#region Metodos
		
		void Save()
		{
			set.AcceptChanges();
			set.WriteXml(Constants.XMLDB_FILE_NAME);
		}
		
		/// <summary>
		/// Always adds a new row and gives the objective its new Id.
		/// </summary>
		public void SaveObjective(Objective objective)
		{
			DataRow row=objectives.NewRow();
			row[Constants.OBJECTIVES_TEXT]=objective.Text;
			row[Constants.OBJECTIVES_DESCRIPTION]=objective.Description;
			row[Constants.OBJECTIVES_ACCOMPLISHED]=objective.Marked;
			if(objective.ObjectivesManager!=null)
				row[Constants.OBJECTIVES_TI_ID]=objective.ObjectivesManager.Id;
			objectives.Rows.Add(row);
			objective.Id=(int)row[Constants.OBJECTIVES_ID];
			Save();
		}
		
		public void ChangeObjective(Objective objective)
		{
			DataRow row=objectives.Rows.Find(objective.Id);
			if(row==null)
				return;
			row[Constants.OBJECTIVES_TEXT]=objective.Text;
			row[Constants.OBJECTIVES_DESCRIPTION]=objective.Description;
			row[Constants.OBJECTIVES_ACCOMPLISHED]=objective.Marked;
			Save();
		}
		
		public void DeleteObjective(int id)
		{
			DataRow row=objectives.Rows.Find(id);
			if(row!=null)
				row.Delete();
			Save();
		}
		
		public void DeleteAllObjectives()
		{
			objectives.Rows.Clear();
			Save();
		}
		
		Objective ToObjective(DataRow row, ObjectivesManager objectivesmanager)
		{
			return new Objective((int)row[Constants.OBJECTIVES_ID], row[Constants.OBJECTIVES_TEXT] as String,
				row[Constants.OBJECTIVES_DESCRIPTION] as String, (bool)row[Constants.OBJECTIVES_ACCOMPLISHED], objectivesmanager);
		}
		
		/// <summary>
		/// All stored objectives; they are read without their group.
		/// </summary>
		public ObjectivesCollection GetObjectives()
		{
			ObjectivesCollection collection=new ObjectivesCollection();
			foreach(DataRow row in objectives.Rows)
				collection.Add(ToObjective(row, null));
			return collection;
		}
		
		public Objective GetObjectiveById(int id)
		{
			DataRow row=objectives.Rows.Find(id);
			if(row==null)
				return null;
			return ToObjective(row, null);
		}
		
		/// <summary>
		/// Updates the group's row when its Id is stored, else adds a row and gives it the new Id.
		/// </summary>
		public void SaveObjectivesManager(ObjectivesManager objectivesmanager)
		{
			DataRow row=timeInterval.Rows.Find(objectivesmanager.Id);
			bool isNew=(row==null);
			if(isNew)
				row=timeInterval.NewRow();
			row[Constants.TIMEINTERVAL_DATE]=objectivesmanager.Date;
			row[Constants.TIMEINTERVAL_HASDAY]=objectivesmanager.Day;
			row[Constants.TIMEINTERVAL_HASMONTH]=objectivesmanager.Month;
			row[Constants.TIMEINTERVAL_HASYEAR]=objectivesmanager.Year;
			if(isNew)
				timeInterval.Rows.Add(row);
			objectivesmanager.Id=(int)row[Constants.TIMEINTERVAL_ID];
			Save();
		}
		
		/// <summary>
		/// Deletes every group and, as relation rel ties them, the objectives that name one.
		/// </summary>
		public void DeleteAllObjectivesManager()
		{
			foreach(DataRow row in objectives.Select(Constants.OBJECTIVES_TI_ID+" IS NOT NULL"))
				row.Delete();
			timeInterval.Rows.Clear();
			Save();
		}
		
		/// <summary>
		/// The group of the row, holding the objectives that name it.
		/// </summary>
		ObjectivesManager ToObjectivesManager(DataRow row)
		{
			ObjectivesManager om=new ObjectivesManager((int)row[Constants.TIMEINTERVAL_ID], (DateTime)row[Constants.TIMEINTERVAL_DATE],
				(bool)row[Constants.TIMEINTERVAL_HASDAY], (bool)row[Constants.TIMEINTERVAL_HASMONTH], (bool)row[Constants.TIMEINTERVAL_HASYEAR]);
			foreach(DataRow objectiveRow in objectives.Rows)
			{
				if(om.Id.Equals(objectiveRow[Constants.OBJECTIVES_TI_ID]))
					om.AddObjective(ToObjective(objectiveRow, om));
			}
			return om;
		}
		
		public ObjectivesManagersCollection GetAllObjectivesManagers()
		{
			ObjectivesManagersCollection collection=new ObjectivesManagersCollection();
			foreach(DataRow row in timeInterval.Rows)
				collection.Add(ToObjectivesManager(row));
			return collection;
		}
		
		public ObjectivesManager GetObjectivesManagerById(int id)
		{
			DataRow row=timeInterval.Rows.Find(id);
			if(row==null)
				return null;
			return ToObjectivesManager(row);
		}
		
		/// <summary>
		/// The stored group with these flags whose span holds the date, or a new saved one.
		/// </summary>
		public ObjectivesManager GetOrCreateOMByDate(DateTime date, bool day, bool month, bool year)
		{
			foreach(DataRow row in timeInterval.Rows)
			{
				if(day.Equals(row[Constants.TIMEINTERVAL_HASDAY]) && month.Equals(row[Constants.TIMEINTERVAL_HASMONTH]) && year.Equals(row[Constants.TIMEINTERVAL_HASYEAR])
					&& Utils.MyCompareDates((DateTime)row[Constants.TIMEINTERVAL_DATE], day, month, year, date, day, month, year)==0)
					return ToObjectivesManager(row);
			}
			ObjectivesManager om=new ObjectivesManager(date, day, month, year);
			SaveObjectivesManager(om);
			return om;
		}
		
		DataRow FindPassword()
		{
			foreach(DataRow row in config.Rows)
			{
				if(Constants.CONFIG_PASSWORD.Equals(row[Constants.CONFIG_PROP_NAME]))
					return row;
			}
			return null;
		}
		
		public void SavePassword(String passwordHash)
		{
			DataRow row=FindPassword();
			if(row==null)
			{
				row=config.NewRow();
				row[Constants.CONFIG_PROP_NAME]=Constants.CONFIG_PASSWORD;
				config.Rows.Add(row);
			}
			row[Constants.CONFIG_PROP_VALUE]=passwordHash;
			Save();
		}
		
		public String GetPassword()
		{
			DataRow row=FindPassword();
			if(row==null)
				return null;
			return row[Constants.CONFIG_PROP_VALUE] as String;
		}
		
		public void ChangePassword(String passwordHash)
		{
			SavePassword(passwordHash);
		}
		
		public void DeletePasswords()
		{
			DataRow row;
			while((row=FindPassword())!=null)
				config.Rows.Remove(row);
			Save();
		}
		#endregion
	}
}
