/*
 * Maps content types to the file extensions listed in types.xml and answers extension checks
 * against that map. It also checks against the extensions of types marked transferable and against
 * the two configured default extensions. The static constructor fills the map once by matching
 * each Type element's Folder text to a type through GlobalInfo.LookUp. A missing or unreadable
 * file leaves the map empty instead of failing. GetSupportedExt hands out the stored lists
 * themselves, so anything callers add to them shows up in later lookups.
 */
using ContentManager.Configuration.Properties;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Xml;
using Utilities.Extensions;

namespace ContentManager.Configuration
{
    public static class FileExts
    {
        /// <summary>
        /// Keyed by type; each list holds lower-cased extensions in file order, with duplicates
        /// kept.
        /// </summary>
        private static readonly ValueDictionary<GlobalTypes.eType, IList<string>> ExtDict;

        static FileExts()
        {
            XmlDocument doc = new XmlDocument();
            ExtDict = new ValueDictionary<GlobalTypes.eType, IList<string>>();
            try
            {
                string configFile = Path.GetDirectoryName(Assembly.GetCallingAssembly().Location) + "\\" + Settings.Default.ConfigDirName + "\\types.xml";
                if (!File.Exists(configFile))
                {
                    return;
                }

                doc.Load(configFile);
            }
            catch
            {
                return;
            }

            // A file without a Types root or a Type lacking Folder or Extension throws here,
            // inside the static constructor, and the class becomes unusable.
            // GlobalInfo.LookUp may build GlobalInfo.Dict here, which takes its lists through
            // GetSupportedExt; filling ExtDict itself fills those same lists.
            ExtDict = doc["Types"].SelectNodes("Type").Cast<XmlElement>().Aggregate(
                ExtDict,
                (dict, element) =>
                {
                    // Folder text is matched case-insensitively against LookUp values. With no
                    // match, FirstOrDefault gives the default pair, and only a result whose key is
                    // not Undefined is stored.
                    KeyValuePair<GlobalTypes.eType, string> result =
                        GlobalInfo.LookUp.FirstOrDefault(pair => pair.Value.Equals(element["Folder"].InnerText, StringComparison.OrdinalIgnoreCase));

                    if (GlobalTypes.eType.Undefined != result.Key)
                    {
                        if (!dict.ContainsKey(result.Key))
                        {
                            dict.Add(result.Key, new List<string>());
                        }

                        dict[result.Key].Add(element.Attributes["Extension"].Value.ToLower());
                    }
                    return dict;
                });
        }

        public static IList<string> GetSupportedExt(GlobalTypes.eType type)
        {
            // An unknown type gets an empty list registered for it, so callers always receive a
            // list and anything they add to it stays in the map.
            if (!ExtDict.ContainsKey(type))
            {
                ExtDict.Add(type, new List<string>());
            }

            return ExtDict[type];
        }

        public static bool IsExtSupported(GlobalTypes.eType type, string ext)
        {
            // Only the given type's list is searched, case-insensitively, so "JPG" matches a
            // stored "jpg".
            return ExtDict.Keys.Any(key => key == type &&
                ExtDict[key].Any(ext2 => ext.Equals(ext2, StringComparison.OrdinalIgnoreCase)));
        }

        private static IList<string> _TransferableExt;
        public static IList<string> TransferableExt
        {
            get
            {
                if (_TransferableExt == null)
                {
                    // Gathers the extensions of every GlobalInfo.Dict entry marked transferable.
                    // Distinct then drops exact, case-sensitive duplicates, so lists {a, b} and
                    // {a} give {a, b}. The result is computed on first read and never rebuilt.
                    var lst = GlobalInfo.Dict.Values.Aggregate(new List<string>(), (res, attr) =>
                        {
                            if (attr.IsTransferable)
                                res.AddRange(attr.FileExts);
                            return res;
                        });


                    _TransferableExt = lst.Distinct().ToList();
                }

                return _TransferableExt;
            }
        }

        public static bool IsExtTransferable(string givenExt)
        {
            return TransferableExt.Any(ext => string.Equals(ext, givenExt, StringComparison.OrdinalIgnoreCase));
        }

        public static bool IsForensicExt(string _FilePath)
        {
            if (string.IsNullOrEmpty(_FilePath))
            {
                return false;
            }

            return IsExtMatched(_FilePath, Settings.Default.UFEDDefaultExt);
        }

        public static bool IsContentExt(string _FilePath)
        {
            if (string.IsNullOrEmpty(_FilePath))
            {
                return false;
            }

            return IsExtMatched(_FilePath, Settings.Default.UMEDefaultExt);
        }

        /// <summary>
        /// Path.GetExtension keeps the leading dot, which is removed before a case-insensitive
        /// comparison, so the configured extension is expected without a dot. For example,
        /// "case.ABC" matches "abc", while a path with no extension or an empty setting returns
        /// false.
        /// </summary>
        private static bool IsExtMatched(string filePath, string ext)
        {
            if (string.IsNullOrEmpty(filePath) || string.IsNullOrEmpty(ext))
            {
                return false;
            }

            string tmpExt = Path.GetExtension(filePath);
            if (string.IsNullOrEmpty(tmpExt))
            {
                return false;
            }

            int index = tmpExt.IndexOf(".");
            if (index != 0 || 0 != string.Compare(ext, tmpExt.Remove(index, 1), true))
            {
                return false;
            }

            return true;
        }
    }
}
