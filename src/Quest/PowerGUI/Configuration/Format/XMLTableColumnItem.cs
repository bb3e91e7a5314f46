/*
 * Serializable table cell description with a property name, a script block and a format string.
 * Each is an independent optional string element, and nothing here checks which of them are set.
 */
using System;

namespace Quest.PowerGUI.Configuration.Format
{
    [Serializable]
    public class XMLTableColumnItem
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
