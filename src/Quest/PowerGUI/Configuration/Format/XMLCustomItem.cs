/*
 * Serializable node holding a text resource reference, an expression binding, a new-line string
 * and a frame, each mapped to a child element named after its property.
 */
using System;
using System.Xml.Serialization;

namespace Quest.PowerGUI.Configuration.Format
{
    [Serializable]
    public class XMLCustomItem
    {
        /// <summary>
        /// Backing field for Frame. Through XMLFrame.CustomItem a frame holds another
        /// XMLCustomItem, so items can nest to any depth.
        /// </summary>
        XMLFrame m_Frame;

        XMLText m_Text;
        public XMLText Text
        {
            get { return m_Text; }
            set { m_Text = value; }
        }

        XMLExpressionBinding m_ExpressionBinding;
        public XMLExpressionBinding ExpressionBinding
        {
            get { return m_ExpressionBinding; }
            set { m_ExpressionBinding = value; }
        }

        string m_NewLine;
        public string NewLine
        {
            get { return m_NewLine; }
            set { m_NewLine = value; }
        }

        public XMLFrame Frame
        {
            get { return m_Frame; }
            set { m_Frame = value; }
        }
    }
}
