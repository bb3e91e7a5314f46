/*
 * Serializable text resource reference whose assembly name, base name and resource id are written
 * as attributes of the element, not as child elements, because of the XmlAttribute markers. An
 * absent attribute leaves its property null.
 */
using System;
using System.Xml.Serialization;

namespace Quest.PowerGUI.Configuration.Format
{
    [Serializable]
    public class XMLText
    {
        string m_AssemblyName;
        [XmlAttribute("AssemblyName")]
        public string AssemblyName
        {
            get { return m_AssemblyName; }
            set { m_AssemblyName = value; }
        }

        string m_BaseName;
        [XmlAttribute("BaseName")]
        public string BaseName
        {
            get { return m_BaseName; }
            set { m_BaseName = value; }
        }

        string m_ResourceId;
        [XmlAttribute("ResourceId")]
        public string ResourceId
        {
            get { return m_ResourceId; }
            set { m_ResourceId = value; }
        }
    }
}
