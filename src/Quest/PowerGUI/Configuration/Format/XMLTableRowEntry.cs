/*
 * Serializable table row whose ArrayList of XMLTableColumnItem objects is written as
 * TableColumnItems, with one TableColumnItem child each, kept in list order.
 */
using System;
using System.Collections;
using System.Xml.Serialization;

namespace Quest.PowerGUI.Configuration.Format
{
    [Serializable]
    public class XMLTableRowEntry
    {
        ArrayList m_TableColumnItems;
        [XmlArrayItem("TableColumnItem", typeof(XMLTableColumnItem))]
        [XmlArray("TableColumnItems")]
        public ArrayList TableColumnItems
        {
            get { return m_TableColumnItems; }
            set { m_TableColumnItems = value; }
        }
    }
}
