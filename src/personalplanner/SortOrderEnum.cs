/*
 * Names the two directions a sort can run: ascending or descending.
 */
namespace personalplanner
{
	public enum SortOrderEnum { Ascending, Descending }
}
