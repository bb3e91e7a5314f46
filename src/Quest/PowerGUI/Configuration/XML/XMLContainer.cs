/*
 * Serializable tree container that holds child items, action settings (required selection, where
 * results are displayed, target object types) and a default flag. XmlSerializer reaches this state
 * through string and array wrapper properties, which turn empty or None values into null so their
 * attributes and elements are left out. Code uses the typed properties marked XmlIgnore instead.
 * Copying goes through the IItem constructor or CreateCopy: each first takes the base item data,
 * then the action settings and the default flag when the source supports them.
 */
using System;
using System.Xml.Serialization;
using System.Collections;
using System.Collections.Generic;
using System.Linq;

namespace Quest.PowerGUI.Configuration.XML
{
    /// <summary>
    /// Extended XMLValueItem with Container specific properties
    /// </summary>
    [Serializable]
    public class XMLContainer : XMLValueItem, IContainer, IActionItem, IActionItemConverter
    {
        #region Data
        /// <summary>
        /// Backing value for IActionItemConverter.IsDefault; IsDefault_ can set it during load but
        /// never writes it out.
        /// </summary>
        private bool m_sIsDefault;
        /// <summary>
        /// Child items; IEasyContainer.Items hands out this same list, and XMLItems exposes it as
        /// an array.
        /// </summary>
        private List<IItem> m_Items = new List<IItem>();
        /// <summary>
        /// Backing store for both Types and ListTypes; the list instance is never replaced, only
        /// cleared and refilled.
        /// </summary>
        private List<string> _lstTypes = new List<string>();
        #endregion % Data %

        #region Constructors
        public XMLContainer()
        {
        }

        /// <summary>
        /// Creates copy. 
        /// </summary>
        public XMLContainer(IItem from)
            : base(from)
        {
            // Action settings are copied only from an IActionItem source and the default flag only
            // from an IActionItemConverter; any other source leaves them at their defaults.
            IActionItem to = from as IActionItem;
            if (to != null)
            {
                this.RequireSelection = to.RequireSelection;
                this.DisplayResults = to.DisplayResults;
                // ListTypes copies the source's types, so the two items do not share one list.
                ListTypes = to.ListTypes;
            }
            IActionItemConverter toConverted = from as IActionItemConverter;
            if (toConverted != null)
            {
                m_sIsDefault = toConverted.IsDefault;
            }
        }
        #endregion % Constructors %

        #region Properties
        /// <summary>
        /// Gets or sets items from container
        /// </summary>
        [XmlArray("items")]
        [XmlArrayItem("item", typeof(XMLValueItem))]
        [XmlArrayItem("container", typeof(XMLContainer))]
        public object[] XMLItems
        {
            get
            {
                // No children gives null, so the items element is omitted.
                if (m_Items.Count == 0)
                {
                    return null;
                }
                return m_Items.ToArray();
            }
            set
            {
                // Only null or empty input clears the list; any other input is appended to the
                // existing children.
                if (value == null || value.Length == 0)
                {
                    m_Items.Clear();
                    return;
                }
                // Each element is cast to IItem, so an element that does not implement it throws
                // InvalidCastException.
                foreach (IItem val in value)
                {
                    m_Items.Add(val);
                }
            }
        }
        /// <summary>
        /// selected objects
        /// </summary>
        [XmlAttribute("RequireSelection")]
        public string RequireSelectionString
        {
            // None is written as no attribute; any other value is written as its enum name.
            get { return RequireSelection != Quest.PowerGUI.Configuration.XML.RequireSelection.None ? RequireSelection.ToString() : null; }
            // Enum.Parse needs a name defined in RequireSelection and throws on anything else.
            set { RequireSelection = (RequireSelection)Enum.Parse(typeof(RequireSelection), value); }
        }

        /// <summary>
        /// where results can be displayed
        /// </summary>
        [XmlAttribute("DisplayResults")]
        public string DisplayResultsString
        {
            get { return DisplayResults != Quest.PowerGUI.Configuration.XML.DisplayResults.None ? DisplayResults.ToString() : null; }
            set { DisplayResults = (DisplayResults)Enum.Parse(typeof(DisplayResults), value); }
        }

        /// <summary>
        /// gets or sets types of the objects for which actionitem will be used
        /// </summary>
        [XmlArray("Types", IsNullable=false), XmlArrayItem("type", typeof(string), IsNullable=false)]
        public string[] Types
        {
            get
            {
                // An empty type list serializes as null, so the Types element is omitted.
                if (_lstTypes.Count == 0)
                {
                    return null;
                }
                return _lstTypes.ToArray();
            }
            set
            {
                // Clearing first means null or empty input leaves no types rather than keeping the
                // old ones.
                _lstTypes.Clear();
                if (value != null && value.Length > 0)
                {
                    _lstTypes.AddRange(value);
                }
            }
        }
        [XmlAttribute("IsDefault")]
        public string IsDefault_
        {
            // Always null, so IsDefault is accepted on load but never written.
            get { return null; }
            // Null or empty text means false; any other text must be a bool such as "true" or
            // "False", or bool.Parse throws.
            set { m_sIsDefault = !string.IsNullOrEmpty(value) && bool.Parse(value); }
        }

        [XmlIgnore]
        IList<IItem> IEasyContainer.Items
        {
            // Callers get the live list, so adding or removing through it changes this container's
            // children.
            get { return m_Items; }
        }

        [XmlIgnore]
        public Quest.PowerGUI.Configuration.XML.RequireSelection RequireSelection
        {
            get;
            set;
        }
        [XmlIgnore]
        public Quest.PowerGUI.Configuration.XML.DisplayResults DisplayResults
        {
            get;
            set;
        }
        [XmlIgnore]
        public List<string> ListTypes
        {
            get { return _lstTypes; }
            set
            {
                // The elements are copied into the existing list, so later changes to the passed
                // list do not reach this item.
                _lstTypes.Clear();
                if (value != null && value.Count > 0)
                {
                    _lstTypes.AddRange(value);
                }
            }
        }
        #endregion % Proeprties %

        #region IActionItemConverter
        bool IActionItemConverter.IsDefault
        {
            get { return m_sIsDefault; }
            set { m_sIsDefault = value; }
        }
        #endregion

        #region IItem implentation
        /// <summary>
        /// Fills this instance in place from item and returns it; bSilent is only passed on to the
        /// base copy.
        /// </summary>
        public override IItem CreateCopy(IItem item, bool bSilent)
        {
            base.CreateCopy(item, bSilent);
            IActionItem from = item as IActionItem;
            if (from != null)
            {
                this.RequireSelection = from.RequireSelection;
                this.DisplayResults = from.DisplayResults;
                // The setter copies the clone's elements into this item's own list.
                this.ListTypes = from.ListTypes.Clone();              
            }
            IActionItemConverter fromConverted = item as IActionItemConverter;
            if (fromConverted != null)
            {
                (this as IActionItemConverter).IsDefault = fromConverted.IsDefault;
            }
            return this;
        }
        #endregion
    }
}
