/*
 * NUnit tests that drive DBManager.Instance: they save groups of objectives (ObjectivesManager),
 * objectives and password hashes, then read them back by Id, by date or as whole collections. Most
 * tests first delete objectives, groups and sometimes passwords, so the counts they assert start
 * from an empty store. An objective is built with its group, added to that group with AddObjective
 * and, in most tests, saved after the group, so the group already holds a stored Id. The password
 * tests pair DBManager with Password and Hash and check that the stored hash string comes back
 * unchanged.
 */
using System;
using System.IO;
using NUnit.Framework;

namespace personalplanner
{
    [TestFixture]
    public class DBManagerTest
    {
        /// <summary>
        /// Set by Setup before every test; each test reaches storage only through this reference.
        /// </summary>
        DBManager dbm;

        [SetUp]
        public void Setup()
        {
             dbm = DBManager.Instance;
        }

        [Test]
        public void ChangeObjective()
        {
            // Clearing all three stores first means that only the objects saved below exist when
            // the lookups run.
            dbm.DeleteAllObjectives();
            dbm.DeleteAllObjectivesManager();
            dbm.DeletePasswords();

            // The group is saved before its objectives so it has an Id when they are stored
            // against it.
            ObjectivesManager om1 = new ObjectivesManager(DateTime.Today.AddDays(-5), true, false, true);
            dbm.SaveObjectivesManager(om1);
            // obj is given a null group, so it is stored without one even though om1.AddObjective
            // also puts it in om1's in-memory list; the last assertion depends on that.
            Objective obj = new Objective("Get lalala", "decrierea", false, null);
            Objective obj2 = new Objective("Get some sun", "decrierea", false, om1);
            om1.AddObjective(obj2);
            om1.AddObjective(obj);

            dbm.SaveObjective(obj);
            dbm.SaveObjective(obj2);

            obj2.Marked = true;
            obj.Text = "ABRACADABRA";
            // The edits are made on the in-memory objects first, and ChangeObjective writes them
            // back; reading back by Id then shows that the stored Marked and Text values changed.
            dbm.ChangeObjective(obj2);
            dbm.ChangeObjective(obj);
            Assert.IsTrue(dbm.GetObjectiveById(obj2.Id).Marked);
            Assert.AreEqual("ABRACADABRA", dbm.GetObjectiveById(obj.Id).Text);

            // Deleting the groups deletes their objectives; one without a group stays.
            dbm.DeleteAllObjectivesManager();
            Assert.IsNull(dbm.GetObjectiveById(obj2.Id));
            Assert.IsNotNull(dbm.GetObjectiveById(obj.Id));
        }

        [Test]
        public void SaveObjective()
        {
            dbm.DeleteAllObjectives();
            dbm.DeleteAllObjectivesManager();
            dbm.DeletePasswords();

            // Two groups with different dates and flags hold three objectives between them, and
            // obj4 has no group at all.
            ObjectivesManager om1 = new ObjectivesManager(DateTime.Today.AddDays(13), true, true, true);
            ObjectivesManager om2 = new ObjectivesManager(System.DateTime.Now, false, true, true);
            dbm.SaveObjectivesManager(om1);
            dbm.SaveObjectivesManager(om2);
            Objective obj = new Objective("Get some sun", "decrierea", true, om1);
            dbm.SaveObjective(obj);
            Objective obj2 = new Objective("Get lalala", "decrierea", true, om2);
            dbm.SaveObjective(obj2);
            Objective obj3 = new Objective("Get some rain", "decrierea", false, om2);
            dbm.SaveObjective(obj3);
            Objective obj4 = new Objective("Get happiness", "decrierea", false, null);
            dbm.SaveObjective(obj4);

            // Here the objectives are added to their groups only after they are saved, the reverse
            // of the order in the other tests.
            om1.AddObjective(obj);
            om2.AddObjective(obj2);
            om2.AddObjective(obj3);

            // These checks read the in-memory objects, not the store, so they only show that
            // saving left the constructor values as they were.
            Assert.AreEqual(true, obj.Marked);
            Assert.AreEqual("Get some rain", obj3.Text); 
            Assert.AreEqual(false, obj4.Marked);
        }

        [Test]
        public void SaveObjectivesManager()
        {
            dbm.DeleteAllObjectives();
            dbm.DeleteAllObjectivesManager();

            // o1 is added to om1 before the group is saved. The group is then saved a second time
            // after its date changes. The test asserts nothing, so it passes as long as no call
            // throws.
            ObjectivesManager om1 = new ObjectivesManager(System.DateTime.Now, true, true, true);
            Objective o1 = new Objective("Paris", "description", true, om1);
            om1.AddObjective(o1);
            dbm.SaveObjectivesManager(om1);

            om1.Date = DateTime.Today.AddDays(5);
            dbm.SaveObjectivesManager(om1);
        }
      
        [Test]
        public void GetOrCreateOMByDate()
        {
            dbm.DeleteAllObjectives();
            dbm.DeleteAllObjectivesManager();

            // All four groups share today's date and differ only in their three flags; only om1
            // (false, true, true) gets objectives.
            ObjectivesManager om1 = new ObjectivesManager(DateTime.Today, false, true, true);
            ObjectivesManager om2 = new ObjectivesManager(DateTime.Today, false, false, true);
            ObjectivesManager om3 = new ObjectivesManager(DateTime.Today, false, false, false);
            ObjectivesManager om4 = new ObjectivesManager(DateTime.Today, true, true, true);
            ObjectivesManager om5 = null, om6 = null;

            dbm.SaveObjectivesManager(om1);
            dbm.SaveObjectivesManager(om2);
            dbm.SaveObjectivesManager(om3);
            dbm.SaveObjectivesManager(om4);            

            Objective obj1 = new Objective("Get some sun", "decrierea", true, om1);
            Objective obj2 = new Objective("Get some apple juice", "decrierea", false, om1);
            om1.AddObjective(obj1);
            om1.AddObjective(obj2);

            dbm.SaveObjective(obj1);
            dbm.SaveObjective(obj2);

            // The flags passed match om1, and om4 has the same date, so the expected count of 2
            // means the lookup has to match the flags as well as the date and return om1 with both
            // objectives; the next assertion reads the first flag back as Day.
            om6 = dbm.GetOrCreateOMByDate(System.DateTime.Today, false, true, true);
            Assert.AreEqual(2, om6.MyObjectivesCollection.Count);
            Assert.AreEqual(false, om6.Day);
            // No saved group has a date four days back, and the test checks only that the returned
            // group carries the Year flag that was passed in.
            om5 = dbm.GetOrCreateOMByDate(DateTime.Today.AddDays(-4), true, true, true);
            Assert.AreEqual(true, om5.Year);
        }

        [Test]
        public void GetAllObjectivesManagers()
        {
            dbm.DeleteAllObjectives();
            dbm.DeleteAllObjectivesManager();

            // File.CreateText creates or overwrites pampam.html in the current directory, and the
            // export at the end writes into this writer.
            StreamWriter wr = File.CreateText("pampam.html");

            ObjectivesManager om1 = new ObjectivesManager(DateTime.Today, true, true, true);
            // The group dates range from five days back to three months ahead.
            ObjectivesManager om2 = new ObjectivesManager(DateTime.Today.AddMonths(3), false, true, true);
            ObjectivesManager om3 = new ObjectivesManager(DateTime.Today.AddDays(-5), false, false, true);
            ObjectivesManager om4 = new ObjectivesManager(DateTime.Today.AddDays(2), false, false, false);
            ObjectivesManagersCollection omAux = new ObjectivesManagersCollection();

            dbm.SaveObjectivesManager(om1);
            dbm.SaveObjectivesManager(om2);
            dbm.SaveObjectivesManager(om3);
            dbm.SaveObjectivesManager(om4);

            Objective obj1 = new Objective("Get real", "decrierea", true, om1);
            Objective obj2 = new Objective("Get real2", "decrierea", false, om1);
            Objective obj3 = new Objective("Get real3", "decrierea", false, om2);
            Objective obj4 = new Objective("Get real4", "decrierea", false, om3);
            Objective obj5 = new Objective("Get real5", "decrierea", false, om4);

            om1.AddObjective(obj1);
            om1.AddObjective(obj2);
            om2.AddObjective(obj3);
            om3.AddObjective(obj4);
            om4.AddObjective(obj5);

            dbm.SaveObjective(obj1);
            dbm.SaveObjective(obj2);
            dbm.SaveObjective(obj3);
            dbm.SaveObjective(obj4);
            dbm.SaveObjective(obj5);

            omAux.Add(om1);
            omAux.Add(om2);
            omAux.Add(om3);
            omAux.Add(om4);

            ObjectivesManagersCollection omAux2 = dbm.GetAllObjectivesManagers();
            // omAux is built locally and always holds 4; the second assertion is the one that
            // compares it with what the store returns.
            Assert.AreEqual(4, omAux.Count);
            Assert.AreEqual(omAux.Count, omAux2.Count);

            // The range runs from three months back to two years ahead, which covers all four
            // group dates (today, +3 months, −5 days, +2 days).
            Exporter.ExportToHTML(System.DateTime.Today.AddMonths(-3), System.DateTime.Today.AddYears(2), wr);

        }

        [Test]
        public void GetObjectives()
        {
            dbm.DeleteAllObjectives();
            dbm.DeleteAllObjectivesManager();

            // Neither group is passed to SaveObjectivesManager in this test; only the two
            // objectives are saved.
            ObjectivesManager om1 = new ObjectivesManager(DateTime.Today.AddDays(-1), false, true, false);
            ObjectivesManager om2 = new ObjectivesManager(DateTime.Today, true, false, true);
            Objective obj = new Objective("Get freedom", "decrierea", true, om1);
            dbm.SaveObjective(obj);
            Objective obj2 = new Objective("Get a lollypop", "decrierea", false, om2);
            dbm.SaveObjective(obj2);

            ObjectivesCollection omAux = new ObjectivesCollection();
            omAux.Add(obj);
            omAux.Add(obj2);

            ObjectivesCollection omAux2 = null;
            omAux2 = dbm.GetObjectives();
            // Expects 2, the two objectives saved above.
            Assert.AreEqual(omAux.Count, omAux2.Count);
        }

        [Test]
        public void GetObjectiveById()
        {
            dbm.DeleteAllObjectivesManager();
            dbm.DeleteAllObjectives();

            ObjectivesManager om1 = new ObjectivesManager(DateTime.Today.AddDays(-1), false, false, true);
            ObjectivesManager om2 = new ObjectivesManager(DateTime.Today, false, true, true);
            dbm.SaveObjectivesManager(om1);
            dbm.SaveObjectivesManager(om2);

            Objective anObjective = null;
            Objective obj = new Objective("Get some water", "decrierea", true, om1);
            Objective obj2 = new Objective("Get something to eat", "decrierea", false, om2);
            Objective obj3 = new Objective("Get some mushrooms", "decrierea", true, om1);
            om1.AddObjective(obj);
            om2.AddObjective(obj2);
            om1.AddObjective(obj3);
            dbm.SaveObjective(obj);
            dbm.SaveObjective(obj2);
            dbm.SaveObjective(obj3);
            // Looks up a fixed Id, and the result is not asserted, so the test passes as long as
            // the calls complete.
            anObjective = dbm.GetObjectiveById(2);
        }

        [Test]
        public void GetObjectivesManagerById()
        {
            dbm.DeleteAllObjectivesManager();
            dbm.DeleteAllObjectives();

            ObjectivesManager om1 = new ObjectivesManager(DateTime.Today.AddDays(-1), false, false, false);
            ObjectivesManager om2 = new ObjectivesManager(DateTime.Today, true, true, true);
            ObjectivesManager om9 = null;

            dbm.SaveObjectivesManager(om1);
            dbm.SaveObjectivesManager(om2);

            Objective obj = new Objective("Get some water", "description", true, om1);
            Objective obj2 = new Objective("Get something to eat", "description", false, om2);
            Objective obj3 = new Objective("Get some mushrooms", "description", true, om1);
            om1.AddObjective(obj);
            om1.AddObjective(obj3);
            om2.AddObjective(obj2);

            dbm.SaveObjective(obj);
            dbm.SaveObjective(obj2);
            dbm.SaveObjective(obj3);

            // om2 holds only obj2, so one objective is expected; obj and obj3 belong to om1.
            om9 = dbm.GetObjectivesManagerById(om2.Id);
            Assert.AreEqual(1, om9.MyObjectivesCollection.Count);
        }

        [Test]
        public void SavePassword()
        {
            
            // SetInitialPassword draws a new random salt each time, so the hash differs on every
            // run; the assertion compares against the exact string that was just saved.
            Password p = new Password();
            p.SetInitialPassword("gigi");
            dbm.SavePassword(p.PasswordHash);
            Assert.AreEqual(p.PasswordHash, dbm.GetPassword());
        }

        [Test]
        public void GetPassword()
        {

        }

        [Test]
        public void ChangePassword()
        {
            dbm.DeletePasswords();

            Password p = new Password();
            p.SetInitialPassword("a");
            dbm.SavePassword(p.PasswordHash);
            Assert.AreEqual(p.PasswordHash, dbm.GetPassword());
            string newPass = "ana";
            // The replacement is an unsalted SHA512 hash, the format that Password.CheckPassword
            // treats as having no salt.
            Hash myCrypto = new Hash("SHA512");
            string newHashedPass = myCrypto.Encrypt(newPass);
            dbm.ChangePassword(newHashedPass);
            Assert.AreEqual(dbm.GetPassword(), newHashedPass);
        }

        [Test]
        public void DeleteObjective()
        {
            dbm.DeleteAllObjectives();
            dbm.DeleteAllObjectivesManager();
            dbm.DeletePasswords();

            ObjectivesManager om1 = new ObjectivesManager(DateTime.Today.AddDays(14), false, true, false);
            dbm.SaveObjectivesManager(om1);
            ObjectivesManager om2 = new ObjectivesManager(DateTime.Today.AddDays(-1), true, true, false);
            dbm.SaveObjectivesManager(om2);

            Objective obj = new Objective("Get a life", "decrierea", true, om1);
            Objective obj2 = new Objective("Get a room", "decrierea", false, om2);
            Objective obj3 = new Objective("Get tralala", "decrierea", false, om2);
            Objective obj4 = new Objective("Hahaha", "decrierea", true, om1);
            om1.AddObjective(obj);
            om2.AddObjective(obj2);
            om2.AddObjective(obj3);
            om1.AddObjective(obj4);

            dbm.SaveObjective(obj);
            dbm.SaveObjective(obj2);
            dbm.SaveObjective(obj3);
            dbm.SaveObjective(obj4);

            // Four are saved. Deleting obj and obj2 leaves 2, and saving obj5 raises the count to
            // 3.
            int count = dbm.GetObjectives().Count;
            Assert.AreEqual(4, count);
            dbm.DeleteObjective(obj.Id);
            dbm.DeleteObjective(obj2.Id);
            int count2 = dbm.GetObjectives().Count;
            Assert.AreEqual(2, count2);
            Assert.AreEqual(count2, count - 2);
            Objective obj5 = new Objective("Sunday", "description", true, om1);
            om1.AddObjective(obj5);
            dbm.SaveObjective(obj5);
            int count3 = dbm.GetObjectives().Count;
            Assert.AreEqual(count3, 3);

        }

        [Test]
        public void DeleteAllObjectives()
        {

            // Both objectives have a null group, so clearing objectives alone removes them.
            Objective obj = new Objective("Get a life", "description", true, null);
            dbm.SaveObjective(obj);
            Objective obj2 = new Objective("Get a room", "description", false, null);
            dbm.SaveObjective(obj2);
            dbm.DeleteAllObjectives();
        }

    }
}
