using System;
using NUnit.Framework;
using personalplanner;


namespace personalplanner 
{
	[TestFixture]
	public class UtilsTest 
	{

		[Test]
		public void MyCompareDates()
		{
			
			// All dates are relative to today, so the expected results hold on whatever day the
			// test runs; the first two are the first and second day of this month.
			DateTime date1 = DateTime.Today.AddDays(1 - DateTime.Today.Day);
			DateTime date2 =  date1.AddDays(1);
			DateTime date3 = DateTime.Today.AddYears(-5);
			DateTime date4 = DateTime.Today.AddMonths(2);
			DateTime date5 = DateTime.Today.AddYears(3);


			Assert.AreEqual(-1, Utils.MyCompareDates(date1, true, true, true, date2, true, true, true));
			Assert.AreEqual(1, Utils.MyCompareDates(date1, true, true, true, date3, false, true, true));
			Assert.AreEqual(-1, Utils.MyCompareDates(date2, false, true, true, date4, true, true, true));
			Assert.AreEqual(0, Utils.MyCompareDates(date2, false, true, true, date1, false, true, true));
			Assert.AreEqual(-1, Utils.MyCompareDates(date2, false, true, true, date5, false, false, true));
			Assert.AreEqual(-1, Utils.MyCompareDates(date3, false, false, true, date5, false, true, true));
			Assert.AreEqual(0, Utils.MyCompareDates(date1, false, false, true, date2, false, false, true));
			Assert.AreEqual(1, Utils.MyCompareDates(date1, true, true, true, date2, false, false, true));
			Assert.AreEqual(1, Utils.MyCompareDates(date5, false, false, true, date1, true, true, true));

			// With the third flag false on the first date, these cases give -1 or 0 whatever the
			// dates are.
			Assert.AreEqual(-1, Utils.MyCompareDates(date5, false, false, false, date1, true, true, true));
			Assert.AreEqual(-1, Utils.MyCompareDates(date5, false, false, false, date1, false, true, true));
			Assert.AreEqual(0, Utils.MyCompareDates(date5, false, false, false, date1, false, false, false));
		}

		[Test]
		public void MyDayIsBetween()
		{
			// The start is one year, three months and two days before today, so today falls inside
			// and seven months ahead falls past the end five months ahead.
			DateTime start = DateTime.Today.AddYears(-1);
			start = start.AddMonths(-3);
			start = start.AddDays(-2);
			DateTime end = DateTime.Today.AddMonths(5);
			DateTime date = DateTime.Today;
			Assert.AreEqual(true, Utils.MyDayIsBetween(start, end, date, true, true, true));
			Assert.AreEqual(false, Utils.MyDayIsBetween(start, end, DateTime.Today.AddMonths(7), false, true, true));
		}
	
	

	}
}
