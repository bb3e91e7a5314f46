/*
 * Root of the format configuration graph: XmlSerializer reads a Configuration element into three
 * untyped ArrayLists. Their XmlArrayItem attributes fix each item's element name and type, so
 * selection sets, controls and views come back as XMLSelectionSet, XMLControl and XMLView objects.
 */
using System;
using System.Collections;
using System.Xml.Serialization;

namespace Quest.PowerGUI.Configuration.Format
{
    [Serializable]
    [XmlRoot("Configuration")]
    public class XMLFmtConfiguration
    {
        /// <summary>
        /// Stays null when the SelectionSets element is absent, so code reading it needs a null
        /// check; the same holds for the other two lists.
        /// </summary>
        ArrayList m_SelectionSets;

        [XmlArray("SelectionSets")]
        [XmlArrayItem("SelectionSet", typeof(XMLSelectionSet))]
        public ArrayList SelectionSets
        {
            get { return m_SelectionSets; }
            set { m_SelectionSets = value; }
        }

        ArrayList m_Controls;
        [XmlArrayItem("Control", typeof(XMLControl))]
        [XmlArray("Controls")]
        public ArrayList Controls
        {
            get { return m_Controls; }
            set { m_Controls = value; }
        }

        ArrayList m_ViewDefinitions;
        [XmlArray("ViewDefinitions")]
        [XmlArrayItem("View", typeof(XMLView))]
        public ArrayList ViewDefinitions
        {
            get { return m_ViewDefinitions; }
            set { m_ViewDefinitions = value; }
        }
    }
}
