/*
 * Serializable wrapper holding one script-block string, which XmlSerializer writes as a
 * ScriptBlock child element.
 */
using System;
using System.Xml.Serialization;

namespace Quest.PowerGUI.Configuration.Format
{
    [Serializable]
    public class XMLExpressionBinding
    {
        string m_ScriptBlock;
        public string ScriptBlock
        {
            get { return m_ScriptBlock; }
            set { m_ScriptBlock = value; }
        }
    }
}
