/*
 * Resolves where the user's XML configuration, power-pack folders, command-cache folders, main
 * page and lockdown file live, then loads, saves, backs up and restores that configuration. The
 * constructor reads a redirection file first, because the redirector it builds supplies folder
 * lists, the main page and a lockdown override. Missing files are recovered by renaming an older
 * file name or by copying a default from the application folder. Load fills m_Configuration, and
 * Save, BackUp, SaveParts and SaveWithOutParts throw InvalidOperationException until it has.
 * Serialize and SerializeItem walk item trees recursively, turning runtime command, filter and
 * script values into XML objects, and Deserialize, DeserializeItem and FromXmlValue turn them
 * back.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;
using System.Xml;
using System.Xml.Linq;
using System.Xml.Serialization;
using Quest.PowerGUI.Configuration;
using Quest.PowerGUI.Configuration.XML;
using Quest.PowerGUI.Engine.Shared;

namespace Quest.PowerGUI
{
	public class XMLSettingsManager : SettingsManager
	{
		#region fields
		/// <summary>
		/// Full path of the user configuration file; UserFolder is derived from it, and the path
		/// constructor may overwrite it.
		/// </summary>
		private string m_UserPath;
		private string m_MainPage = string.Empty;
		/// <summary>
		/// Either the redirector's list as a whole or a single default folder under the execute
		/// folder; the two are never merged.
		/// </summary>
		private List<string> m_PowerPacksFolders;
		private List<string> m_CommandsCacheFolders;
		/// <summary>
		/// True when the user configuration was just copied from the application default; Update
		/// then forces the host language to be rewritten.
		/// </summary>
		private bool m_FirstStart;
		/// <summary>
		/// Stays null until Load; the indexer and the save methods depend on it.
		/// </summary>
		private XMLConfiguration m_Configuration;
		#endregion

		public XMLSettingsManager() 
		{
			string orgPath = InitCfgFile(ProductFolder.SpecialFile.Redirection, ProductFolder.SpecialFile.OldRedirection);
			PathRedirector redirector = new PathRedirector(orgPath);

			// Calls the four-argument overload directly to capture FromDefault, so unlike the
			// two-argument overload this path ignores snapshot mode.
			m_UserPath = InitCfgFile(ProductFolder.UserDataFolder, ProductFolder.SpecialFile.ConsoleConfig, ProductFolder.SpecialFile.OldConsoleConfig, out m_FirstStart);

			InitPowerPacksFolders(redirector);
			InitCommandsCacheFolders(redirector);
			m_MainPage = redirector.MainPage;

			string path = InitCfgFile(ProductFolder.SpecialFile.Lockdown, ProductFolder.SpecialFile.OldLockdown);
			InitLockdown(redirector, path);
		}

		public static string InitCfgFile(string strName, string strOldName)
		{
			// In snapshot mode the file beside the executable is used as is, with no rename or
			// default copy.
			if (SnapshotManager.IsSnapshotMode)
			{
				return Path.Combine(ProductFolder.ExecuteFolder, strName);
			}

			bool fromDefault;
			return InitCfgFile(ProductFolder.UserDataFolder, strName, strOldName, out fromDefault);          
		}
		public static string InitCfgFile(string strPath, string strName, string strOldName, out bool FromDefault)
		{
			string strCfgPath = Path.Combine(strPath, strName);
			string strOldCfgPath = Path.Combine(strPath, strOldName);
			// Renames an old-named file or copies a default when needed; the returned path can
			// still be missing if neither source existed.
			RegenerateCfgFile(strCfgPath, strOldCfgPath, out FromDefault);
			return strCfgPath;
		}

		private void InitPowerPacksFolders(PathRedirector pathRedirector)
		{
			if (pathRedirector.PowerPacksFolders != null)
			{
				m_PowerPacksFolders = new List<string>(pathRedirector.PowerPacksFolders);
				return;
			}
			List<string> temp = new List<string>();
			string powerPackFolder = Path.Combine(ProductFolder.ExecuteFolder, ProductFolder.SpecialFolder.PowerPacks);
			temp.Add(powerPackFolder);
			m_PowerPacksFolders = temp;
		}
		private void InitCommandsCacheFolders(PathRedirector pathRedirector)
		{
			// The common and user command paths always come first, and redirected folders follow
			// in their given order.
			List<string> temp = new List<string>();
			temp.Add(ProductFolder.CommandsPathCommon);
			temp.Add(ProductFolder.CommandsPathUser);
			if (pathRedirector.CommandsCacheFolders != null)
			{
				foreach (string redirectPath in pathRedirector.CommandsCacheFolders)
				{
					// Redirected folders that do not exist are skipped silently.
					if (Directory.Exists(redirectPath))
					{
						temp.Add(redirectPath);
					}
				}
			}

			m_CommandsCacheFolders = temp;
		}

		private string GetMainPage()
		{
			// A main page from the redirector takes priority over the home item in the
			// configuration.
			string mainPage = m_MainPage;
			// The Configuration check matters because the indexer calls GetItem, which throws when
			// no configuration is loaded.
			if (string.IsNullOrEmpty(mainPage) && Configuration != null)
			{
				IItem Url = this[ID_HOME];
				if (Url != null && !string.IsNullOrEmpty((string)((IContainsValue)Url).Value))
				{
					mainPage = (string)((IContainsValue)Url).Value;
				}
			}
			if (!string.IsNullOrEmpty(mainPage))
			{
				// Environment variables are expanded, so "%TEMP%\home.htm" becomes the full temp
				// path; an empty string comes back when neither source has a value.
				mainPage = Environment.ExpandEnvironmentVariables(mainPage);
			}

			return mainPage;
		}

		#region InitConfigFiles

		private static void InitLockdown(PathRedirector pathRedirector, string LockDownPath)
		{
			// A non-empty lockdown path from the redirector replaces the one in the user data
			// folder.
			string execLockDownPath = pathRedirector.Lockdown;
			if (!string.IsNullOrEmpty(execLockDownPath))
			{
				LockDownPath = execLockDownPath;
			}

			LockdownConfiguration.InitLockdownReference(LockDownPath);
		}

		private static void RegenerateCfgFile(string strPath, string strOldPath, out bool FromDefault)
		{
			FromDefault = false;
			// FileExists may rename an old-named file here as a side effect.
			if (!FileExists(strPath, strOldPath))
			{
				// The target directory is created first so that File.Copy does not fail on a
				// missing folder.
				string strCommandCachePath = Path.GetDirectoryName(strPath);
				if (!Directory.Exists(strCommandCachePath))
				{
					Directory.CreateDirectory(strCommandCachePath);
				}

				//copy configuration from application folder
				string strExePath = Path.Combine(ProductFolder.ExecuteFolder, Path.GetFileName(strPath));
				// The default is also looked for under its old name, and FileExists renames it
				// inside the application folder. FromDefault becomes true only when a copy
				// actually happens.
				if (FileExists(strExePath, Path.Combine(Path.GetDirectoryName(strExePath), Path.GetFileName(strOldPath))))
				{
					File.Copy(strExePath, strPath);
					FromDefault = true;
				}
			}
		}
		#endregion


		public override string UserPath
		{
			get
			{
				return m_UserPath;
			}

		}

		public override string UserFolder
		{
			get
			{
				return Path.GetDirectoryName(m_UserPath);
			}
		}

		public override IEnumerable<string> PowerPacksFolders
		{
			get
			{
				return m_PowerPacksFolders;
			}
		}
		public override IEnumerable<string> CommandsCacheFolders
		{
			get
			{
				return m_CommandsCacheFolders;
			}
		}

		public override string MainPage
		{
			get
			{
				return GetMainPage();
			}

		}

		public static string GetSettingsPath(Environment.SpecialFolder folder, string settingFile)
		{
			// Joins the special folder, two fixed folder names and the file with backslashes; for
			// example, ApplicationData and "a.xml" give "<AppData>\…\PowerGUI\a.xml".
			return String.Join("\\", new string[]{
							Environment.GetFolderPath(folder),
							"Sample Vendor",
							"PowerGUI",
							settingFile});
		}

		public XMLSettingsManager(string path)
			: this()
		{
			// Runs after the default constructor, so only m_UserPath changes; a null or empty path
			// keeps the default location.
			if (!string.IsNullOrEmpty(path))
			{
				if (Path.HasExtension(path) && File.Exists(path))
				{
					// For an existing file only its file name is kept, and it is placed in the
					// user data folder.
					m_UserPath = Path.Combine(ProductFolder.UserDataFolder, Path.GetFileName(path));
                }
				else
				{
					// Any other value is treated as a folder, and the standard configuration file
					// name is appended to it.
					m_UserPath = Path.Combine(path, ProductFolder.SpecialFile.ConsoleConfig);
				}
			}


		}

		public static bool FileExists(string path, string strAlternatePath)
		{
			// The alternate file is moved only when the current one is missing; if both exist, the
			// alternate is left untouched. The return value reports whether the current path
			// exists afterwards.
			if (!File.Exists(path) && File.Exists(strAlternatePath))
			{
				// Load with the alternate (older) file name and rename it to the current one.
				File.Move(strAlternatePath, path);
			}

			return File.Exists(path);

		}

		#region Loads
		public static XMLConfiguration LoadConfiguration(string file)
		{
			// The static load skips the upgrade, action conversion and icon correction steps, and
			// has no handler, so CDATA script text is not read.
			return LoadConfiguration_(file, null);
		}
		private static XMLConfiguration LoadConfiguration_(string file, XmlNodeEventHandler unkNode)
		{
			XMLConfiguration cfg = SettingsManager.LoadConfiguration<XMLConfiguration>(file, unkNode);
			return cfg;
		}
		public XMLConfiguration LoadConfiguration(string file, XmlNodeEventHandler unkNode)
		{
			XMLConfiguration cfg = LoadConfiguration_(file, unkNode);
			// Every instance load runs these steps, including the loads inside LoadFrom, SaveParts
			// and SaveWithOutParts.
			UpgradeFromPreviousVersion(cfg);
			ActionToCategoriesConverter.Convert(cfg, this);
			CorrectIconsContainer(cfg, this);
			return cfg;
		}

		public static IItem GetItem(Guid id, XMLConfiguration cfg)
		{
			// A null configuration throws, which makes the indexer throw before Load.
			if (cfg == null)
				throw new InvalidOperationException();

			// The root is checked first. Each child container is searched fully before its next
			// sibling, so the first match in depth-first order wins, and null means the ID was not
			// found.
			if (id == cfg.ID) return cfg;

			IItem res = null;

			foreach (IItem item in cfg.Items)
			{
				if (item.ID == id)
				{
					res = item;
					break;
				}

				IContainer container = item as IContainer;
				if (container != null)
				{
					res = GetItem(id, container);
					if (res != null) break;
				}
			}

			return res;
		}

		public override void Update()
		{
			// Saves and then reloads only when the host language items changed. Clearing the
			// first-start flag means later calls act only when the item is missing.
			if (UpdateHostLanguage(m_FirstStart))
			{
				m_FirstStart = false;
				Save();
				Load();
			}
		}

		private bool UpdateHostLanguage(bool update)
		{
			bool res = false;

			// A host-type item that exists but is not a container is replaced by a new container
			// with the same ID, and that counts as a change.
			IContainer hostType = this[ID_HOSTTYPE] as IContainer;

			if (hostType == null)
			{
				IItem hostTypeItem = this[ID_HOSTTYPE];
				
				if (hostTypeItem != null)
				{
					hostType = Serialize<IContainer>(new ContainerItem<string>(NAME_HOSTTYPE));

					hostType.ID = hostTypeItem.ID;
					ReplaceItem(hostType.ID, hostType, Configuration);

					res = true;
				}
			}

			if (hostType != null)
			{
				IItem language = GetItem(SettingsManager.ID_HOSTLANGUAGE, hostType);

				// The language is written when it is missing, or when update is forced on first
				// start, using the UI culture name such as "de-DE".
				if (language == null || update)
				{
					string culture = SettingsManager.SystemUICulture.Name; 

					if (language == null)
					{
						language = Serialize<IItem>(new ValueItem<string>(NAME_HOSTLANGUAGE));

						language.ID = ID_HOSTLANGUAGE;
						((IContainsValue)language).Value = culture;

						hostType.Items.Add(language);
					}
					else
					{
						((IContainsValue)language).Value = culture;
					}

					res = true;
				}
			}

			return res;
		}

		public override IContainer Configuration
		{
			get { return m_Configuration; }
		}

		private static void UpgradeFromPreviousVersion(XMLConfiguration cfg)
		{
			IItem item = GetItem(ID_VERSION, cfg);

			if (item != null)
			{
				// new Version throws if the stored string is not a valid version.
				Version current = new Version((string)((IContainsValue)item).Value);

				if (current < new Version(("1.6.0.606")))
				{
					item = GetItem(Guid.Empty, cfg);
					if (item != null)
					{
						item.ID = ID_SHELLPART;
					}
				}
			}
		}

		public override void Load()
		{
			// When the user file is missing, the backup is copied rather than moved, so the backup
			// file stays in place.
			if (!File.Exists(UserPath) && File.Exists(UserPath + ProductFolder.SpecialExtension.Backup))
			{
				File.Copy(UserPath + ProductFolder.SpecialExtension.Backup, UserPath);
			}

			// Dialog settings are read after the configuration is set, because DialogSettings
			// reads through this manager; base.Load runs last.
			m_Configuration = LoadConfiguration(UserPath, ser_UnknownNode);
		    DialogSettings.Load(this);
			base.Load();
		}

		public override void Save()
		{
			if (m_Configuration == null)
				throw new InvalidOperationException();

            // Dialog settings are written into the configuration before the version is stamped and
            // the whole tree is written out.
            DialogSettings.Save(this);
			IItem version = this[ID_VERSION];
			if (version != null)
			{
				((IContainsValue)version).Value = GetProductVersion();
			}
			SaveConfiguration(UserPath, m_Configuration);
		}

		protected virtual string GetProductVersion()
		{
			// Virtual, so subclasses can supply the string that Save and BackUp write into the
			// version item.
			return "2.2.0.1358";
		}

		public override void BackUp()
		{
			if (m_Configuration == null)
				throw new InvalidOperationException();

			IItem version = this[ID_VERSION];
			if (version != null)
			{
				((IContainsValue)version).Value = GetProductVersion();
			}

			// Writes to the user path plus the backup extension, which is the same file that Load
			// falls back to and Restore swaps in.
			SaveConfiguration(UserPath + ProductFolder.SpecialExtension.Backup, m_Configuration);

		}

		public override void Restore()
		{
			m_FirstStart = false;
			if (!File.Exists(UserPath + ProductFolder.SpecialExtension.Backup))
				throw new InvalidOperationException();

			// File.Replace overwrites the user file with the backup and removes the backup, and it
			// throws if the user file is missing. The loaded configuration in memory stays the
			// same until the next Load.
			File.Replace(UserPath + ProductFolder.SpecialExtension.Backup, UserPath, null);
		}

		public override IContainer LoadFrom<T>(string file)
		{
			// Loads through the full instance pipeline, then rebuilds every top-level item as T
			// through the recursive Deserialize.
			XMLConfiguration cfg = LoadConfiguration(file, ser_UnknownNode);
			List<T> ls = new List<T>();
			foreach (IItem item in cfg.Items)
			{
				ls.Add((T)(object)Deserialize<T>(item));
			}
			// The same cfg object is returned, but its item list now holds the converted items.
			cfg.Items.Clear();
			foreach (T item in ls)
			{
				IItem item2 = (IItem)item;
				cfg.Items.Add(item2);
			}
			return cfg;
		}
		public override IContainer LoadFromPowerPack<T>(string file)
		{
			IContainer imr = LoadFrom<T>(file);
			Guid powerpackId = imr.ID;


			// When the file has no root ID, the first child of the navigation part supplies it; an
			// empty or non-container navigation part ends the search.
			if (powerpackId.Equals(Guid.Empty))
			{
				foreach (IItem item in imr.Items)
				{
					if (item.ID == SettingsManager.ID_NAVIGATIONPART)
					{
						IContainer cont = item as IContainer;
						if (cont == null || cont.Items.Count == 0)
							break;
						powerpackId = cont.Items[0].ID;
						break;
					}
				}
			}

			if (powerpackId.Equals(Guid.Empty))
			{
				// A fresh Guid is the last fallback, so the returned container never has an empty
				// ID.
				powerpackId = Guid.NewGuid();
			}

			imr.ID = powerpackId;

			SetPowerPackID(imr, powerpackId);

			return imr;
		}
		public override void SaveAs(string file, IContainer cfg)
		{
			// Converts the tree to XML items, then copies the root fields and children onto a new
			// XMLConfiguration, which is the object that gets written.
			IContainer xml = Serialize<IContainer>(cfg);
			XMLConfiguration xmlCfg = new XMLConfiguration();
			xmlCfg.ID = xml.ID;
			xmlCfg.Name = xml.Name;
			xmlCfg.Type = xml.Type;
			xmlCfg.Value = xml.Value;
			foreach (IItem item in xml.Items)
			{
				xmlCfg.Items.Add(item);
			}

			SetRequiredProductVersion(xmlCfg);

			SaveConfiguration(file, xmlCfg);
		}
		public override void SavePowerPack(string file, IContainer cfg, IContainsPowerPackManagementExtensions exts)
		{
			IContainer r1 = this.Serialize<IContainer>(cfg);
			XMLConfiguration xmlCfg = new XMLConfiguration();
			xmlCfg.ID = r1.ID;
			xmlCfg.Name = r1.Name;
			xmlCfg.Type = r1.Type;
			xmlCfg.Value = r1.Value;
			foreach (IItem item in r1.Items)
			{
				IItem ti = item;
				// Clears PowerPackIDs on every node of each child subtree, so the written pack
				// carries none of them.
				XmlUtils.TreeWalk(ti, delegate(ref IItem node, ref bool bBreak) { node.PowerPackIDs = null; }, null);
				xmlCfg.Items.Add(item);
			}

            // Each extension is asked for data for this pack ID, and null results are dropped.
            // Every extension must implement IXMLPowerPackDataProvider, or the cast throws.
            xmlCfg.ExtensionsData = exts.Extenstions.Select(x => new { x, xelemt = ((IXMLPowerPackDataProvider)x).GetDataForPowerPack(xmlCfg.ID) })
                 .Where(e => e.xelemt != null)
                 .Select(e => new KeyValuePair<Guid, XElement>(e.x.ID, e.xelemt))
                 .ToList();

			SaveConfiguration(file, xmlCfg);
		}

		public override IItem this[Guid id]
		{
			get
			{
				return GetItem(id, m_Configuration);
			}
		}
		#endregion

		#region Serialize & Deserialize

		public override T Serialize<T>(T item)
		{
			// SerializeItem converts the node itself. For a container it returns an XMLContainer,
			// and the children are then serialized recursively and added to it.
			IItem toXmlItem = (IItem)SerializeItem(item);

			IContainer container = item as IContainer;
			if (container != null)
			{
				XMLContainer xmlContainer = (XMLContainer)toXmlItem;
				foreach (IItem child in container.Items)
				{
					// Children with this one fixed name are left out of the serialized tree.
					if (child.Name != "subitems_60c1100a-a56d-4808-b96d-be71400d78c8")
					{
						IItem serializedChild = Serialize(child);
						xmlContainer.Items.Add(serializedChild);
					}
				}
				return (T)(object)xmlContainer;
			}
			else
				return (T)(object)toXmlItem;
		}

		public override IItem Deserialize<T>(IItem item)
		{
			// Children are converted and added only when both the source and the result are
			// containers.
			IItem result = DeserializeItem<T>(item);

			IContainer container = item as IContainer;

			if (container != null && result is IContainer)
			{
				foreach (IItem child in container.Items)
				{
					IItem converter = Deserialize<T>(child);
					((IContainer)result).Items.Add(converter);
				}
			}

			return result;
		}

		public override T SerializeItem<T>(T item)
		{
			// Containers become XMLContainer and all other items become XMLValueItem. A value that
			// is itself a container is serialized recursively before ToXmlValue runs on it.
			IItem xmlItem = item is IContainer
				? new XMLContainer((IItem)item)
				: new XMLValueItem((IItem)item);

			((IContainsValue)xmlItem).Value = item.Value is IContainer
				? ToContainerXmlValue(item.Value)
				: ToXmlValue(item.Value);
			return (T)xmlItem;
		}

		public override IItem DeserializeItem<T>(IItem item)
		{
			// A plain XML value item holding a string always becomes a ValueItem<string>, whatever
			// T is; FromXmlValue returns a string value unchanged.
			if (item is XMLValueItem && !(item is XMLContainer) && ((IContainsValue)item).Value != null && ((IContainsValue)item).Value.GetType() == typeof(string))
			{
                return new ValueItem<string>(item)
				{
					Value = (string)FromXmlValue(((IContainsValue)item).Value)
				};
			}
			else
			{
				// A fresh T is needed only to call CreateCopy, which builds the real result from
				// the XML item.
				T result = default(T) != null ? default(T) : new T();
				result = (T)result.CreateCopy(item, true);
				result.Value = FromXmlValue(((IContainsValue)item).Value);
				return result;
			}

		}

		//read CDATA content into scripts.
		private static void ser_UnknownNode(object sender, XmlNodeEventArgs e)
		{
			// Handles the serializer's UnknownNode event: CDATA text found while reading an
			// XMLScript is copied into its Script.
			if (e.NodeType == XmlNodeType.CDATA)
			{
				XMLScript script = e.ObjectBeingDeserialized as XMLScript;
				if (script != null)
				{
					script.Script = e.Text;
				}
			}
		}
		private object ToContainerXmlValue(object value)
		{
			return ToXmlValue(Serialize<IContainer>((IContainer)value));
		}

		private object ToXmlValue(object value)
		{
			// The types are checked in order, and a value of any other type is returned unchanged.
			// Prompted is stored as "True" or "False" so that Boolean.Parse can read it back.
			MonadCommandInfo ci = value as MonadCommandInfo;
			if (ci != null)
			{
				XMLCommandInfo newCI = new XMLCommandInfo();
				newCI.BuiltIn = ci.BuiltIn;
				newCI.Name = ci.Name;
				newCI.SnapInName = ci.SnapInName;
				newCI.Synopsis = ci.Synopsis;

				foreach (MonadCommandParameterInfo param in ci.Parameters)
				{
					XMLCommandParameter newParam = new XMLCommandParameter();
					newParam.Name = param.Name;
					newParam.Type = param.Type;
					newParam.DefaultValue = param.DefaultValue;
					newParam.Required = param.Required;
					newParam.Position = param.Position;
					newParam.PipelineInput = param.PipelineInput;
					newParam.MultipleValues = param.MultipleValues;
					newParam.WildcardChars = param.WildcardChars;
					newParam.Description = param.Description;
					newParam.Prompted = param.Prompted.ToString();
					newCI.Parameters.Add(newParam);

				}
				return newCI;
			}

			MonadCommand cmd = value as MonadCommand;
			if (cmd != null)
			{
				XMLCommand newCmd = new XMLCommand();
				newCmd.Name = cmd.Name;
				newCmd.NotPrompted = cmd.NotPrompted;

				foreach (MonadCommandParameter param in cmd.Parameters)
				{
					XMLCommandParameter newParam = new XMLCommandParameter();
					newParam.Name = param.Name;
					newParam.Type = param.Type;
					// Values of SecureString parameters are never written; only the name, type and
					// Prompted flag are kept.
					if (param.SysType != typeof(System.Security.SecureString))
						newParam.SetValuesFromStringArray(param.GetValuesAsStringArray());

					newParam.Prompted = param.Prompted.ToString();

					newCmd.Parameters.Add(newParam);
				}

				return newCmd;
			}

			MonadFilter prune = value as MonadFilter;
			if (prune != null)
			{
				XMLFilter newPrune = new XMLFilter();
				newPrune.field = prune.FieldName;
				newPrune.Operator = prune.Op.ToString();
				newPrune.type = prune.ValueType;
				newPrune.Values = prune.GetValuesAsStringArray();
				return newPrune;
			}

			MonadScriptBlock scrBlock = value as MonadScriptBlock;
			if (scrBlock != null)
			{
				XMLScript newScript = new XMLScript();
				newScript.Script = scrBlock.Script;
				return newScript;
			}

			return value;

		}

		private object FromXmlValue(object value)
		{
			XMLCommandInfo ci = value as XMLCommandInfo;
			if (ci != null)
			{
				List<MonadCommandParameterInfo> localPars = new List<MonadCommandParameterInfo>();
				foreach (XMLCommandParameter param in ci.Parameters)
				{
					MonadCommandParameterInfo it = new MonadCommandParameterInfo(param.DefaultValue, param.Description, param.MultipleValues, param.Name, param.PipelineInput, param.Position, param.Required, param.Type, param.WildcardChars);
					// A missing or empty Prompted reads as false.
					it.Prompted = (string.IsNullOrEmpty(param.Prompted) ? false : Boolean.Parse(param.Prompted));
					localPars.Add(it);
				}
				
				MonadCommandInfo localCi = new MonadCommandInfo(ci.BuiltIn, ci.Name, ci.SnapInName, ci.Synopsis, localPars.ToArray());
				return localCi;
			}

			XMLCommand cmd = value as XMLCommand;
			if (cmd != null)
			{
				MonadCommand localCmd = new MonadCommand(cmd.Name);
				localCmd.NotPrompted = cmd.NotPrompted;

				MonadCommandInfo localCmdInfo = null;
				// bSkipIfEmpty is set when the command is prompted but none of its stored
				// parameters is marked prompted; only then is the command info fetched here.
				bool bSkipIfEmpty = false;
			
				if (!localCmd.NotPrompted)
				{
					bSkipIfEmpty = true;
					foreach (XMLCommandParameter par in cmd.Parameters)
					{
						if ((par.Prompted != null) && Boolean.Parse(par.Prompted))
						{
							bSkipIfEmpty = false;
							break;
						}
					}

					if (bSkipIfEmpty)
					{
						localCmdInfo = Engine.Shell.MonadCommandFactory.GetCommand(localCmd.Name);
					}
				}

				// A prompted command saved with no parameters gets one parameter for each prompted
				// parameter in the command info, and non-prompted ones are left out.
				if (cmd.Parameters.Count == 0 && localCmdInfo != null)
				{
					foreach (MonadCommandParameterInfo param in localCmdInfo.Parameters)
					{
						if (param.Prompted)
						{
							MonadCommandParameter par = MonadCommandParameter.CreateFromMonadCommandParameterInfo(param);
							par.Prompted = param.Prompted;
							localCmd.Parameters.Add(par);
						}
					}
				}
				else
				{
					// Otherwise the command info is used to resolve each stored parameter's type
					// by a case-insensitive name match; without a match, the stored type is used.
					if (localCmdInfo == null)
					{
						localCmdInfo = Engine.Shell.MonadCommandFactory.GetCommand(localCmd.Name);
					}

					foreach (XMLCommandParameter param in cmd.Parameters)
					{
						MonadCommandParameterInfo paramInfo = null;
						if (localCmdInfo != null)
						{
							foreach (MonadCommandParameterInfo paramInfo2 in localCmdInfo.Parameters)
							{                                
								if (String.Compare(paramInfo2.Name, param.Name, true) == 0)
								{
									paramInfo = paramInfo2;
									break;
								}
							}
						}

						string type = paramInfo != null ? paramInfo.Type : param.Type;

						string[] values = MonadCommandParameter.GetStringArrayFromValuesOrValue(param.GetValuesAsStringArray(), type, param.Value_);

						MonadCommandParameter par = new MonadCommandParameter(param.Name, values, type);


						// In the skip-empty case the info's Prompted flag overrides the stored
						// one. Boolean.Parse throws on anything other than true or false, in any
						// case.
						if (bSkipIfEmpty)
						{
							par.Prompted = (paramInfo != null) ? paramInfo.Prompted : ((!string.IsNullOrEmpty(param.Prompted) ? Boolean.Parse(param.Prompted) : false));
						}
						else
						{
							par.Prompted = (!string.IsNullOrEmpty(param.Prompted) ? Boolean.Parse(param.Prompted) : false);
						}

						localCmd.Parameters.Add(par);
					}
				}
				return localCmd;

			}
			XMLFilter prune = value as XMLFilter;

			if (prune != null)
			{
				MonadFilter mondaPrune = MonadFilter.CreateMondaFilter(prune.field, prune.Operator, prune.type, prune.Values, prune.LeftPart, prune.RightPart);
				return mondaPrune;
			}

			XMLScript script = value as XMLScript;
			if (script != null)
			{
				MonadScriptBlock scrBlock = new MonadScriptBlock(script.Script);
				return scrBlock;
			}

			return value;
		}
		#endregion

		#region SavesParts
		public override void SaveParts(IList<Guid> parts)
		{
			if (m_Configuration == null)
				throw new InvalidOperationException();

			if (parts == null || parts.Count == 0)
				return;

			// Rereads the file, and for each listed part found in memory, replaces the file's
			// copy. When replacing fails, MoveItem is used instead. The rest of the file is
			// rewritten as read, without a version stamp or dialog settings.
			XMLConfiguration file_cfg = LoadConfiguration(UserPath, ser_UnknownNode);

			foreach (Guid id in parts)
			{
				IItem item = GetItem(id, Configuration);
				if (item == null) continue;

				if (!ReplaceItem(id, item, file_cfg))
				{
					MoveItem(file_cfg, Configuration, item);
				}
			}

			SaveConfiguration(UserPath, file_cfg);
		}

		public override void SaveWithOutParts(IList<Guid> parts)
		{
			if (m_Configuration == null)
				throw new InvalidOperationException();

			if (parts == null || parts.Count == 0)
			{
				Save();
				return;
			}

			// Each listed part present in both trees is temporarily swapped for its on-disk
			// version, the whole configuration is saved, and the in-memory versions are then put
			// back. For parts {A}, the file keeps its A while memory still holds the edited A.
			XMLConfiguration file_cfg = LoadConfiguration(UserPath, ser_UnknownNode);

			List<IItem> tempsParts = new List<IItem>();
			foreach (Guid id in parts)
			{
				IItem tempItem = GetItem(id, m_Configuration);
				IItem fileItem = GetItem(id, file_cfg);

				if (tempItem == null || fileItem == null) 
					continue;

				ReplaceItem(id, fileItem, m_Configuration);
				tempsParts.Add(tempItem);
			}

			Save();

			foreach (IItem item in tempsParts)
			{
				ReplaceItem(item.ID, item, m_Configuration);
			}
		}
		#endregion

		#region helper functions

		public static void CreateEmptyConfigFile(string fileName, bool force)
		{
			// With force, an existing file is deleted even when read-only; an empty
			// XMLConfiguration is written only when no file remains, so without force an existing
			// file is kept.
			FileInfo file = new FileInfo(fileName);
			if (force && file.Exists)
			{
				if (file.IsReadOnly)
				{
					file.IsReadOnly = false;
				}
				file.Delete();
				file.Refresh();
			}
			if (!file.Exists)
			{
				if (!Directory.Exists(Path.GetDirectoryName(fileName)))
				{
					Directory.CreateDirectory(Path.GetDirectoryName(fileName));
				}
				SaveConfiguration(fileName, new XMLConfiguration());
			}
		}

		
		public static void CreateEmptyConfigFile<T>(string fileName, bool force, T emptyConfig) where T : class
		{
			// Follows the same delete-then-create rules, but writes the caller's object instead of
			// an empty XMLConfiguration.
			FileInfo file = new FileInfo(fileName);
			if (force && file.Exists)
			{
				if (file.IsReadOnly)
				{
					file.IsReadOnly = false;
				}
				file.Delete();
				file.Refresh();
			}
			if (!file.Exists)
			{
				if (!Directory.Exists(Path.GetDirectoryName(fileName)))
				{
					Directory.CreateDirectory(Path.GetDirectoryName(fileName));
				}
				SaveConfiguration(fileName, emptyConfig);
			}
		}
		#endregion
	}
}
