/*
 * Holds one dated group of objectives whose Day, Month and Year flags set its span: all false
 * means lifetime, only Year a year, Month and Year a month, and all three a day. The objectives
 * sit in a separate ObjectivesCollection field, where they are found by Id to edit or remove them.
 * Groups are compared by date through Utils.MyCompareDates, which gets each side's flags.
 */
using System;
using System.Collections;

namespace personalplanner
{
	public class ObjectivesManager:System.Collections.CollectionBase
	{
		#region Atributos
		int id;
		ObjectivesCollection myobjectivescollection;
		DateTime date;
		bool day;
		bool month;
		bool year;
		#endregion
		#region Constructores
		
		/// <summary>
		/// Defaults to id -1, today's date and all flags false, which is the lifetime combination.
		/// </summary>
		public ObjectivesManager()
		{
			this.id=-1;
			this.myobjectivescollection=new ObjectivesCollection();
			this.date=DateTime.Today;
			this.day=false;
			this.month=false;
			this.year=false;
		}
		
		public ObjectivesManager(int id, DateTime date, bool day, bool month, bool year)
		{
			this.id=id;
			this.myobjectivescollection=new ObjectivesCollection();
			this.date=date;
			this.day=day;
			this.month=month;
			this.year=year;
		}
		
		public ObjectivesManager(DateTime date, bool day, bool month, bool year)
		{
			this.id=-1;
			this.myobjectivescollection=new ObjectivesCollection();
			this.date=date;
			this.day=day;
			this.month=month;
			this.year=year;
		}
		#endregion
		#region Metodos
		
		public int Id{
			get{ return this.id; }
			set{ this.id=value; }
		}
		
		public ObjectivesCollection MyObjectivesCollection{
			get{ return this.myobjectivescollection; }
			set{ this.myobjectivescollection=value;}
		}
		
		public bool Day{
			get{ return this.day; }
			set{ this.day=value; }
		}
		
		public bool Month{
			get{ return this.month; }
			set{ this.month=value;}
		}
		
		public bool Year{
			get{ return this.year; }
			set{ this.year=value;}
		}
		
		public DateTime Date{
			get{ return this.date; }
			set{ this.date=value;}
		}
		
		public void AddObjective(Objective objective)
		{
			myobjectivescollection.Add(objective);
		}
		
		/// <summary>
		/// Sets the text and description on every objective whose Id matches; when none matches,
		/// nothing changes.
		/// </summary>
		public void ChangeObjective(int id, String text, String description)
		{
			foreach( Objective obj in myobjectivescollection)
			{
				if(obj.Id.Equals(id))
				{
					obj.Text=text;
					obj.Description=description;
				}
			}
		}
		
		/// <summary>
		/// Only the last matching objective is removed. Removal waits until the loop ends so the
		/// collection is not altered while it is enumerated, and an unknown id does nothing.
		/// </summary>
		public void DeleteObjective(int id)
		{
			Objective found=null;
			foreach( Objective obj in myobjectivescollection)
			{
				if(obj.Id==id)
				{
					found=obj;
				}
			}
			if(found!=null)
				MyObjectivesCollection.Remove(found);
		}
		
		/// <summary>
		/// Only "Date" is accepted and any other value throws ArgumentException; obj must be an
		/// ObjectivesManager or the cast throws.
		/// </summary>
		public int CompareTo(object obj,String Property)
		{
			int result;
			if(Property=="Date")
			{
				ObjectivesManager o=(ObjectivesManager)obj;
				result=Utils.MyCompareDates(this.Date, this.Day, this.Month, this.Year, o.Date, o.Day, o.Month, o.Year);
			}
			else
				throw new ArgumentException("Property value it is not 'Date'");
			return result;
			
		}

		#endregion
	}
}
