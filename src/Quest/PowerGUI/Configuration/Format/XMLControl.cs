/*
 * Serializable holder pairing a name with an XMLCustomControl. Neither property has an XML
 * attribute, so XmlSerializer maps each one to a child element named after it.
 */
using System;
using System.Xml.Serialization;

namespace Quest.PowerGUI.Configuration.Format
{
    [Serializable]
    public class XMLControl
    {
        string m_Name;
        public string Name
        {
            get { return m_Name; }
            set { m_Name = value; }
        }

        XMLCustomControl m_CustomControl;
        public XMLCustomControl CustomControl
        {
            get { return m_CustomControl; }
            set { m_CustomControl = value; }
        }

    }
}
