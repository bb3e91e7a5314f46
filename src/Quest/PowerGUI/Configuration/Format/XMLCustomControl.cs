/*
 * Serializable wrapper for a list of custom entries. XmlSerializer writes the list as a
 * CustomEntries element whose CustomEntry children are read back as XMLCustomEntry objects.
 */
using System;
using System.Collections;
using System.Xml.Serialization;

namespace Quest.PowerGUI.Configuration.Format
{
    [Serializable]
    public class XMLCustomControl
    {
        ArrayList m_CustomEntries;
        [XmlArrayItem("CustomEntry", typeof(XMLCustomEntry))]
        [XmlArray("CustomEntries")]
        public ArrayList CustomEntries
        {
            get { return m_CustomEntries; }
            set { m_CustomEntries = value; }
        }
    }
}
