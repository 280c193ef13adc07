/*
 * NUnit test of sorting an ObjectivesManagersCollection by its Date property: four saved managers
 * are sorted ascending, then descending, and the two distinct ones are checked by position.
 */
using System;

using NUnit.Framework;



namespace personalplanner
{
	[TestFixture]
	public class ObjectivesManagerComparerTest
	{
		private DBManager dbm;

		[SetUp]
		public void Setup()
		{
			dbm = DBManager.Instance;
		}


		/// <summary>
		/// Testeaza compararea a doua obiecte de tip ObjectivesManager.
		/// </summary>
		[Test]
		public void Compare()
		{
			dbm.DeleteAllObjectives();
			dbm.DeleteAllObjectivesManager();

			// tmp1 and tmp2 are equal day entries, so only tmp3 and tmp4 have a fixed place in
			// either order.
			ObjectivesManager tmp1 = new ObjectivesManager(DateTime.Today, true, true, true);
			ObjectivesManager tmp2 = new ObjectivesManager(DateTime.Today, true, true, true);
			ObjectivesManager tmp3 = new ObjectivesManager(DateTime.Today.AddDays(1), false, false, false);
			ObjectivesManager tmp4 = new ObjectivesManager(DateTime.Today.AddDays(-5), false, false, true);
			
			ObjectivesManagersCollection collection = new ObjectivesManagersCollection();

			dbm.SaveObjectivesManager(tmp1);
			dbm.SaveObjectivesManager(tmp2);
			dbm.SaveObjectivesManager(tmp3);
			dbm.SaveObjectivesManager(tmp4);


			collection.Add(tmp1);
			collection.Add(tmp2);
			collection.Add(tmp3);
			collection.Add(tmp4);

			
			// Ascending puts tmp3 first although it has the latest date, so its flags outrank the
			// date in this sort.
			collection.Sort("Date",SortOrderEnum.Ascending);

			foreach (ObjectivesManager om in collection)
			{
			}
			// Lifetime first, then the year, then the two equal days.
			Assert.AreSame(tmp3, collection[0]);
			Assert.AreSame(tmp4, collection[1]);

			collection.Sort("Date",SortOrderEnum.Descending);
			Assert.AreSame(tmp4, collection[2]);
			Assert.AreSame(tmp3, collection[3]);
			
		}
		
	}
}
