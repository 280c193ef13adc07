/*
 * One goal: its text, description and accomplished mark, and the group (ObjectivesManager) it
 * belongs to, whose Id is stored with it. Id is -1 until DBManager saves it.
 */
using System;

namespace personalplanner
{
	public class Objective
	{
		#region Atributos
		int id;
		String text;
		String description;
		bool marked;
		ObjectivesManager objectivesmanager;
		#endregion
		#region Constructores
		
		public Objective(String text, String description, bool marked, ObjectivesManager objectivesmanager)
			: this(-1, text, description, marked, objectivesmanager)
		{
		}
		
		public Objective(int id, String text, String description, bool marked, ObjectivesManager objectivesmanager)
		{
			this.id=id;
			this.text=text;
			this.description=description;
			this.marked=marked;
			this.objectivesmanager=objectivesmanager;
		}
		#endregion
		#region Metodos
		
		public int Id{
			get{ return this.id; }
			set{ this.id=value; }
		}
		
		public String Text{
			get{ return this.text; }
			set{ this.text=value; }
		}
		
		public String Description{
			get{ return this.description; }
			set{ this.description=value; }
		}
		
		public bool Marked{
			get{ return this.marked; }
			set{ this.marked=value; }
		}
		
		public ObjectivesManager ObjectivesManager{
			get{ return this.objectivesmanager; }
		}
		#endregion
	}
}
