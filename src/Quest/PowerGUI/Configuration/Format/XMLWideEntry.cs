/*
 * Serializable wide entry pairing an XMLEntrySelectedBy with one XMLWideItem. Each maps to a child
 * element named after its property and is null when absent.
 */
using System;
using System.Xml.Serialization;

namespace Quest.PowerGUI.Configuration.Format
{
    [Serializable]
    public class XMLWideEntry
    {
        XMLEntrySelectedBy m_EntrySelectedBy;
        public XMLEntrySelectedBy EntrySelectedBy
        {
            get { return m_EntrySelectedBy; }
            set { m_EntrySelectedBy = value; }
        }

        XMLWideItem m_WideItem;
        public XMLWideItem WideItem
        {
            get { return m_WideItem; }
            set { m_WideItem = value; }
        }
    }
}
