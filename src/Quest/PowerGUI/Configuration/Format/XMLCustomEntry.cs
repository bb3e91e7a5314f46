/*
 * Serializable node pairing an XMLEntrySelectedBy with an XMLCustomItem. Each maps to a child
 * element named after its property, and either stays null when its element is absent.
 */
using System;
using System.Xml.Serialization;

namespace Quest.PowerGUI.Configuration.Format
{
    [Serializable]
    public class XMLCustomEntry
    {

        XMLEntrySelectedBy m_EntrySelectedBy;
        public XMLEntrySelectedBy EntrySelectedBy
        {
            get { return m_EntrySelectedBy; }
            set { m_EntrySelectedBy = value; }
        }

        XMLCustomItem m_CustomItem;
        public XMLCustomItem CustomItem
        {
            get { return m_CustomItem; }
            set { m_CustomItem = value; }
        }
    }
}
