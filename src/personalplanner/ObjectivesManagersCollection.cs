/*
 * A list of groups that can be sorted by a property through ObjectivesManager.CompareTo.
 */
using System;
using System.Collections;

namespace personalplanner
{
	public class ObjectivesManagersCollection:System.Collections.CollectionBase
	{
		public ObjectivesManager this[int index]{
			get{ return (ObjectivesManager)List[index]; }
		}
		
		public int Add(ObjectivesManager objectivesmanager)
		{
			return List.Add(objectivesmanager);
		}
		
		/// <summary>
		/// Reorders the list in place through InnerList; ArrayList.Sort is not stable, so groups
		/// that compare equal may change places.
		/// </summary>
		public void Sort(String property, SortOrderEnum sortOrder)
		{
			InnerList.Sort(new Comparer(property, sortOrder));
		}
		
		class Comparer:IComparer
		{
			String property;
			SortOrderEnum sortOrder;
			
			public Comparer(String property, SortOrderEnum sortOrder)
			{
				this.property=property;
				this.sortOrder=sortOrder;
			}
			
			public int Compare(object x, object y)
			{
				int result=((ObjectivesManager)x).CompareTo(y, property);
				// Any order other than Ascending counts as descending and only negates the
				// comparison.
				return sortOrder==SortOrderEnum.Ascending ? result : -result;
			}
		}
	}
}
