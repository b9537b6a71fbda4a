/*
 * Groups six public integer fields in one object.
 */
namespace Janus.Windows.CalendarCombo
{
	internal class IntegerGroup
	{
		public int Value1;
		public int Value2;
		public int Value3;
		public int Value4;
		public int Value5;
		public int Value6;
	}
}
