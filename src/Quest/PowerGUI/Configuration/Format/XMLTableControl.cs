/*
 * Serializable table layout: TableHeaders holds XMLTableColumnHeader items and TableRowEntries
 * holds XMLTableRowEntry items, each list written as a wrapper element with one typed child per
 * item. The two lists are independent; nothing here ties the number of headers to the columns in a
 * row.
 */
using System;
using System.Collections;
using System.Xml.Serialization;

namespace Quest.PowerGUI.Configuration.Format
{
    [Serializable]
    public class XMLTableControl
    {
        ArrayList m_TableHeaders;
        [XmlArrayItem("TableColumnHeader", typeof(XMLTableColumnHeader))]
        [XmlArray("TableHeaders")]
        public ArrayList TableHeaders
        {
            get { return m_TableHeaders; }
            set { m_TableHeaders = value; }
        }

        ArrayList m_TableRowEntries;

        [XmlArray("TableRowEntries")]
        [XmlArrayItem("TableRowEntry", typeof(XMLTableRowEntry))]
        public ArrayList TableRowEntries
        {
            get { return m_TableRowEntries; }
            set { m_TableRowEntries = value; }
        }
    }
}
