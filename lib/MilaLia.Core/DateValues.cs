using System;

namespace MilaLia.Core
{
    /// <summary>
    /// Date values that stand for "no date" where a column or a DTO needs a date.
    /// </summary>
    public static class DateValues
    {
        /// <summary>
        /// The "no date" that the services store and test for (1 January 1900: the callers' New Date(1900, 1, 1),
        /// and a year of 1900 or earlier reads as no date in the prints).
        /// </summary>
        public static readonly DateTime NullSQLDate = new DateTime(1900, 1, 1);
    }
}
