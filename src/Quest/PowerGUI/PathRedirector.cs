/*
 * Maps short names to paths read from XML redirection files. The constructor loads a shared
 * redirection file in the common data folder (unless in snapshot mode) and then the given file, so
 * on a clash the given file wins. Each child of the Redirections root becomes a name-to-text
 * entry, except two containers whose Folder children fill the powerpack and command cache folder
 * lists. Lockdown, MainPage and GetRedirect read the entries back.
 */
using System.Collections.Generic;
using System.IO;
using System.Xml;

namespace Quest.PowerGUI
{
    /// <summary>
    /// Redirects all paths from configuration file to absolute path
    /// </summary>
    public class PathRedirector
    {
        /// <summary> Root node, where we can find all redirections </summary>
        const string s_Redirections = "/Redirections/*";

        /// <summary> Path to file with Lockdown GUIDs </summary>
        public string Lockdown
        {
            // Null when no loaded file has a Lockdown element.
            get { return GetRedirect(s_Lockdown); }
        }

        const string s_Lockdown = "Lockdown";

        /// <summary> Folders with Powerpacks </summary>
        public IEnumerable<string> PowerPacksFolders { get; protected set; }
        const string s_PowerPacksFolderContainer = "PowerPackFolders";
        const string s_Folder = "Folder";

        /// <summary> Folders with Command Cache </summary>
        public IEnumerable<string> CommandsCacheFolders { get; protected set; }
        const string s_CommandsCacheFolderContainer = "IntelliSenseCacheFolders";

        /// <summary> Main page </summary>
        public string MainPage
        {
            get { return GetRedirect(s_MainPage); }
        }
        const string s_MainPage = "WelcomePagePath";
        
        /// <summary>
        /// Keys are element names compared case-sensitively, so an entry stored as Lockdown is not
        /// found under lockdown.
        /// </summary>
        private Dictionary<string, string> m_dictRedirections = new Dictionary<string,string>();
        public PathRedirector(string path)
        {
            // The given path loads last, so its entries overwrite the shared file's. Example: if
            // the shared file maps WelcomePagePath to a.htm and the given file maps it to b.htm,
            // MainPage returns b.htm.
            if (!SnapshotManager.IsSnapshotMode)
                Load(System.IO.Path.Combine(ProductFolder.CommonDataFolder, ProductFolder.SpecialFile.Redirection));
            
            Load(path);
        }

        private void Load(string strPath)
        {
            // Missing files are skipped; a malformed file makes XmlDocument.Load throw out of the
            // constructor.
            if (File.Exists(strPath))
            {
                XmlDocument doc = new XmlDocument();
                doc.XmlResolver = null;
                doc.Load(strPath);

                // Matches only direct children of a root element named Redirections.
                XmlNodeList nl = doc.SelectNodes(s_Redirections);
                if (nl != null)
                    foreach (XmlNode node in nl)
                    {
                        // Container names are matched ignoring case. A later file's folder list
                        // replaces the earlier one whole rather than merging, and each list stays
                        // null if no file has its container.
                        if (string.Compare(node.Name, s_PowerPacksFolderContainer, true) == 0)
                        {
                            PowerPacksFolders = ReadFolders(node);
                        }
                        else if (string.Compare(node.Name, s_CommandsCacheFolderContainer, true) == 0)
                        {
                            CommandsCacheFolders = ReadFolders(node);
                        }
                        else
                            m_dictRedirections[node.Name] = node.InnerText;
                    }
            }
        }

        private static List<string> ReadFolders(XmlNode node)
        {
            List<string> lst = new List<string>();

            foreach (XmlNode nd in node.SelectNodes(s_Folder))
            {
                string path = nd.InnerText;

                // Empty Folder elements and exact duplicates are dropped, keeping first-seen
                // order; paths differing only in case are both kept.
                if (!string.IsNullOrEmpty(path) && !lst.Contains(path))
                {
                    lst.Add(path);
                }
            }

            return lst;
        }

        /// <summary>
        /// Returns redirection path
        /// </summary>
        /// <param name="strPath">Base, short path</param>
        /// <returns>Absolute path</returns>
        public string GetRedirect(string strPath)
        {
            string strVal;
            // Returns the stored text unchanged, or null for a name no loaded file defined.
            if (m_dictRedirections.TryGetValue(strPath, out strVal))
                return strVal;
            else
                return null;
        }
    }
}
