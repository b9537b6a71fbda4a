/*
 * Pairs a start and end date and reports whether either end is left unset as DateTime.MinValue.
 */
using System;

namespace Janus.Windows.CalendarCombo
{
    internal struct DateRange
    {
        public DateTime Start;
        public DateTime End;

        internal DateRange(DateTime start, DateTime end)
        {
            this.Start = start;
            this.End = end;
        }

        /// <summary>
        /// True if Start or End equals DateTime.MinValue; the order of the two dates is not
        /// checked.
        /// </summary>
        internal bool HasEmptyBound()
        {
            bool result;
            if (this.Start == DateTime.MinValue)
            {
                result = true;
                return result;
            }
            bool flag = this.End == DateTime.MinValue;
            if (flag)
            {
                result = true;
                return result;
            }
            result = false;
            return result;
        }
    }
}
