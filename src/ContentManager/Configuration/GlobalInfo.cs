/*
 * Builds and caches a per-content-type registry of attributes, plus name lookups derived from it.
 * The Dict getter creates one Attributes record for each of twelve content types on first access.
 * Each record's hide-if-empty and load flags come from the application Settings through
 * GetSetting. LookUp and ReverseLookUp are each built lazily from Dict's keys, so they hold
 * exactly the types registered there. IsMediaType and IsDataType split those same twelve types
 * into two disjoint groups.
 */
using System.Collections.Generic;
using System.Linq;
using Utilities.Extensions;
using Settings = ContentManager.Configuration.Properties.Settings;
using Localization.Properties;

namespace ContentManager.Configuration
{
    public class GlobalTypes {
        /// <summary>
        /// Explicit values make Contacts 2, and each following member counts up by one, ending at
        /// All = 15; Undefined is -1. Dict never registers Undefined, AllContent or All, so lookups
        /// by those members find nothing.
        /// </summary>
        public enum eType { Undefined = -1, Contacts = 2, SMS, CallsLog, Calendar, Notes, Audio, Videos, Ringtones, Images, BackupReport, MMS, Email, AllContent, All };
    }

    /// <summary>
    /// Holds one content type's fixed settings. The setters are internal, so only this assembly can
    /// fill in or change a record.
    /// </summary>
    public sealed class Attributes : IPageInfo, IDataProxyInfo
    {
        /// <summary>
        /// True for SMS, MMS, Email, Notes and CallsLog; the other registered types leave it at
        /// false.
        /// </summary>
        public bool IsReadOnly { get; internal set; }
        public bool IsHideIfEmpty { get; internal set; }
        public string LocalizedName { get; internal set; }
        public GlobalTypes.eType TypeId { get; internal set; }
        public bool IsLoadAllowed { get; internal set; }
        /// <summary>
        /// False only for BackupReport among the registered types.
        /// </summary>
        public bool IsTransferable { get; internal set; }

        /// <summary>
        /// Holds alternative names; only BackupReport has any entries.
        /// </summary>
        public IList<string> Legacy { get; internal set; }
        public IList<string> FileExts { get; internal set; }
        /// <summary>
        /// Names of related sub-items kept with the same type, such as the thumbnail names under
        /// Images.
        /// </summary>
        public IList<string> InternalDependency { get; internal set; }
        /// <summary>
        /// Names other content must supply. These are the four media type names plus "Attachments"
        /// for BackupReport, and "Attachments" alone for MMS and Email.
        /// </summary>
        public IList<string> ExternalDependency { get; internal set; }
    }

    public static class GlobalInfo
    {
        /// <summary>
        /// Null until the first Dict access, then it holds the cached registry.
        /// </summary>
        private static ValueDictionary<GlobalTypes.eType, Attributes> _Dict;
        private static Dictionary<GlobalTypes.eType, string> _LookUp;
        private static Dictionary<string, GlobalTypes.eType> _ReverseLookUp;

        /// <summary>
        /// Looks up the Settings property named prefix plus the enum name. For example,
        /// "HideIfEmpty" with Contacts reads HideIfEmptyContacts, whose default is False. A null
        /// result counts as true. A non-null value that is not a bool makes the cast throw.
        /// </summary>
        private static bool GetSetting(GlobalTypes.eType type, string prefix)
        {
            object settingValue = ExReflection.GetNestedProperty(Settings.Default, prefix + type.ToString());
            return settingValue == null ? true : (bool)settingValue;
        }

        public static ValueDictionary<GlobalTypes.eType, Attributes> Dict
        {
            get
            {
                // The registry is filled in a local variable and assigned at the end. If a
                // constructor or settings read throws, _Dict stays null and the next access tries
                // again.
                if (_Dict == null)
                {
                    ValueDictionary<GlobalTypes.eType, Attributes> dict = new ValueDictionary<GlobalTypes.eType, Attributes>();
                    
                    // BackupReport's ExternalDependency is built from enum names with ToString, so
                    // renaming an enum member changes these strings too.
                    dict.Add(GlobalTypes.eType.BackupReport, new Attributes{ Legacy =  new List<string> {"BackupReport","BackupReportDetails","_backup_report_details"}, 
                        InternalDependency = new List<string>(), ExternalDependency = new List<string> {GlobalTypes.eType.Images.ToString(),GlobalTypes.eType.Videos.ToString(),GlobalTypes.eType.Audio.ToString(), GlobalTypes.eType.Ringtones.ToString(), "Attachments" }, 
                        IsTransferable = false, LocalizedName = Resources.g_strReport, TypeId=GlobalTypes.eType.BackupReport, FileExts = FileExts.GetSupportedExt(GlobalTypes.eType.BackupReport),  
                        IsHideIfEmpty = GetSetting(GlobalTypes.eType.BackupReport, "HideIfEmpty"), IsLoadAllowed = GetSetting(GlobalTypes.eType.BackupReport, "Load")});
                    dict.Add(GlobalTypes.eType.Contacts, new Attributes{ Legacy =  new List<string>(), InternalDependency = new List<string>(), ExternalDependency = new List<string>(), 
                    IsTransferable = true, LocalizedName = Resources.g_strContacts, TypeId = GlobalTypes.eType.Contacts, FileExts = FileExts.GetSupportedExt(GlobalTypes.eType.Contacts),
                        IsHideIfEmpty = GetSetting(GlobalTypes.eType.Contacts, "HideIfEmpty"), IsLoadAllowed = GetSetting(GlobalTypes.eType.Contacts, "Load")});
                    dict.Add(GlobalTypes.eType.SMS, new Attributes{ IsReadOnly =  true, Legacy =  new List<string>(), InternalDependency = new List<string>(), ExternalDependency = new List<string>(),
                        IsTransferable = true, LocalizedName = Resources.g_strSMS, TypeId = GlobalTypes.eType.SMS, FileExts = FileExts.GetSupportedExt(GlobalTypes.eType.SMS),
                        IsHideIfEmpty = GetSetting(GlobalTypes.eType.SMS, "HideIfEmpty"), IsLoadAllowed = GetSetting(GlobalTypes.eType.SMS, "Load")});
                    dict.Add(GlobalTypes.eType.MMS, new Attributes{ IsReadOnly =  true, Legacy =  new List<string>(), InternalDependency = new List<string>(), ExternalDependency = new List<string> () {"Attachments"},
                        IsTransferable = true, LocalizedName = Resources.g_strMMS, TypeId = GlobalTypes.eType.MMS, FileExts = FileExts.GetSupportedExt(GlobalTypes.eType.MMS),
                        IsHideIfEmpty = GetSetting(GlobalTypes.eType.MMS, "HideIfEmpty"), IsLoadAllowed = GetSetting(GlobalTypes.eType.MMS, "Load")});
                    dict.Add(GlobalTypes.eType.Email, new Attributes{ IsReadOnly =  true, Legacy =  new List<string>(), InternalDependency = new List<string>(), ExternalDependency = new List<string>() {"Attachments"}, 
                        IsTransferable = true, LocalizedName = Resources.g_strEmail, TypeId = GlobalTypes.eType.Email, FileExts = FileExts.GetSupportedExt(GlobalTypes.eType.Email),
                        IsHideIfEmpty = GetSetting(GlobalTypes.eType.Email, "HideIfEmpty"), IsLoadAllowed = GetSetting(GlobalTypes.eType.Email, "Load")});
                    dict.Add(GlobalTypes.eType.Calendar, new Attributes{ Legacy =  new List<string>(), InternalDependency = new List<string>(), ExternalDependency = new List<string>(), 
                        IsTransferable = true, LocalizedName = Resources.g_strCalendar, TypeId = GlobalTypes.eType.Calendar, FileExts = FileExts.GetSupportedExt(GlobalTypes.eType.Calendar),
                        IsHideIfEmpty = GetSetting(GlobalTypes.eType.Calendar, "HideIfEmpty"), IsLoadAllowed = GetSetting(GlobalTypes.eType.Calendar, "Load")});
                    dict.Add(GlobalTypes.eType.Notes, new Attributes{ IsReadOnly =  true, Legacy =  new List<string>(), InternalDependency = new List<string>(), ExternalDependency = new List<string>(), 
                        IsTransferable = true, LocalizedName = Resources.g_strNotes, TypeId = GlobalTypes.eType.Notes, FileExts = FileExts.GetSupportedExt(GlobalTypes.eType.Notes),
                        IsHideIfEmpty = GetSetting(GlobalTypes.eType.Notes, "HideIfEmpty"), IsLoadAllowed = GetSetting(GlobalTypes.eType.Notes, "Load")});
                    dict.Add(GlobalTypes.eType.CallsLog, new Attributes{ IsReadOnly =  true, Legacy =  new List<string>(), InternalDependency = new List<string>(), ExternalDependency = new List<string>(), 
                        IsTransferable = true, LocalizedName = Resources.g_strCallsLog, TypeId = GlobalTypes.eType.CallsLog, FileExts = FileExts.GetSupportedExt(GlobalTypes.eType.CallsLog),
                        IsHideIfEmpty = GetSetting(GlobalTypes.eType.CallsLog, "HideIfEmpty"), IsLoadAllowed = GetSetting(GlobalTypes.eType.CallsLog, "Load")});
                    dict.Add(GlobalTypes.eType.Images, new Attributes{ Legacy =  new List<string>(), InternalDependency = new List<string> {"Thumbs","Thumbnails"}, 
                        ExternalDependency = new List<string>(), IsTransferable = true, LocalizedName = Resources.g_strImages, TypeId = GlobalTypes.eType.Images, FileExts = FileExts.GetSupportedExt(GlobalTypes.eType.Images),
                        IsHideIfEmpty = GetSetting(GlobalTypes.eType.Images, "HideIfEmpty"), IsLoadAllowed = GetSetting(GlobalTypes.eType.Images, "Load")});
                    dict.Add(GlobalTypes.eType.Audio, new Attributes{ Legacy =  new List<string>(), InternalDependency = new List<string>(), ExternalDependency = new List<string>(), 
                        IsTransferable = true, LocalizedName = Resources.g_strAudio, TypeId = GlobalTypes.eType.Audio, FileExts = FileExts.GetSupportedExt(GlobalTypes.eType.Audio),
                        IsHideIfEmpty = GetSetting(GlobalTypes.eType.Audio, "HideIfEmpty"), IsLoadAllowed = GetSetting(GlobalTypes.eType.Audio, "Load")});
                    dict.Add(GlobalTypes.eType.Videos, new Attributes{ Legacy =  new List<string>(), InternalDependency = new List<string>(), ExternalDependency = new List<string>(), 
                        IsTransferable = true, LocalizedName = Resources.g_strVideos, TypeId = GlobalTypes.eType.Videos, FileExts = FileExts.GetSupportedExt(GlobalTypes.eType.Videos),
                        IsHideIfEmpty = GetSetting(GlobalTypes.eType.Videos, "HideIfEmpty"), IsLoadAllowed = GetSetting(GlobalTypes.eType.Videos, "Load")});
                    dict.Add(GlobalTypes.eType.Ringtones, new Attributes{ Legacy =  new List<string>(), InternalDependency = new List<string>(), ExternalDependency = new List<string>(),
                        IsTransferable = true, LocalizedName = Resources.g_strRingtones, TypeId = GlobalTypes.eType.Ringtones, FileExts = FileExts.GetSupportedExt(GlobalTypes.eType.Ringtones),
                        IsHideIfEmpty = GetSetting(GlobalTypes.eType.Ringtones, "HideIfEmpty"), IsLoadAllowed = GetSetting(GlobalTypes.eType.Ringtones, "Load")});

                    // Publishing only after all twelve Adds keeps callers from ever seeing a
                    // half-filled registry through this getter.
                    _Dict = dict;
                }
                return _Dict;
            }
        }

        /// <summary>
        /// Maps each registered type to its enum name, for example SMS to "SMS". The entries follow
        /// Dict's keys, so unregistered members such as All have no entry.
        /// </summary>
        public static Dictionary<GlobalTypes.eType, string> LookUp
        {
            get
            {
                if (_LookUp == null)
                {
                    // Aggregate threads a single new dictionary through every pair. Dict's keys
                    // are unique, so Add cannot meet a duplicate here.
                    _LookUp = Dict.Aggregate(new Dictionary<GlobalTypes.eType, string>(), (dict, pair) =>
                    {
                        dict.Add(pair.Key, pair.Key.ToString());
                        return dict;
                    });
                }
                return _LookUp;
            }
        }

        /// <summary>
        /// Inverse of LookUp, mapping enum names back to types. The default string comparer is
        /// case-sensitive, so "SMS" is found but "sms" is not.
        /// </summary>
        public static Dictionary<string, GlobalTypes.eType> ReverseLookUp
        {
            get
            {
                if (_ReverseLookUp == null)
                {
                    _ReverseLookUp = Dict.Aggregate(new Dictionary<string, GlobalTypes.eType>(), (dict, pair) =>
                    {
                        dict.Add(pair.Key.ToString(), pair.Key);
                        return dict;
                    });
                }
                return _ReverseLookUp;
            }
        }
        /// <summary>
        /// True for Audio, Videos, Ringtones and Images, which are the four types BackupReport
        /// lists as external dependencies.
        /// </summary>
        public static bool IsMediaType(GlobalTypes.eType type)
        {
            return (GlobalTypes.eType.Audio == type) || (GlobalTypes.eType.Videos == type) || (GlobalTypes.eType.Ringtones == type) || (GlobalTypes.eType.Images == type);
        }
        /// <summary>
        /// True for the other eight registered types. Undefined, AllContent and All fail both this
        /// test and IsMediaType.
        /// </summary>
        public static bool IsDataType(GlobalTypes.eType type)
        {
            return (GlobalTypes.eType.Contacts == type) || (GlobalTypes.eType.SMS == type) || (GlobalTypes.eType.CallsLog == type) || (GlobalTypes.eType.Calendar == type) || (GlobalTypes.eType.Notes == type) || (GlobalTypes.eType.BackupReport == type) || (GlobalTypes.eType.MMS == type) || (GlobalTypes.eType.Email == type);
        }

    }
}
