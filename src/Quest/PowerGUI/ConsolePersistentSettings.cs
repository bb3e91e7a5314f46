/*
 * Holds a CreateSnapshot flag kept between sessions, stored under a fixed container GUID in its
 * own configuration file. The factory builds an instance and loads the file, the property reads
 * its value lazily from the loaded configuration, and Save writes it back through the
 * SettingsManager. Instances come only from the factory, so _cfg is loaded before the property or
 * Save is used.
 */
using System;
using Quest.PowerGUI.Configuration.XML;

namespace Quest.PowerGUI
{
    public class ConsolePersistentSettings
    {
        #region Static
        /// <summary>
        /// These fixed ids locate the container and its item in the file, so changing them would
        /// stop previously saved values from being found.
        /// </summary>
        static readonly Guid ConsolePersistent_Id = new Guid("{93A5E1B3-67F5-4d16-9D27-3985E8BD68B2}");
        static readonly string ConsolePersistent_Name = "Persistent Properties";

        // CreateSnapshot item
        static readonly Guid CreateSnapshotItem_Id = new Guid("ACAD71D1-2754-4075-BE1F-08758E23F3D8");
        static readonly string CreateSnapshotItem_Name = "Create snapshot";
        #endregion Static

        #region Public properties

        /// <summary>
        /// Null means not read yet. The first get fills it from _cfg, passing true as the default
        /// value.
        /// </summary>
        private bool? _createSnapshot = null;
        public bool CreateSnapshot
        {
            get
            {
                if(_createSnapshot == null)
                {
                    _createSnapshot = XmlUtils.GetBooleanValue(_cfg, 
                        ConsolePersistent_Id, CreateSnapshotItem_Id, true);
                }
                
                return _createSnapshot.Value;
            }
            set
            {
                // Setting before the first get means the stored value is never read.
                _createSnapshot = value;
            }
        }
        #endregion Public properties

        #region Initialization
        
        SettingsManager _settings;
        XMLConfiguration _cfg;

        /// <summary>
        /// Creates ConsolePersistentSettings instance and loads it from the configuration file.
        /// </summary>
        /// <param name="settings">Settings manager.</param>
        /// <returns>Initialized instance of ConsolePersistentSettings class.</returns>
        public static ConsolePersistentSettings CreateConsolePersistentSettings(SettingsManager settings)
        {
            ConsolePersistentSettings cp = new ConsolePersistentSettings(settings);

            // for backward compatibility
            XMLSettingsManager.CreateEmptyConfigFile(ProductFolder.ConsolePersistentConfig, false);

            // If the first load throws for any reason, CreateEmptyConfigFile is called again with
            // true and the load is retried once. An exception from that retry reaches the caller.
            try
            {
                cp.Load();
            }
            catch
            {
                // for backward compatibility
                XMLSettingsManager.CreateEmptyConfigFile(ProductFolder.ConsolePersistentConfig, true);
                cp.Load();
            }

            return cp;
        }

        private ConsolePersistentSettings(SettingsManager settings)
        {
            // Rejects a null manager; within this class, the factory is the only caller.
            if (settings == null)
                throw new ArgumentNullException();

            _settings = settings;
        }

        #endregion Initialization

        #region Saving Settings to configuration file
        public void Save()
        {
            // In snapshot mode this call writes nothing, so changes made in that mode are not
            // persisted here.
            if (SnapshotManager.IsSnapshotMode)
                return;

            // Reading CreateSnapshot loads the value if it was never touched. It is stored as
            // bool.ToString text, True or False.
            _settings.SetItem(_cfg, ConsolePersistent_Id, CreateSnapshotItem_Id, 
                CreateSnapshotItem_Name, CreateSnapshot.ToString());

            SettingsManager.SaveConfiguration(ProductFolder.ConsolePersistentConfig, _cfg);
        }
        #endregion Saving Settings to configuration file

        #region Loading Settings from configuration file

        private void Load()
        {
            // Replaces _cfg, then passes the container id and name with it to GetContainer before
            // any item is read.
            _cfg = XMLSettingsManager.LoadConfiguration(ProductFolder.ConsolePersistentConfig);
            _settings.GetContainer(ConsolePersistent_Id, ConsolePersistent_Name, _cfg);
        }
        #endregion Loading Settings from configuration file
    }
}
