using System;
using NUnit.Framework;
using personalplanner;

namespace personalplanner {
	[TestFixture]
	public class ObjectivesManagerTest
	{

		private DBManager dbm;

		[SetUp]
		public void Setup()
		{
			// All tests share the DBManager singleton, so data saved by one test remains visible
			// to the others.
			dbm = DBManager.Instance;
		}


		[Test]
		public void AddObjective()
		{
			ObjectivesManager om = new ObjectivesManager();
			Objective oo = new Objective(2, "Get ready", "descrierea", true, null);
			Objective oo2 = new Objective(3, "jfdjfhd", "decrierea", false, om);
			om.AddObjective(oo);
			om.AddObjective(oo2);
			Console.WriteLine("nr de obj din col" + om.MyObjectivesCollection.Count);
			Assert.AreEqual(2, oo.Id);
			Assert.AreEqual(true, oo.Marked);
		}

        [Test]
        public void ChangeObjective()
        {
            ObjectivesManager om = new ObjectivesManager();
            Objective ob = new Objective("Get ready again", "decrierea", true, null);

            dbm.SaveObjectivesManager(om);
            om.AddObjective(ob);
            dbm.SaveObjective(ob);

            om.ChangeObjective(ob.Id, "ana", "description");
            Assert.AreEqual("ana", ob.Text); 
        }

		[Test]
		public void DeleteObjective()
		{
			// Clears stored objectives, managers and passwords first, so the counts below start
			// from a known empty state.
			dbm.DeleteAllObjectives();
			dbm.DeleteAllObjectivesManager();
            dbm.DeletePasswords();
			ObjectivesManager om1 = new ObjectivesManager(1, DateTime.Now, false, false, false);
			Objective oo3 = new Objective(1, "obiectiv de test delete nr 0", "decrierea", true, om1);
			Objective oo4 = new Objective(2, "obiectiv  de test delete nr 1", "decrierea", false, om1);
            Objective oo5 = new Objective(3, "obiectiv de test delete nr 2", "decrierea", true, om1);

			dbm.SaveObjective(oo3);
			dbm.SaveObjective(oo4);
            dbm.SaveObjective(oo5);

			om1.AddObjective(oo3);
			om1.AddObjective(oo4);
            om1.AddObjective(oo5);

			dbm.SaveObjectivesManager(om1);
			// The count reflects only AddObjective calls, since saving to the database does not
			// add to the collection.
			Assert.AreEqual(3, om1.MyObjectivesCollection.Count);

			om1.DeleteObjective(oo3.Id);
            Assert.AreEqual(2, om1.MyObjectivesCollection.Count);
		}

        /// <summary>
        /// Only checks that saving managers with differing dates and flags does not throw; there
        /// are no asserts.
        /// </summary>
        [Test]
        public void CompareTo()
        {
            dbm.DeleteAllObjectives();
            dbm.DeleteAllObjectivesManager();
            ObjectivesManager omm = new ObjectivesManager(DateTime.Today, true, true, true);
            ObjectivesManager omm2 = new ObjectivesManager(DateTime.Today, false, true, true);
            ObjectivesManager omm3 = new ObjectivesManager(DateTime.Today.AddDays(-5), false, false, true);
            ObjectivesManager omm4 = new ObjectivesManager(DateTime.Today, true, true, true);

            dbm.SaveObjectivesManager(omm);
            dbm.SaveObjectivesManager(omm2);
            dbm.SaveObjectivesManager(omm3);
            dbm.SaveObjectivesManager(omm4);
		}

    }
}
