using System;
using System.Xml.Serialization;
using System.Collections;

namespace Quest.PowerGUI.Configuration.XML
{
	/// <summary>
	/// XML shape of a command: its name is the "name" attribute and each parameter is written as a
	/// "parameter" element inside "parameters".
	/// </summary>
	[Serializable()]
	public class XMLCommand
	{
		// ---------------------------------------------------
		// Private member variables
		// ---------------------------------------------------

		private string	m_Name;
        private bool m_NotPrompted = false;
		/// <summary>
		/// The list is created here and has no setter, so XmlSerializer fills this same instance on
		/// load and the list is never null.
		/// </summary>
		private ArrayList	m_Parameters	= new ArrayList();

		public XMLCommand()
		{
		}

		// ---------------------------------------------------
		// Public Properties
		// ---------------------------------------------------

		/// <summary>
		/// Gets or sets the command's name
		/// </summary>
		[XmlAttributeAttribute("name")]
		public string Name
		{
			get { return m_Name; }
			set { m_Name = value; }
		}

		/// <summary>
		/// Gets command's parameters
		/// </summary>
		[XmlArray("parameters"), XmlArrayItem("parameter", typeof(XMLCommandParameter))]
		public ArrayList Parameters
		{
			get { return m_Parameters; }
		}

        /// <summary>
        /// Gets or sets prompted option for command
        /// </summary>
        [XmlAttributeAttribute("notprompted")]
        public bool NotPrompted
        {
            get { return m_NotPrompted; }
            set { m_NotPrompted = value; }
        }
	}



	/// <summary>
	/// Adds built-in flag, synopsis and snap-in name to a command; XMLValueItem writes it as
	/// "commandinfo" rather than "command".
	/// </summary>
	[Serializable]
	public class XMLCommandInfo : XMLCommand
	{
		public XMLCommandInfo()
		{
		}


		#region Properties

		/// <summary>
		/// Gets or sets builtin option for command
		/// </summary>
		[XmlAttributeAttribute("builtin")]
		public bool BuiltIn
		{
			get
			{
				return m_BuiltIn;
			}
			set
			{
				m_BuiltIn = value;
			}
		}
		/// <summary>
		/// Gets or sets synopsis for command
		/// </summary>
		[XmlAttributeAttribute("synopsis")]
		public string Synopsis
		{
			get
			{
				return m_Synopsis;
			}
			set
			{
				m_Synopsis = value;
			}
		}
		/// <summary>
		/// Gets or sets snapInName for command
		/// </summary>
		[XmlAttributeAttribute("snapInName")]
		public string SnapInName
		{
			get
			{
				return m_SnapInName;
			}
			set
			{
				m_SnapInName = value;
			}
		}

		#endregion Properties


		#region Memebrs

		private bool m_BuiltIn;
		private string m_SnapInName;
		private string m_Synopsis;

		#endregion Members
	}
}
