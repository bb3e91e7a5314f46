/*
 * Serializable frame giving a left indent and a nested XMLCustomItem. LeftIndent is written as an
 * int element and is 0 when absent.
 */
using System;
using System.Xml.Serialization;

namespace Quest.PowerGUI.Configuration.Format
{
    [Serializable]
    public class XMLFrame
    {
        int m_LeftIndent;
        public int LeftIndent
        {
            get { return m_LeftIndent; }
            set { m_LeftIndent = value; }
        }

        XMLCustomItem m_CustomItem;
        public XMLCustomItem CustomItem
        {
            get { return m_CustomItem; }
            set { m_CustomItem = value; }
        }

    }
}
