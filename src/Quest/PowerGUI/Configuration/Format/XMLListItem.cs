/*
 * Serializable list item carrying one property name, written as a PropertyName child element.
 */
using System;
using System.Xml.Serialization;

namespace Quest.PowerGUI.Configuration.Format
{
    [Serializable]
    public class XMLListItem
    {
        string m_PropertyName;
        public string PropertyName
        {
            get { return m_PropertyName; }
            set { m_PropertyName = value; }
        }
    }
}
