// Stands in for System.DateOnly of .NET 6 and later (a date without a time of day).
using System.Globalization;

namespace System
{
    /// <summary>
    /// A date without a time of day, kept as the number of days since 1 January 0001.
    /// </summary>
    public readonly struct DateOnly : IEquatable<DateOnly>
    {
        private readonly int _dayNumber;

        private DateOnly(int dayNumber)
        {
            _dayNumber = dayNumber;
        }

        public static DateOnly FromDateTime(DateTime dateTime) => new DateOnly((int)(dateTime.Ticks / TimeSpan.TicksPerDay));

        /// <summary>The date at midnight (the real type takes a TimeOnly).</summary>
        public DateTime ToDateTime() => new DateTime(_dayNumber * TimeSpan.TicksPerDay);

        public bool Equals(DateOnly other) => _dayNumber == other._dayNumber;

        public override bool Equals(object obj) => obj is DateOnly other && Equals(other);

        public override int GetHashCode() => _dayNumber;

        public override string ToString() => ToDateTime().ToString("d", CultureInfo.CurrentCulture);
    }
}
