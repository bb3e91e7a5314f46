using System;
using System.Xml.Serialization;
using System.Collections.Generic;

namespace Quest.PowerGUI.Configuration.XML
{
	/// <summary>
	/// One entry of a multi-value list, written as an "item" element that carries a "value"
	/// attribute.
	/// </summary>
	[Serializable]
	public class XMLCommandParameterValue
	{
		public XMLCommandParameterValue()
		{
		}
        
        public XMLCommandParameterValue(string val)
        {
            m_Value = val;
        }

		/// <summary>
		/// Gets prr sets Value for parameter
		/// </summary>
		[XmlAttributeAttribute("value")]
		public string Value
		{
			get{ return m_Value;}
			set{ m_Value = value;}
		}
        
		private string m_Value;       
	}

	/// <summary>
	/// Contains data for command parameter
	/// </summary>
	[Serializable]
	public class XMLCommandParameter
	{
        /// <summary>
        /// Compared without regard to case by the Type getter.
        /// </summary>
        private const string SWITCH_TYPE = "SwitchParameter";
		private string m_Name;
		private string m_Value;
		private XMLCommandParameterValue [] m_Values;
		private string m_Type;
		private string m_DefaultValue;
		private string m_Required;
		private string m_Position;
		private string m_PipelineInput;
		private string m_MultipleValues;
		private string m_WildcardChars;
		private string m_Description;
        private string m_Prompted;

		public XMLCommandParameter()
		{
		}

		/// <summary>
		/// Gets or sets Name for parameter
		/// </summary>
		[XmlAttributeAttribute("name")]
		public string Name
		{
			get
			{
				return m_Name;
			}
			set
			{
				m_Name = value;
			}
		}
		
		/// <summary>
		/// Gets or sets Value for parameter
		/// </summary>
		[XmlAttributeAttribute("value")]
		public string Value_
		{
			get
			{
				return m_Value;
			}
			set
			{
				m_Value = value;
			}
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
        /// Gets parapeter values as string array
        /// </summary>
        public string[] GetValuesAsStringArray()
        {
            // Returns null rather than an empty array when there are no values, so callers must
            // check for null.
            string[] ret = null;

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
        public void SetValuesFromStringArray(string[] values)
        {
            // Clears the single value first, so after this call a parameter holds either a value
            // list or nothing, never both.
            m_Value = null;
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

		/// <summary>
		/// Gets or sets Type for parameter
		/// </summary>
		[XmlAttributeAttribute("type")]
		public string Type_
		{
			get
			{
				return m_Type;
			}
			set
			{
				m_Type = value;
			}
		}
        /// <summary>
        /// Gets or sets type of the property
        /// </summary>
        [XmlIgnore]
        public string Type
        {
            get
            {
                // Only a switch parameter that has a value set reports the full SwitchParameter
                // type name; with no value it reports the stored short name. For example, m_Type
                // "switchparameter" with m_Value "true" gives
                // "System.Management.Automation.SwitchParameter".
                if (!string.IsNullOrEmpty(m_Value) &&
                    !string.IsNullOrEmpty(m_Type) &&
                    string.Compare(m_Type, SWITCH_TYPE, true) == 0)
                {
                    return "System.Management.Automation.SwitchParameter";
                }
                else
                {
                    return m_Type;
                }
            }
            // Writes the same field as Type_, which is the serialized form.
            set
            {
                m_Type = value;
            }
        }
        /// <summary>
		/// Gets or sets DefaultValue for parameter
		/// </summary>
		[XmlAttributeAttribute("defaultValue")]
		public string DefaultValue
		{
			get
			{
				return m_DefaultValue;
			}
			set
			{
				m_DefaultValue = value;
			}
		}
		/// <summary>
		/// Gets or sets Required for parameter
		/// </summary>
		[XmlAttributeAttribute("required")]
		public string Required
		{
			get
			{
				return m_Required;
			}
			set
			{
				m_Required = value;
			}
		}
		/// <summary>
		/// Gets or sets Position for parameter
		/// </summary>
		[XmlAttributeAttribute("position")]
		public string Position
		{
			get
			{
				return m_Position;
			}
			set
			{
				m_Position = value;
			}
		}
		/// <summary>
		/// Gets or sets PipelineInput for parameter
		/// </summary>
		[XmlAttributeAttribute("pipelineInput")]
		public string PipelineInput
		{
			get
			{
				return m_PipelineInput;
			}
			set
			{
				m_PipelineInput = value;
			}
		}
		/// <summary>
		/// Gets or sets MultipleValues for parameter
		/// </summary>
		[XmlAttributeAttribute("multipleValues")]
		public string MultipleValues
		{
			get
			{
				return m_MultipleValues;
			}
			set
			{
				m_MultipleValues = value;
			}
		}
		/// <summary>
		/// Gets or sets WildcardChars for parameter
		/// </summary>
		[XmlAttributeAttribute("wildcardChars")]
		public string WildcardChars
		{
			get
			{
				return m_WildcardChars;
			}
			set
			{
				m_WildcardChars = value;
			}
		}
		/// <summary>
		/// Gets or sets Description for parameter
		/// </summary>
		[XmlAttributeAttribute("description")]
		public string Description
		{
			get
			{
				return m_Description;
			}
			set
			{
				m_Description = value;
			}
		}

        /// <summary>
        /// Gets or sets Prompted for parameter
        /// </summary>
        [XmlAttributeAttribute("prompted")]
        public string Prompted
        {
            get
            {
                return m_Prompted;
            }
            set
            {
                m_Prompted = value;
            }
        }        
	}
}
