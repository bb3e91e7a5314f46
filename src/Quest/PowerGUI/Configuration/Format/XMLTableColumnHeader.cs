/*
 * Serializable column header holding a label, an int width and an alignment string. With no XML
 * attributes, each maps to a child element named after its property, and Width is 0 when absent.
 */
using System;

namespace Quest.PowerGUI.Configuration.Format
{
    [Serializable]
    public class XMLTableColumnHeader
    {
        string m_Label;
        public string Label
        {
            get { return m_Label; }
            set { m_Label = value; }
        }

        int m_Width;
        public int Width
        {
            get { return m_Width; }
            set { m_Width = value; }
        }

        string m_Alignment;
        public string Alignment
        {
            get { return m_Alignment; }
            set { m_Alignment = value; }
        }
    }
}
