/*
 * Supplies fixed English display strings for the content types and titles that the configuration
 * classes show. Each property returns a literal on every read, so no culture or resource lookup
 * changes the result. The tests expect the content-type attributes' localized names to equal these
 * strings; for example, the calls-log type's name is "Calls Log".
 */
namespace Localization.Properties
{
    /// <summary>
    /// The user-interface strings that the configuration classes show.
    /// </summary>
    public static class Resources
    {
        public static string g_strAudio { get { return "Audio"; } }
        public static string g_strCalendar { get { return "Calendar"; } }
        public static string g_strCallsLog { get { return "Calls Log"; } }
        public static string g_strContacts { get { return "Contacts"; } }
        public static string g_strEmail { get { return "Email"; } }
        public static string g_strImages { get { return "Images"; } }
        public static string g_strMMS { get { return "MMS"; } }
        public static string g_strNotes { get { return "Notes"; } }
        public static string g_strReport { get { return "Report"; } }
        public static string g_strRingtones { get { return "Ringtones"; } }
        public static string g_strSMS { get { return "SMS"; } }
        /// <summary>
        /// AppConfig.Title is expected to equal this string, and the example program's output check
        /// looks for it.
        /// </summary>
        public static string g_strUFEDReportManager { get { return "UFED Report Manager"; } }
        public static string g_strUMEContentManager { get { return "UME Content Manager"; } }
        public static string g_strVideos { get { return "Videos"; } }
    }
}
