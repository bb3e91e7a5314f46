/*
 * Root configuration element, a container that also carries extension data as XML fragments keyed
 * by Guid. XmlSerializer sees this data only through the Extension array, which is converted to
 * and from the ignored ExtensionsData sequence.
 */
using System;
using System.Linq;
using System.Xml.Serialization;
using System.Collections.Generic;
using System.Xml.Linq;
using Quest.PowerGUI.Engine.Shared;

namespace Quest.PowerGUI.Configuration.XML
{
	[Serializable]
	[XmlRoot("configuration", Namespace="")]
    public class XMLConfiguration : XMLContainer, IExtensionContainer
	{
        #region Constructors
        
        public XMLConfiguration() : base()
		{}
        #endregion

        #region Properties
        [XmlArray("Extensions")]
        [XmlArrayItem("Extension", typeof(XMLExtensionPair))]
        public XMLExtensionPair[] XMLExtensionItems
        {
            get
            {
                // No extension data gives null, so the Extensions element is left out of the
                // output.
                if (ExtensionsData == null || ExtensionsData.Count() == 0)
                {
                    return null;
                }
                // Each key and value pair becomes a new XMLExtensionPair, with the XElement passed
                // along by reference.
                return ExtensionsData.Select(x => new XMLExtensionPair()
                {
                    ID = x.Key,
                    Content = x.Value
                }).ToArray();
            }
            set
            {
                // A null array leaves ExtensionsData as it was instead of clearing it.
                if (value != null)
                ExtensionsData = value.Select(x => new KeyValuePair<Guid, XElement>(x.ID, x.Content)).ToList();
            }
        }
        
        [XmlIgnore]
        public IEnumerable<KeyValuePair<Guid, XElement>> ExtensionsData { get; set;}
        #endregion
    }
}
