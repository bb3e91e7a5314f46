/*
 * Serializable named set of type names. The ArrayList holds plain strings, written as a TypeNames
 * element with one TypeName child per entry, in list order.
 */
using System;
using System.Collections;
using System.Xml.Serialization;

namespace Quest.PowerGUI.Configuration.Format
{
    [Serializable]
    public class XMLSelectionSet
    {
        string m_Name;
        public string Name
        {
            get { return m_Name; }
            set { m_Name = value; }
        }

        ArrayList m_TypeNames;
        [XmlArray("TypeNames")]
        [XmlArrayItem("TypeName", typeof(string))]
        public ArrayList TypeNames
        {
            get { return m_TypeNames; }
            set { m_TypeNames = value; }
        }
    }
}
