/*
 * The objectives of one group, in the order they were added.
 */
using System;

namespace personalplanner
{
	public class ObjectivesCollection:System.Collections.CollectionBase
	{
		public Objective this[int index]{
			get{ return (Objective)List[index]; }
		}
		
		public int Add(Objective objective)
		{
			return List.Add(objective);
		}
		
		public void Remove(Objective objective)
		{
			List.Remove(objective);
		}
	}
}
