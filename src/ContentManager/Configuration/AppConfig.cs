/*
 * Exposes application identity values as static, lazily built strings: a device name and window
 * title chosen by the forensic-mode setting, a four-part version string, and a diagnostic text
 * block that combines both with OS and culture details. Each getter computes its value on first
 * read and caches it in a backing field. Later changes to settings, version files or thread
 * cultures are therefore not reflected. ExtensiveInfo reads Title and Version, so reading it first
 * also builds and caches those two.
 */
using ContentManager.Configuration.Properties;
using System;
using System.IO;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Threading;
using Localization.Properties;

namespace ContentManager.Configuration
{
    public class AppConfig
    {
        /// <summary>
        /// Win32 INI reader: it returns the integer stored under the given section and key of the
        /// file, or nDefault when the key is absent. Version uses it to read version.ini.
        /// </summary>
        [DllImport("Kernel32.dll")]
        private static extern uint GetPrivateProfileInt(string lpAppName, string lpKeyName, int nDefault, string lpFileName);

        /// <summary>
        /// These hold the version parts, but every branch of Version overwrites all four before
        /// formatting, so these initial values never reach the returned string.
        /// </summary>
        private static uint Major = 1;
        private static uint Minor = 8;
        private static uint Revision = 4;
        private static uint Build = 0;
        public static bool EncryptedPack = false;
        public static bool PackIsReadOnly = false;
        public static bool ContentPackFromDevice = false;

        private static string _DeviceName;
        public static string DeviceName
        {
            get
            {
                if (string.IsNullOrEmpty(_DeviceName))
                {
                    _DeviceName = Settings.Default.ForensicMode ? "UFED" : "UME";
                }

                return _DeviceName;
            }
        }

        private static string _Title;
        public static string Title
        {
            get
            {
                if (string.IsNullOrEmpty(_Title))
                {
                    _Title = Settings.Default.ForensicMode ?
                        Resources.g_strUFEDReportManager :
                        Resources.g_strUMEContentManager;
                }

                return _Title;
            }
        }

        private static string _Version;
        public static string Version
        {
            get
            {
                if (string.IsNullOrEmpty(_Version))
                {
                    // version.ini is looked up in the configuration folder beside the calling
                    // assembly, while the fallback below reads the entry assembly instead.
                    string versionFile = Path.Combine(Path.GetDirectoryName(Assembly.GetCallingAssembly().Location), Settings.Default.ConfigDirName + "/version.ini");
                    if (File.Exists(versionFile))
                    {
                        // Each missing key falls back to its own default, so a file holding only
                        // Major=2 yields 2.8.5.0.
                        Major = GetPrivateProfileInt("Version", "Major", 1, versionFile);
                        Minor = GetPrivateProfileInt("Version", "Minor", 8, versionFile);
                        Revision = GetPrivateProfileInt("Version", "Revision", 5, versionFile);
                        Build = GetPrivateProfileInt("Version", "Build", 0, versionFile);
                    }
                    else
                    {
                        try
                        {
                            // With no version.ini, the entry assembly's major, minor and build numbers
                            // give the first three parts; the fourth (Build here) is always 0.
                            AssemblyName assName = AssemblyName.GetAssemblyName(Assembly.GetEntryAssembly().Location);
                            Major = (uint)assName.Version.Major;
                            Minor = (uint)assName.Version.Minor;
                            Revision = (uint)assName.Version.Build;
                            Build = 0;
                        }
                        catch (Exception)
                        {
                            // This branch runs when the entry assembly's version cannot be read,
                            // for example when there is no entry assembly; the result is then
                            // 1.8.5.0.
                            Major = 1;
                            Minor = 8;
                            Revision = 5;
                            Build = 0;
                        }
                    }

                    _Version = string.Format("{0}.{1}.{2}.{3}", Major, Minor, Revision, Build);
                }

                return _Version;
            }
        }

        private static string _ExtensiveInfo;
        public static string ExtensiveInfo
        {
            get
            {
                if (string.IsNullOrEmpty(_ExtensiveInfo))
                {
                    // Lines are separated by a bare carriage return rather than CR LF.
                    string strAppInfo = "Application information: " +
                        "\r" +
                        Title + " " + Version;

                    string strSysInfo = "System Info: " +
                        "\r" +
                        "Windows: " + Environment.OSVersion.Version +
                        "\r" +
                        "UI Culture: " + Thread.CurrentThread.CurrentUICulture.EnglishName +
                        "\r" +
                        "Config Culture: " + Thread.CurrentThread.CurrentCulture.EnglishName;

                    // Puts a carriage return at each end and a blank line between the application
                    // and system sections.
                    _ExtensiveInfo = "\r" + strAppInfo + "\r" + "\r" + strSysInfo + "\r";
                }

                return _ExtensiveInfo;
            }
        }
    }
}
