/*
 * Serializable list-control wrapper whose ArrayList is written as a ListEntries element, with
 * ListEntry children that deserialize as XMLListEntry objects.
 */
using System;
using System.Xml.Serialization;

namespace Quest.PowerGUI.Configuration.Format
{
    [Serializable]
    public class XMLListControl
    {
        System.Collections.ArrayList m_ListEntries;
        [XmlArrayItem("ListEntry", typeof(XMLListEntry))]
        [XmlArray("ListEntries")]
        public System.Collections.ArrayList ListEntries
        {
            get { return m_ListEntries; }
            set { m_ListEntries = value; }
        }
    }
}
