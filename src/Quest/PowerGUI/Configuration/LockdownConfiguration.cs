/*
 * Keeps a process-wide map from control GUID to LockdownStatus. InitLockdownReference stores a
 * file path, LoadConfiguration parses that file into the map, and GetLockDownStatus answers
 * lookups, so the path must be set before loading. Ids absent from the map are treated as visible
 * and enabled, and are added with that value on first query.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Xml;

namespace Quest.PowerGUI.Configuration
{
    public static class LockdownConfiguration
    {
        static string _referencePath;
        /// <summary>
        /// Shared by all callers. Entries read from the file overwrite earlier ones, including
        /// defaults already added by GetLockDownStatus.
        /// </summary>
        static IDictionary<Guid, LockdownStatus> _configuredControlStatus = new Dictionary<Guid, LockdownStatus>();

        public static void InitLockdownReference(string strRef)
        {
            _referencePath = strRef;
        }

        public static void LoadConfiguration()
        {
            // A missing file, or a path never set, leaves the map unchanged, since File.Exists
            // returns false for null.
            if (!File.Exists(_referencePath))
            {
                return;
            }
            
            // With XmlResolver set to null, external resources referenced by the document are not
            // fetched.
            using (XmlReader reader = new XmlTextReader(_referencePath) { XmlResolver = null })
            {
                reader.Read();
                // The document must open with Body and then Items, or ReadStartElement throws
                // XmlException.
                reader.ReadStartElement("Body");
                reader.ReadStartElement("Items");
                // IsStartElement accepts an Item right at the cursor; otherwise ReadToFollowing
                // skips ahead to the next Item, and the loop ends when none is left.
                while (reader.IsStartElement("Item") || reader.ReadToFollowing("Item"))
                {
                    //GUID
                    string guid = reader.GetAttribute("Guid");
                    reader.ReadStartElement("Item");
                    // Enabled must come before Visible inside each Item. Text counts as true only
                    // if it equals true in any letter case after trimming, so values like yes or 1
                    // count as false.
                    reader.ReadStartElement("Enabled");
                    bool enabled = reader.ReadContentAsString().Trim().Equals(
                        bool.TrueString, StringComparison.InvariantCultureIgnoreCase);
                    reader.ReadEndElement();
                    reader.ReadStartElement("Visible");
                    bool visible = reader.ReadContentAsString().Trim().Equals(
                        bool.TrueString, StringComparison.InvariantCultureIgnoreCase);
                    reader.ReadEndElement();

                    // Example: Enabled true and Visible false give a value equal to Enabled alone,
                    // which the check below turns into NotVisibleNotEnabled, so a hidden control
                    // is never enabled.
                    LockdownStatus lockDownStatus = LockdownStatus.NotVisibleNotEnabled;
                    lockDownStatus |= enabled ? LockdownStatus.Enabled : 0;
                    lockDownStatus |= visible ? LockdownStatus.Visible : 0;

                    if (lockDownStatus == LockdownStatus.Enabled)
                    {
                        lockDownStatus = LockdownStatus.NotVisibleNotEnabled;
                    }

                    // A missing or malformed Guid attribute makes the Guid constructor throw,
                    // leaving the items already read in the map. A repeated GUID keeps its last
                    // entry.
                    _configuredControlStatus[new Guid(guid)] = lockDownStatus;
                }
            }
        }

        public static LockdownStatus GetLockDownStatus(Guid id)
        {
            if (_configuredControlStatus.ContainsKey(id))
            {
                return _configuredControlStatus[id];
            }
            
            // Caches the default so later queries for the same id are answered from the map.
            _configuredControlStatus.Add(id, LockdownStatus.Visible|LockdownStatus.Enabled);
            
            return LockdownStatus.Visible|LockdownStatus.Enabled;
        }
    }
}
