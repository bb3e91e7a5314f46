/*
 * Holds a script's text and serializes it as a CDATA section, so the script goes into the XML
 * without escaping. The Script property and the IItemData methods read and write the same field.
 */
using System;
using System.Xml;
using System.Xml.Serialization;

namespace Quest.PowerGUI.Configuration.XML
{
    [Serializable]
	public class XMLScript : IItemData
	{
		public XMLScript()
		{
		}

        #region Properties
        [XmlAnyElement]
        public XmlCDataSection Data
        {
            get
            {
                XmlDocument doc = new XmlDocument();
                // The new XmlDocument is needed only as the factory that creates the CDATA node.
                return doc.CreateCDataSection(m_Script);
            }
            set
            {
                m_Script = value.Data;
            }
        }
        
        [XmlIgnore]
        public string Script {
            get { return m_Script; }
            set { m_Script = value; }
        }
		#endregion Properties

		#region IItemData Members
		public string GetDataAsString()
		{
			return m_Script;
		}

		public void SetDataAsString(string data)
		{
			m_Script = data;
		}

		#endregion


		#region Memebrs
		private string m_Script;
		#endregion Members
	}
}
