/*
 * Serializable grouping description holding a property name and a custom control name, each
 * written as a child element named after its property.
 */
using System;
using System.Xml.Serialization;

namespace Quest.PowerGUI.Configuration.Format
{
    [Serializable]
    public class XMLGroupBy
    {
        string m_PropertyName;
        public string PropertyName
        {
            get { return m_PropertyName; }
            set { m_PropertyName = value; }
        }

        string m_CustomControlName;
        public string CustomControlName
        {
            get { return m_CustomControlName; }
            set { m_CustomControlName = value; }
        }
    }
}
