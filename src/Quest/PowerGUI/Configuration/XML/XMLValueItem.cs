/*
 * Serializable tree member that maps ItemBase state to XML. The id, type, return type, predefined
 * flag and result view are written as attributes, and the value, default action, power packs,
 * chart preset and icon as elements. Most wrappers turn empty or default values into null so
 * XmlSerializer omits them, and turn the text back into typed values on load. The id, type, return
 * type and icon setters raise both change notifications only when the stored value differs from
 * the previous one.
 */
using System;
using System.Xml.Serialization;

using Quest.PowerGUI.Engine.Shared;
using System.Linq;

namespace Quest.PowerGUI.Configuration.XML
{
	[Serializable]
	/// <summary>
	/// Encapsulates member of tree.
	/// </summary>
	public class XMLValueItem : ItemBase
	{
		/// <summary>
		/// Backing field for Value; the XmlElement list on Value chooses the element name from the
		/// runtime type, so for example an XMLScript is written as a script element.
		/// </summary>
		private object m_Value;

		public XMLValueItem(): base()
        {			
        }
        /// <summary>
		/// Creates copy. 
		/// </summary>
        public XMLValueItem(IItem from)
            : base(from)
        {		
        }
		/// <summary>
		/// String presentation of id attribute
		/// </summary>
		[XmlAttribute("id")]
		public string IDString
		{
			get
            {
                // Guid.Empty is written as no id attribute.
                return this.m_ID.Equals(Guid.Empty)
                    ? null
                    : this.m_ID.ToString();
			}
			set
			{
                // The previous ID is kept before m_ID is replaced so that notifications fire only
                // on a real change; new Guid throws when the text is not a Guid.
                var preId = ID;
				this.m_ID = new Guid(value);
                if (preId != ID)
                {
                    OnPropertyChanged("ID");
                    OnItemPropertyChanged("ID");
                }
			}
		}

		/// <summary>
        /// Gets value.
        /// </summary>
		[XmlElement(typeof(string), ElementName="value"),
		XmlElement(typeof(XMLCommand), ElementName="command"),
		XmlElement(typeof(XMLScript), ElementName="script"),
		XmlElement(typeof(XMLFilter), ElementName="filter"),
        XmlElement(typeof(XMLContainer), ElementName = "container"),
		XmlElement(typeof(XMLCommandInfo), ElementName="commandinfo"),
		XmlElement(typeof(XMLValueItem), ElementName="item")]
        public override object Value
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
		/// Gets type of item.
		/// </summary>
        [XmlAttribute("type")]
		public string StringType
		{
			get
            {
                // Format is "NodeType@Type" with the default NodeType prefix left out, unless the
                // type itself holds "@". For example, a NodeType named X with type "Foo" gives
                // "X@Foo"; the default NodeType with "Foo" gives "Foo".
                string type = (NodeType == default(NodeTypeEnum) && (m_Type == null || !m_Type.Contains("@")) ? string.Empty : NodeType + "@") + m_Type;
                // Results that are empty or only whitespace become null so the attribute is
                // dropped; all other results are trimmed.
                return !string.IsNullOrEmpty(type) && !string.IsNullOrEmpty(type.Trim())
                    ? type.Trim()
                    : null;
			}
			set
			{
                var type = m_Type;
                if (!string.IsNullOrEmpty(value))
                {
                    // The text is split on every "@": the first part names the node type and the
                    // rest is joined back, so "X@a@b" gives node type X and type "a@b".
                    string[] parts = value.Split(new[] { "@" }, StringSplitOptions.None);
                    if (parts.Length > 1)
                    {
                        // Enum.Parse throws when the part before the first "@" is not a
                        // NodeTypeEnum name.
                        NodeType = (NodeTypeEnum)Enum.Parse(typeof(NodeTypeEnum), parts[0]);
                        m_Type = string.Join("@", parts, 1, parts.Length - 1);
                    }
                    else
                    {
                        // Without "@", text that To turns into a NodeTypeEnum changes only the
                        // node type and keeps the old m_Type; any other text becomes the type
                        // under the default node type.
                        NodeTypeEnum? nodeType = parts[0].To<NodeTypeEnum?>();
                        if (!nodeType.HasValue)
                        {
                            m_NodeType = default(NodeTypeEnum);
                            m_Type = value;
                        }
                        else
                        {
                            m_NodeType = nodeType.Value;
                        }
                    }
                }
                else
                {
                    // Null or empty text sets the type directly and leaves the node type
                    // unchanged.
                    m_Type = value;
                }
                // Only m_Type is compared, so a change to the node type alone raises no
                // notification here.
                if (type != m_Type)
                {
                    OnPropertyChanged("Type");
                    OnItemPropertyChanged("Type");
                }
			}
		}
        /// <summary>
        /// gets or sets command name.
        /// </summary>
        [XmlElement("DefaultActionID", typeof(string))]
        public string DefaultActionID_
        {
            get
            {
                var defId = DefaultActionID;
                return defId.Equals(Guid.Empty)
                    ? null
                    : DefaultActionID.ToString();
            }
            set
            {
                // Null, empty or text that is not a Guid all become Guid.Empty, which the getter
                // then writes as no element.
                if (!string.IsNullOrEmpty(value))
                {
                    try
                    {
                        Guid id = new Guid(value);
                        DefaultActionID = id;
                    }
                    catch (Exception)
                    {
                        DefaultActionID = Guid.Empty;
                    }
                }
                else
                {
                    DefaultActionID = Guid.Empty;
                }
            }
        }

        /// <summary>
        /// gets or sets power pack ids.
        /// </summary>
        [XmlArrayItem("id", typeof(Guid), IsNullable = false)]
        [XmlArray("PowerPackIDs")]
        public Guid[] PowerPackIDs_
        {
            get
            {
                // A missing or empty list is omitted from the output.
                return (m_PowerPackIDs != null && m_PowerPackIDs.Count > 0)
                    ? m_PowerPackIDs.ToArray()
                    : null;
            }
            set
            {
                // Each set builds a new PowerpackIDList from the deserialized array.
                m_PowerPackIDs = new PowerpackIDList(value);
            }
        }

        /// <summary>
        /// gets information whether the item is predefined
        /// </summary>
        [XmlAttribute("predefined")]
        public string PredefinedString
        {
            get
            {
                // Always written, as "True" or "False".
                return Predefined.ToString();
            }
            set
            {
                // A missing attribute means false; any other text must be a bool or bool.Parse
                // throws.
                Predefined = !string.IsNullOrEmpty(value)
                    && bool.Parse(value);
            }
        }

        /// <summary>
        /// gets or sets ResultView
        /// </summary>
        [XmlAttribute("ResultView")]
        public string ResultViewString
        {
            get
            {
                // A non-empty view is written as comma-separated ids; an empty one is written as
                // "" when IsInitted is set, and omitted otherwise.
                return !ResultView.ToList().IsNullOrEmpty()
                    ? string.Join(",", ResultView
                        .ToList()
                        .Select(x => x.ToString())
                        .ToArray())
                    : ((ResultView.IsInitted)
                        ? string.Empty
                        : null
                    );
            }
            set
            {
                // Split is called before any check, so this setter expects non-null text.
                string[] temp = value.Split(new[] { "," }, StringSplitOptions.None);
                // A single older-format name is tried first; otherwise "" gives an initialised
                // empty view and any other text is read as comma-separated Guids, where each part
                // must be a Guid or new Guid throws.
                this.m_ResultView = ParseAsPrevFormatResultView(temp) ??
                        (value == string.Empty
                            ? new ResultViewEnum(true)
                            : new ResultViewEnum(temp.Select(x => new Guid(x)).ToList())
                        );
            }
        }

        /// <summary>
        /// Reads a one-element array as an older single-name result view and maps it to an ordered
        /// list of part ids, for example TableChart to the result part then the chart part, and
        /// None to an initialised empty view. It returns null when the array does not hold such a
        /// name, so the caller falls back to parsing Guids.
        /// </summary>
        private ResultViewEnum ParseAsPrevFormatResultView(string[] temp)
        {
            if (temp != null && temp.Count() == 1)
            {
                ResultViewEnumPrevVersion? prevVersion = temp[0].To<ResultViewEnumPrevVersion?>();
                if (prevVersion.HasValue)
                {
                    switch (prevVersion.Value)
                    {
                        case ResultViewEnumPrevVersion.Chart:
                            return new ResultViewEnum(new[] { SettingsManager.ID_ChartPart }.ToList());
                        case ResultViewEnumPrevVersion.ChartTable:
                            return new ResultViewEnum(new[] { SettingsManager.ID_ChartPart, SettingsManager.ID_RESULTPART }.ToList());
                        case ResultViewEnumPrevVersion.Table:
                            return new ResultViewEnum(new[] { SettingsManager.ID_RESULTPART }.ToList());
                        case ResultViewEnumPrevVersion.TableChart:
                            return new ResultViewEnum(new[] { SettingsManager.ID_RESULTPART, SettingsManager.ID_ChartPart }.ToList());
                        case ResultViewEnumPrevVersion.None:
                            return new ResultViewEnum(true);
                        default:
                            throw new ArgumentOutOfRangeException();
                    }
                }
            }
            return null;
        }


        /// <summary>
        /// String presentation of chart preset attribute
        /// </summary>
        [XmlElement("ChartPresetID", typeof(string))]
        public string ChartPresetID_
        {
            get
            {
                var presetId = ChartPresetID;
                return !presetId.Equals(Guid.Empty)
                    ? ChartPresetID.ToString()
                    : null;
            }
            set
            {
                // Same rules as DefaultActionID_, but the result goes straight into
                // m_ChartPresetID rather than through the property.
                if (!string.IsNullOrEmpty(value))
                {
                    try
                    {
                        Guid id = new Guid(value);
                        m_ChartPresetID = id;
                    }
                    catch (Exception)
                    {
                        m_ChartPresetID = Guid.Empty;
                    }
                }
                else
                {
                    m_ChartPresetID = Guid.Empty;
                }
            }
        }

        /// <summary>
        /// Gets return type of item.
        /// </summary>
        [XmlAttribute("returntype")]
        public string StringReturnType
        {
            get
            {
                // A return type that IsNullOrEmpty reports as empty is written as no attribute.
                return !ItemReturnType.IsNullOrEmpty(m_ReturnType)
                    ? m_ReturnType.ReturnString : null;
            }
            set
            {
                var returnType = ReturnType;
                // The ItemReturnType object is created on first set, so even setting null leaves a
                // non-null m_ReturnType that holds the null string.
                if (m_ReturnType == null)
                {
                    m_ReturnType = new ItemReturnType();
                }
                m_ReturnType.ReturnString = value;
                // The old ReturnType is kept from before the string change so the two can be
                // compared.
                if (returnType != ReturnType)
                {
                    OnPropertyChanged("ReturnType");
                    OnItemPropertyChanged("ReturnType");
                }
            }
        }

        /// <summary>
        /// base64 presentation of icon attribute
        /// </summary>
        [XmlElement("IconB64")] 
        public string IconB64
        {
            get
            {
                // The icon is written as base64 text, or omitted when there is none.
                return m_Icon == null
                    ? null
                    : m_Icon.ToBase64String();
            }
            set
            {
                var icon = m_Icon;
                if (!string.IsNullOrEmpty(value))
                {
                    // Any non-empty text replaces m_Icon with a new CustomIcon filled from the
                    // base64 data.
                    m_Icon = new CustomIcon();
                    m_Icon.FromBase64String(value);
                }
                else
                {
                    m_Icon = null;
                }
                if (icon != m_Icon)
                {
                    OnPropertyChanged("Icon");
                    OnItemPropertyChanged("Icon");
                }
            }
        }
	}
}
