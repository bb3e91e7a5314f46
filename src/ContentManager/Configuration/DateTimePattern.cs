using System;
using System.Threading;



namespace ContentManager.Configuration
{
	/// <summary>
	/// This class is a 'wrapper' for the 'DateTimeFormat' classes.
	/// </summary>
	public sealed class DateTimePattern
	{
        /// <summary>
        /// Latest date supported
        /// </summary>
        public static readonly DateTime MaxDate = new System.DateTime(3000, 12, 31, 00, 00, 00, 00);
        /// <summary>
        /// Earliest date supported
        /// </summary>
        public static readonly DateTime MinDate = new System.DateTime(1980, 01, 01, 00, 00, 00, 00);

		/// <summary>
		/// Long time pattern (with seconds)
		/// </summary>
		public static readonly string LongTimePattern = Thread.CurrentThread.CurrentCulture.DateTimeFormat.LongTimePattern;

		/// <summary>
		/// Returns the current 'LongTimePattern' without the AM\PM parts
		/// </summary>
		public static readonly string InvariantLongTimePattern = DateTimePattern.LongTimePattern.Replace("tt", "").Trim();

		/// <summary>
		/// Returns the current 'ShortTimePattern'
		/// </summary>
		public static readonly string ShortTimePattern = DateTimePattern.LongTimePattern.Replace(":ss", "");

		/// <summary>
		/// Returns the current 'ShortDatePattern'
		/// </summary>
		public static readonly string ShortDatePattern = Thread.CurrentThread.CurrentCulture.DateTimeFormat.ShortDatePattern;

		/// <summary>
		/// Returns the current 'ShortDatePattern' + 'LongTimePattern'
		/// </summary>
		public static readonly string ShortDateLongTimePattern = DateTimePattern.ShortDatePattern + " " + DateTimePattern.LongTimePattern;

		/// <summary>
		/// Returns the current 'ShortDatePattern' + 'ShortTimePattern'
		/// </summary>
		public static readonly string ShortDateShortTimePattern = DateTimePattern.ShortDatePattern + " " + DateTimePattern.ShortTimePattern;
	}
}
