/*
 * Tests the content-manager configuration: application identity, the version read from an ini
 * file, the extension tables of FileExts and GlobalInfo, and date-time patterns. Some tests edit
 * data files or depend on which static class is touched first. These run a static callback through
 * FreshDomain in a new AppDomain, optionally based on a copied output folder, so statics cached by
 * earlier tests cannot carry over. The callback stores its answer with SetResult, and Run returns
 * it. The other tests read the shared statics of the test domain directly.
 */
using System.IO;
using System.Linq;
using System.Threading;
using ContentManager.Configuration;
using Xunit;

namespace CsTests
{
    public class ContentManagerTests
    {
        [Fact]
        public void AppConfigNamesTheForensicProduct()
        {
            Assert.Equal("UFED", AppConfig.DeviceName);
            Assert.Equal("UFED Report Manager", AppConfig.Title);
            Assert.Matches(@"^\d+\.\d+\.\d+\.0$", AppConfig.Version);
            Assert.Contains(AppConfig.Title + " " + AppConfig.Version, AppConfig.ExtensiveInfo);
        }

        /// <summary>
        /// Runs inside the fresh domain, so AppConfig reads the version.ini of that domain's
        /// application base. A string crosses back to the test domain through domain data.
        /// </summary>
        private static void VersionFromIni()
        {
            FreshDomain.SetResult(AppConfig.Version);
        }

        [Theory]
        [InlineData("Major=2\nMinor=3\nRevision=4\nBuild=5\n", "2.3.4.5")]
        [InlineData("Major = 7\n", "7.8.5.0")]
        public void VersionIniGivesTheVersion(string keys, string version)
        {
            string folder = FreshDomain.CopyOfOutputFolder();
            // An [Other] section with Major=9 comes first, so the expected versions also check
            // that only keys under [Version] are used.
            File.WriteAllText(Path.Combine(folder, "ConfigurationFiles", "version.ini"), "[Other]\nMajor=9\n[Version]\n" + keys);
            Assert.Equal(version, FreshDomain.Run(VersionFromIni, folder));
        }

        /// <summary>
        /// This callback touches FileExts before GlobalInfo, and the next one does the reverse.
        /// Each runs in its own fresh domain, so whichever class is named first is initialized
        /// first. "MP3" checks that the match ignores case.
        /// </summary>
        private static void TransferableWhenFileExtsComesFirst()
        {
            FreshDomain.SetResult(FileExts.IsExtTransferable("jpg") && FileExts.IsExtTransferable("MP3") && !FileExts.IsExtTransferable("xyz")
                && GlobalInfo.Dict[GlobalTypes.eType.Images].FileExts.Contains("jpg"));
        }

        private static void TransferableWhenGlobalInfoComesFirst()
        {
            FreshDomain.SetResult(GlobalInfo.Dict[GlobalTypes.eType.Images].FileExts.Contains("jpg")
                && FileExts.IsExtTransferable("jpg") && !FileExts.IsExtTransferable("xyz"));
        }

        [Fact]
        public void FileExtsAreRightWhicheverClassComesFirst()
        {
            Assert.True((bool)FreshDomain.Run(TransferableWhenFileExtsComesFirst));
            Assert.True((bool)FreshDomain.Run(TransferableWhenGlobalInfoComesFirst));
        }

        [Fact]
        public void SupportedExtensionsPerType()
        {
            Assert.Contains("jpg", FileExts.GetSupportedExt(GlobalTypes.eType.Images));
            Assert.True(FileExts.IsExtSupported(GlobalTypes.eType.Images, "JPG"));
            Assert.False(FileExts.IsExtSupported(GlobalTypes.eType.Audio, "jpg"));
            // The All type is expected to have no extensions of its own.
            Assert.Empty(FileExts.GetSupportedExt(GlobalTypes.eType.All));
        }

        private static void ExtensionsOfEditedTypes()
        {
            FreshDomain.SetResult(string.Join(",", FileExts.GetSupportedExt(GlobalTypes.eType.Images))
                + "|" + FileExts.IsExtTransferable("abc"));
        }

        [Fact]
        public void TypesEntryOfNoContentTypeIsSkipped()
        {
            string folder = FreshDomain.CopyOfOutputFolder();
            // PNG sits under the images folder and abc under Thumbs. The expected "png|False"
            // means the extension is stored in lower case, and the entry whose folder names no
            // content type adds nothing.
            File.WriteAllText(Path.Combine(folder, "ConfigurationFiles", "types.xml"),
                "<Types><Type Extension='PNG'><Folder>images</Folder></Type><Type Extension='abc'><Folder>Thumbs</Folder></Type></Types>");
            Assert.Equal("png|False", FreshDomain.Run(ExtensionsOfEditedTypes, folder));
        }

        [Fact]
        public void ForensicAndContentExtensions()
        {
            Assert.True(FileExts.IsForensicExt("case.URP"));
            Assert.False(FileExts.IsForensicExt("case.ucp"));
            Assert.False(FileExts.IsForensicExt("case"));
            // A null name is expected to give false instead of throwing.
            Assert.False(FileExts.IsForensicExt(null));
            Assert.True(FileExts.IsContentExt("pack.ucp"));
            Assert.False(FileExts.IsContentExt("pack.urp"));
            Assert.False(FileExts.IsContentExt(""));
        }

        [Fact]
        public void GlobalInfoDescribesEveryContentType()
        {
            // Twelve content types in the table. AllContent and All are not among the media or
            // data types checked below.
            Assert.Equal(12, GlobalInfo.Dict.Count);
            Attributes images = GlobalInfo.Dict[GlobalTypes.eType.Images];
            Assert.Equal("Images", images.LocalizedName);
            // Order matters here, because Equal compares the two sequences element by element.
            Assert.Equal(new[] { "Thumbs", "Thumbnails" }, images.InternalDependency);
            Assert.Equal("Calls Log", GlobalInfo.Dict[GlobalTypes.eType.CallsLog].LocalizedName);
            Assert.False(GlobalInfo.Dict[GlobalTypes.eType.BackupReport].IsTransferable);
            Assert.Equal("CallsLog", GlobalInfo.LookUp[GlobalTypes.eType.CallsLog]);
            Assert.Equal(GlobalTypes.eType.CallsLog, GlobalInfo.ReverseLookUp["CallsLog"]);
            Assert.False(GlobalInfo.LookUp.ContainsKey(GlobalTypes.eType.All));
            // The reverse lookup is expected to be case-sensitive: "CallsLog" is found, "callslog"
            // is not.
            Assert.False(GlobalInfo.ReverseLookUp.ContainsKey("callslog"));
        }

        [Fact]
        public void SettingsReachTheAttributes()
        {
            Assert.True(GlobalInfo.Dict[GlobalTypes.eType.Notes].IsHideIfEmpty);
            Assert.False(GlobalInfo.Dict[GlobalTypes.eType.Calendar].IsHideIfEmpty);
            Assert.True(GlobalInfo.Dict.Values.All(attributes => attributes.IsLoadAllowed));
        }

        [Fact]
        public void MediaAndDataTypesSplitTheTable()
        {
            Assert.Equal(4, GlobalInfo.Dict.Keys.Count(GlobalInfo.IsMediaType));
            // Every type in the table is exactly one of media or data, so the four media types
            // leave the other eight as data types.
            Assert.All(GlobalInfo.Dict.Keys, type => Assert.NotEqual(GlobalInfo.IsMediaType(type), GlobalInfo.IsDataType(type)));
            Assert.False(GlobalInfo.IsMediaType(GlobalTypes.eType.AllContent) || GlobalInfo.IsDataType(GlobalTypes.eType.AllContent));
        }

        [Fact]
        public void DateTimePatternsAreTheCulturesOwn()
        {
            var format = Thread.CurrentThread.CurrentCulture.DateTimeFormat;
            Assert.Equal(format.ShortDatePattern + " " + format.LongTimePattern, DateTimePattern.ShortDateLongTimePattern);
            // The short time pattern is the long one with its seconds removed; for example
            // "h:mm:ss tt" becomes "h:mm tt".
            Assert.Equal(format.LongTimePattern.Replace(":ss", ""), DateTimePattern.ShortTimePattern);
            // The invariant long-time pattern must carry no AM/PM designator, so it stays a
            // 24-hour pattern.
            Assert.DoesNotContain("tt", DateTimePattern.InvariantLongTimePattern);
        }
    }
}
