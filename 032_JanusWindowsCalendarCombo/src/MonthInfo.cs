/*
 * Describes one month shown by the calendar: its place in the layout, its month and year, its date
 * range and bounds, and a grid of day cells with six rows of seven columns. GetDay maps a date to
 * its cell by counting days from the first visible date. HitTest maps a point to a cell and can
 * optionally move to the nearest cell whose d() is true.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace Janus.Windows.CalendarCombo
{
    internal class MonthInfo
    {
        private DateTime firstVisibleDate;
        private int index;
        private int month;
        private int year;
        private DateTime startDate;
        private DateTime endDate;
        private Rectangle bounds;
        private Januse[] dayTitles;
        /// <summary>
        /// Day cells indexed [row, column], 6 by 7, as the corner cells used in HitTest show.
        /// </summary>
        private Januse[,] days;
        private Size size;
        private Januss scopeInfo;
        private Rectangle previousButtonBounds;
        private Rectangle nextButtonBounds;
        private Size dayCellSize;
        private bool isFirst;
        private bool isLast;

        internal int Index
        {
            get
            {
                return index;
            }
            set
            {
                index = value;
            }
        }

        internal int Month
        {
            get
            {
                return month;
            }
            set
            {
                month = value;
            }
        }

        public bool IsFirst
        {
            get
            {
                return isFirst;
            }
            set
            {
                isFirst = value;
            }
        }

        public bool IsLast
        {
            get
            {
                return isLast;
            }
            set
            {
                isLast = value;
            }
        }

        internal int Year
        {
            get
            {
                return year;
            }
            set
            {
                year = value;
            }
        }

        internal DateTime StartDate
        {
            get
            {
                return startDate;
            }
            set
            {
                startDate = value;
            }
        }

        internal DateTime EndDate
        {
            get
            {
                return endDate;
            }
            set
            {
                endDate = value;
            }
        }

        internal string Title
        {
            get
            {
                // Formatted with the application's current culture as the full month name followed
                // by the four-digit year.
                DateTime firstDay = new DateTime(year, month, 1);
                return firstDay.ToString("MMMM yyyy", Application.CurrentCulture);
            }
        }

        internal Rectangle Bounds
        {
            get
            {
                return bounds;
            }
            set
            {
                bounds = value;
            }
        }

        internal Januse GetDayTitle(int dayIndex)
        {
            return dayTitles[dayIndex];
        }

        internal Januse GetDay(int row, int column)
        {
            return days[row, column];
        }

        internal Size Size
        {
            get
            {
                return size;
            }
            set
            {
                size = value;
            }
        }

        internal Januss ScopeInfo
        {
            get
            {
                return scopeInfo;
            }
        }

        internal Rectangle PreviousButtonBounds
        {
            get
            {
                return previousButtonBounds;
            }
        }

        internal Rectangle NextButtonBounds
        {
            get
            {
                return nextButtonBounds;
            }
        }

        internal Januse GetDay(DateTime date)
        {
            // Dates outside scopeInfo.dj to scopeInfo.b inclusive give null.
            if (date >= scopeInfo.dj && date <= scopeInfo.b)
            {
                int offset;
                // Within the first visible month the day numbers are subtracted; across months the
                // full dates are. With the first visible day on the 28th of a 31-day month, the
                // 3rd of the next month is 6 days later, giving row 0, column 6. With the first
                // visible day on the 1st, the 10th gives offset 9, which is row 1, column 2.
                if (date.Month == firstVisibleDate.Month)
                {
                    offset = date.Day - firstVisibleDate.Day;
                }
                else
                {
                    offset = date.Date.Subtract(firstVisibleDate.Date).Days;
                }
                int row = offset / 7;
                int column = offset % 7;
                return days[row, column];
            }
            return null;
        }

        internal Januse HitTest(int x, int y, bool snapToMonth)
        {
            Januse firstDay = days[0, 0];
            Januse lastDay = days[5, 6];
            // A point outside the rectangle spanned by the first and last cells gives null.
            if (y < firstDay.g().Top || y > lastDay.g().Bottom)
            {
                return null;
            }
            if (x < firstDay.g().Left || x > lastDay.g().Right)
            {
                return null;
            }
            x -= firstDay.g().Left;
            y -= firstDay.g().Top;
            // With cells 20 wide and 16 high and the grid's top-left corner at (10, 40), the point
            // (55, 75) becomes (45, 35), which is row 2, column 2.
            int row = y / dayCellSize.Height;
            int column = x / dayCellSize.Width;
            Januse day = days[row, column];
            if (day.d() || !snapToMonth)
            {
                return day;
            }
            // With snapToMonth set and d() false, the search moves right along the first row and
            // left along every other row until it reaches a cell whose d() is true.
            int current = column;
            if (row == 0)
            {
                while (!day.d())
                {
                    day = days[row, current];
                    current++;
                }
            }
            else
            {
                while (!day.d())
                {
                    day = days[row, current];
                    current--;
                }
            }
            return day;
        }
    }
}
