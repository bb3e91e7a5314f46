/*
 * Defines the statistics collection nested under each host: MonitorCollection builds statistic
 * elements and keys them by their name attribute, and each statistic exposes display, grouping and
 * database-insert settings as read-only properties.
 */
using System.Configuration;

namespace OBTARIX.Configuration
{
    public class MonitorCollection : ConfigurationElementCollection { 
        protected override ConfigurationElement CreateNewElement()
        {
            return new statistic();
        }

        protected override object GetElementKey(ConfigurationElement element)
        {
            return ((statistic)element).Name;
        }
    }

    public class statistic : ConfigurationElement
    {
        [ConfigurationProperty("name")]
        public string Name
        {
            get { return (string)base["name"]; }
        }

        [ConfigurationProperty("showname")]
        public string ShowName
        {
            get { return (string)base["showname"]; }
        }

        [ConfigurationProperty("groupby")]
        public string groupby
        {
            get { return (string)base["groupby"]; }
        }

        [ConfigurationProperty("insertdb")]
        public bool InsertDB
        {
            // Read from the stored value's text with bool.Parse, the same way as the host's
            // sendmail flag.
            get { return bool.Parse(base["insertdb"].ToString()); }
        }
    }
}
