/*
 * Serializable list entry pairing an XMLEntrySelectedBy with an ArrayList of XMLListItem objects,
 * written as ListItems with ListItem children. Both stay null when their elements are missing.
 */
using System;
using System.Collections;
using System.Xml.Serialization;

namespace Quest.PowerGUI.Configuration.Format
{
    [Serializable]
    public class XMLListEntry
    {
        XMLEntrySelectedBy m_EntrySelectedBy;
        public XMLEntrySelectedBy EntrySelectedBy
        {
            get { return m_EntrySelectedBy; }
            set { m_EntrySelectedBy = value; }
        }

        ArrayList m_ListItems;
        [XmlArrayItem("ListItem", typeof(XMLListItem))]
        [XmlArray("ListItems")]
        public ArrayList ListItems
        {
            get { return m_ListItems; }
            set { m_ListItems = value; }
        }

    }
}
