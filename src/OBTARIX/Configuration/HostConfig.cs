/*
 * Maps a configuration section to typed objects: HostConfig exposes the required Hosts element as
 * a HostCollection, whose entries are Host elements keyed by their name attribute. Each Host reads
 * its connection attributes as strings and carries its own nested statistics collection, so
 * reaching a host's statistics goes from section to host collection to host to MonList.
 */
using System.Configuration;

namespace OBTARIX.Configuration
{
    public class HostConfig : ConfigurationSection
    {
        /// <summary>
        /// IsRequired makes loading the section fail when the Hosts element is absent.
        /// </summary>
        [ConfigurationProperty("Hosts", IsRequired = true)]
        public HostCollection hostCollect
        {
            get { return (HostCollection)base["Hosts"]; }
        }
    }

    public class HostCollection : ConfigurationElementCollection
    {
        protected override ConfigurationElement CreateNewElement()
        {
            return new Host();
        }

        /// <summary>
        /// Entries are keyed by the name attribute, so hosts are told apart and looked up by name.
        /// </summary>
        protected override object GetElementKey(ConfigurationElement element)
        {
            return ((Host)element).Name;
        }
    }

    public class Host : ConfigurationElement
    {
        [ConfigurationProperty("name")]
        public string Name
        {
            get { return (string)base["name"]; }
        }

        [ConfigurationProperty("protocol")]
        public string Protocol
        {
            get { return (string)base["protocol"]; }
        }

        [ConfigurationProperty("address")]
        public string Address
        {
            get { return (string)base["address"]; }
        }

        [ConfigurationProperty("username")]
        public string UserName
        {
            get { return (string)base["username"]; }
        }

        [ConfigurationProperty("password")]
        public string Password
        {
            get { return (string)base["password"]; }
        }

        [ConfigurationProperty("sendmail")]
        public bool SendMail
        {
            // The stored value is turned back into text and read with bool.Parse, which accepts
            // only true or false in any letter case.
            get { return bool.Parse(base["sendmail"].ToString()); }
        }

        /// <summary>
        /// Nested statistics element of this host, read through MonitorCollection.
        /// </summary>
        [ConfigurationProperty("statistics")]
        public MonitorCollection MonList
        {
            get { return (MonitorCollection)base["statistics"]; }
        }
    }
}
