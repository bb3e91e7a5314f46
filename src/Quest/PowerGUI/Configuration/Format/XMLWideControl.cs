/*
 * Serializable wide-control wrapper whose ArrayList is written as WideEntries, with WideEntry
 * children that deserialize as XMLWideEntry objects.
 */
using System;
using System.Collections;
using System.Xml.Serialization;

namespace Quest.PowerGUI.Configuration.Format
{
    [Serializable]
    public class XMLWideControl
    {
        ArrayList m_WideEntries;
        [XmlArrayItem("WideEntry", typeof(XMLWideEntry))]
        [XmlArray("WideEntries")]
        public ArrayList WideEntries
        {
            get { return m_WideEntries; }
            set { m_WideEntries = value; }
        }
    }
}
