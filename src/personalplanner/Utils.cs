/*
 * Date rules for groups. A group's span comes from its flags: no Year is lifetime, Year alone a
 * year, Year and Month a month, all three a day.
 */
using System;

namespace personalplanner
{
	public class Utils
	{
		/// <summary>
		/// Lifetime compares before everything else; within the same span the coarser period
		/// compares before the finer one. Returns -1, 0 or 1.
		/// </summary>
		public static int MyCompareDates(DateTime date1, bool day1, bool month1, bool year1, DateTime date2, bool day2, bool month2, bool year2)
		{
			if(!year1 || !year2)
				return (year1?1:0)-(year2?1:0);
			if(date1.Year!=date2.Year)
				return Math.Sign(date1.Year-date2.Year);
			if(!month1 || !month2)
				return (month1?1:0)-(month2?1:0);
			if(date1.Month!=date2.Month)
				return Math.Sign(date1.Month-date2.Month);
			if(!day1 || !day2)
				return (day1?1:0)-(day2?1:0);
			return Math.Sign(date1.Day-date2.Day);
		}
		
		/// <summary>
		/// True when the group's span meets the range from startDate to endDate, both compared
		/// at the group's own span; a lifetime group always does.
		/// </summary>
		public static bool MyDayIsBetween(DateTime startDate, DateTime endDate, DateTime date, bool day, bool month, bool year)
		{
			return MyCompareDates(date, day, month, year, startDate, day, month, year)>=0
				&& MyCompareDates(date, day, month, year, endDate, day, month, year)<=0;
		}
	}
}
