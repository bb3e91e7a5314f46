/*
 * One serialized extension entry: its Guid is written as the ID attribute and its XElement inside
 * a Content element.
 */
using System;
using System.Xml.Serialization;
using System.Xml.Linq;

namespace Quest.PowerGUI.Configuration
{
    [Serializable]
    public class XMLExtensionPair
    {
		[XmlAttributeAttribute("ID")]
        public Guid ID
        {
            get;
            set;
        }

        [XmlElement("Content")]
        public XElement Content
        {
            get;
            set;
        }

        public XMLExtensionPair()
        {
        }               
    }
}
