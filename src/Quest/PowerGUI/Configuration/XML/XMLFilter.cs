/*
 * Serializable filter condition. The base class keeps left and right parts, and the derived filter
 * adds field, type, operator and a list of values. The values are stored as
 * XMLCommandParameterValue items, so XmlSerializer writes each one as an item element with a value
 * attribute. The ignored Values property converts between that storage and plain strings.
 */
using System;
using System.Collections.Generic;
using System.Xml.Serialization;
using System.Linq;

namespace Quest.PowerGUI.Configuration.XML
{
    [Serializable]
    public class XMLFilterOld
    {
        private string m_LeftPart;
        private string m_RightPart;

        [XmlAttributeAttribute("leftpart")]
        public string LeftPart
        {
            get { return m_LeftPart; } set { m_LeftPart = value; }
        }
        [XmlAttributeAttribute("rightpart")]
        public string RightPart
        {
            get { return m_RightPart; }
            set { m_RightPart = value; }
        }
    }

    [Serializable]
    public class XMLFilter : XMLFilterOld
    {
        private XMLCommandParameterValue[] m_Values;

        [XmlAttribute("field")]
        public string @field
        {
            get; set;
        }

        [XmlAttribute("type")]
        public string type
        {
            get; set;
        }

        [XmlAttribute("operator")]
        public string Operator
        {
            get; set;
        }
        /// <summary>
		/// Gets prr sets Value for parameter
		/// </summary>
		[XmlArray("values")]
		[XmlArrayItem("item", typeof(XMLCommandParameterValue))]
		public XMLCommandParameterValue [] Values_
		{
			get
			{
				return m_Values;
			}
			set
			{
				m_Values = value;
			}
		}
        /// <summary>
        /// String view of Values_ for code; each read builds a new array, so editing the returned
        /// array does not change the filter.
        /// </summary>
        [XmlIgnore]
        public string[] Values
        {
            get
            {
                return GetValuesAsStringArray();
            }
            set
            {
                SetValuesFromStringArray(value);
            }
        }

      
        /// <summary>
        /// Gets parapeter values as string array
        /// </summary>
        private string[] GetValuesAsStringArray()
        {
            string[] ret = null;

            // Null or empty storage reads back as null, not as an empty array.
            if (m_Values != null && m_Values.Length > 0)
            {
                List<string> lst = new List<string>();
                foreach (XMLCommandParameterValue param in m_Values)
                {
                    lst.Add(param.Value);
                }

                ret = lst.ToArray();
            }

            return ret;
        }

        /// <summary>
        /// Fills parameter with given values.
        /// </summary>
        private void SetValuesFromStringArray(string[] values)
        {
            // Null or empty input stores null; for example {"a","b"} stores two value items
            // holding "a" and "b" in that order.
            if (values != null && values.Length > 0)
            {
                List<XMLCommandParameterValue> lst = new List<XMLCommandParameterValue>();
                foreach (string val in values)
                {
                    lst.Add(new XMLCommandParameterValue(val));
                }
                m_Values = lst.ToArray();
            }
            else
            {
                m_Values = null;
            }
        }
    }
}
