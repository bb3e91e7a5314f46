/*
 * Loads settings once from the appParams configuration section and from hwphone.txt, and exposes
 * them through static getters. A single private instance is built when the type initializes: its
 * constructor parses the section values and then calls ReadTxtData, so every getter returns values
 * fixed at that moment. Only dPartnerWorkFolder can be set, and it lives in a static field outside
 * the instance.
 */
using System;
using System.Collections.Specialized;
using System.Configuration;
using System.Windows.Forms;
using System.IO;

namespace D_Partner.Configuration
{
	public class Config
	{
		/// <summary>
		/// Built during type initialization, so any exception from the constructor reaches callers
		/// wrapped in a TypeInitializationException on their first access to a static member.
		/// </summary>
		private static Config instance = new Config();
		private NameValueCollection values;
        private static string _dPartnerWorkFolder = "";
        private string tkno;
        private string apreceivetimeout;
        private int pagesize;
        private int timeout;
        private bool logmsg;
        private string showmsg;
        private string isopens;

        public static string TkNo
        {
            get
            {
                return Config.instance.tkno;
            }
        }

        public static string dPartnerWorkFolder
        {
            get
            {
                return Config._dPartnerWorkFolder;
            }
            set
            {
                Config._dPartnerWorkFolder = value;
            }
        }

		public static string APReceiveTimeOut
		{
			get
			{
				return Config.instance.apreceivetimeout;
			}
		}

		public static int PageSize
		{
			get
			{
				return Config.instance.pagesize;
			}
		}

		public static int TimeOut
		{
			get
			{
				return Config.instance.timeout;
			}
		}

		public static bool LogMsg
		{
			get
			{
				return Config.instance.logmsg;
			}
		}

		public static string ShowMsg
		{
			get
			{
				return Config.instance.showmsg;
			}
		}

		public static string IsOpens
		{
			get
			{
				return Config.instance.isopens;
			}
		}

		/// <summary>
		/// A missing appParams section, a malformed setting or an unreadable hwphone.txt throws,
		/// so the first use of Config reports it.
		/// </summary>
		private Config()
		{
			try
			{
                this.values = (System.Collections.Specialized.NameValueCollection)System.Configuration.ConfigurationManager.GetSection("appParams");
                // A missing string key leaves its field null, while a missing numeric or boolean
                // key makes Parse throw.
                this.apreceivetimeout = this.values["APReceiveTimeOut"];
                this.pagesize = int.Parse(this.values["PageSize"]);
                this.timeout = int.Parse(this.values["TimeOut"]);
                this.logmsg = bool.Parse(this.values["LogMsg"]);
                this.showmsg = this.values["ShowMsg"];
                this.isopens = this.values["IsOpens"];
                this.ReadTxtData();
			}
			catch (Exception ex)
			{
				// The original exception is kept as InnerException.
				throw new ConfigurationErrorsException("The appParams settings or hwphone.txt could not be read.", ex);
			}
		}

        private void ReadTxtData()
        {
            FileStream aFile = null;
            StreamReader sr;
            string line;
            int i;
            // An empty work folder opens hwphone.txt relative to the current directory; any other
            // value opens it in the application's startup folder.
            if (Config.dPartnerWorkFolder == "")
            {
                aFile = new FileStream("hwphone.txt", FileMode.Open, FileAccess.Read);
            }
            else
            {
                aFile = new FileStream(Application.StartupPath + "\\hwphone.txt", FileMode.Open, FileAccess.Read);
            }
            sr = new StreamReader(aFile);
            sr.BaseStream.Seek(0, SeekOrigin.Begin);
            // The first line is read and discarded, and the loop stores only the second line: for
            // "A", "B", "C", tkno becomes "B". A file with one line gives null, and an empty file
            // leaves tkno unset.
            line = sr.ReadLine();
            for (i = 0; line != null; i++)
            {
                line = sr.ReadLine();
                if (i == 0)
                {
                    this.tkno = line;
                }
            }
            sr.Close();
            aFile.Close();
        }

    }

}
