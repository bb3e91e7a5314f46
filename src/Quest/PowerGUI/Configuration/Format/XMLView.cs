/*
 * Serializable view definition combining a name, the types or selection sets it is chosen by, an
 * optional grouping, and one control of four possible kinds.
 */
using System;
using System.Collections;
using System.Xml.Serialization;

namespace Quest.PowerGUI.Configuration.Format
{
    [Serializable]
    public class XMLView
    {
        string m_Name;
        public string Name
        {
            get { return m_Name; }
            set { m_Name = value; }
        }

        /// <summary>
        /// Items are written inside ViewSelectedBy: string items become TypeName elements, while
        /// SelectionSetName elements map with no explicit type.
        /// </summary>
        ArrayList m_ViewSelectedBy;
        [XmlArray("ViewSelectedBy")]
        [XmlArrayItem(typeof(string), ElementName = "TypeName")]
        [XmlArrayItem(ElementName = "SelectionSetName")]
        public ArrayList ViewSelectedBy
        {
            get { return m_ViewSelectedBy; }
            set { m_ViewSelectedBy = value; }
        }

        XMLGroupBy m_GroupBy;
        public XMLGroupBy GroupBy
        {
            get { return m_GroupBy; }
            set { m_GroupBy = value; }
        }

        /// <summary>
        /// The child element's name decides the runtime type, so CustomControl, TableControl,
        /// ListControl or WideControl each yield the matching class. On writing, the object's type
        /// picks the element name.
        /// </summary>
        object m_Control;
        [XmlElement(typeof(XMLCustomControl), ElementName = "CustomControl")]
        [XmlElement(typeof(XMLTableControl), ElementName = "TableControl")]
        [XmlElement(typeof(XMLListControl), ElementName = "ListControl")]
        [XmlElement(typeof(XMLWideControl), ElementName = "WideControl")]
        public object Control
        {
            get { return m_Control; }
            set { m_Control = value; }
        }
    }
}
