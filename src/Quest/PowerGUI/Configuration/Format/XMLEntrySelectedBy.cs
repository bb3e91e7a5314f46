/*
 * Serializable selector whose single object-typed value is written as either a TypeName or a
 * SelectionSetName element.
 */
using System;
using System.Xml.Serialization;

namespace Quest.PowerGUI.Configuration.Format
{
    [Serializable]
    public class XMLEntrySelectedBy
    {
        object m_SelectedBy;

        /// <summary>
        /// A TypeName element is read as a string. The second attribute gives no type, so
        /// SelectionSetName maps to the property's declared object type.
        /// </summary>
        [XmlElement(typeof(string), ElementName = "TypeName")]
        [XmlElement(ElementName = "SelectionSetName")]
        public object SelectedBy
        {
            get { return m_SelectedBy; }
            set { m_SelectedBy = value; }
        }
    }
}
