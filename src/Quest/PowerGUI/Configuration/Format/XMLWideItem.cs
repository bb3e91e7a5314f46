/*
 * Serializable wide item with property name, script block and format string values, each an
 * optional string child element. The class itself enforces no choice between property name and
 * script block.
 */
using System;

namespace Quest.PowerGUI.Configuration.Format
{
    [Serializable]
    public class XMLWideItem
    {
        string m_PropertyName;
        public string PropertyName
        {
            get { return m_PropertyName; }
            set { m_PropertyName = value; }
        }

        string m_ScriptBlock;
        public string ScriptBlock
        {
            get { return m_ScriptBlock; }
            set { m_ScriptBlock = value; }
        }

        string m_FormatString;
        public string FormatString
        {
            get { return m_FormatString; }
            set { m_FormatString = value; }
        }
    }
}
