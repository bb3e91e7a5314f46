Imports System.Xml
Imports Alsavan.Configuration
Imports Alsavan.Configuration.IO

Public Class ReadWriteConfigTests
    ''' <summary>
    ''' This key passes the strength check that refuses a key of 24 identical letters.
    ''' </summary>
    Private Const StrongKey As String = "Kx7#pQ2!mZ9$wR4&tY6*uI8("

    ''' <summary>
    ''' Reopens a saved file. By default the file is unencrypted and "defaultkey" is the key.
    ''' </summary>
    Private Shared Function Open(ByVal file As String, Optional ByVal crypted As Boolean = False, Optional ByVal key As String = "defaultkey") As ReadWriteConfig
        Return New ReadWriteConfig(file, crypted, key)
    End Function

    <Fact>
    Public Sub SectionsAndValuesAreSavedAndReadBack()
        Dim file As String = NewTempPath("app.config.xml")
        Dim cfg As New ReadWriteConfig(file)
        cfg("Main").Set("Name", "first")
        ' Indexing a section by name yields a nested section, so Main holds both items and the
        ' Window subsection.
        cfg("Main")("Window").Set("Left", "10")
        ' A second Set on the same key replaces the value instead of adding another item; the
        ' single-item count at the end of the test confirms it.
        cfg("Main").Set("Name", "second")
        cfg.Save()
        Dim copy As String = NewTempPath("copy.xml")
        ' Save with no argument writes to the constructor's path, and Save(copy) writes the same
        ' content elsewhere; the loop rereads both.
        cfg.Save(copy)

        For Each saved As String In {file, copy}
            Dim reread As New ReadWriteConfig(saved)
            Assert.Equal("second", reread("Main").Get("Name"))
            Assert.Equal("10", reread("Main")("Window").Get("Left"))
            ' Get returns Nothing for a missing key unless a fallback is supplied.
            Assert.Null(reread("Main").Get("Missing"))
            Assert.Equal("fallback", reread("Main").Get("Missing", "fallback"))
            ' XML gives the section's own item markup, with the key attribute ahead of the value
            ' attribute.
            Assert.Equal("<item key=""Left"" value=""10"" />", reread("Main")("Window").XML)
        Next
        Dim doc As New XmlDocument()
        doc.Load(file)
        Assert.Equal(1, doc.SelectNodes("//item[@key='Name']").Count)
    End Sub

    <Fact>
    Public Sub ValueExistSeesItemsAndBase64Entries()
        Dim section As ConfigSection = Open(NewTempPath("exist.xml"))("S")
        section.Set("plain", "1")
        ' ValueExist finds a key whether it was stored with Set or with SetCrypted.
        section.SetCrypted("secret", "2")
        Assert.True(section.ValueExist("plain"))
        Assert.True(section.ValueExist("secret"))
        Assert.False(section.ValueExist("none"))
    End Sub

    <Fact>
    Public Sub EmptySectionNameThrows()
        Dim cfg As New ReadWriteConfig(NewTempPath("empty.xml"))
        ' Assert.Throws needs the exact Exception type, so a blank section name and an empty
        ' subsection name must both raise a plain Exception.
        Assert.Throws(Of Exception)(Function() cfg(" "))
        Assert.Throws(Of Exception)(Function() cfg("S")(""))
    End Sub

    <Fact>
    Public Sub TypedValuesRoundTrip()
        Dim file As String = NewTempPath("typed.xml")
        Dim cfg As New ReadWriteConfig(file)
        Dim s As ConfigSection = cfg("Typed")
        ' The moment has whole seconds, so the round trip can be checked with exact equality.
        Dim moment As New DateTime(2026, 12, 15, 10, 30, 5)
        s.SetBoolean("bool", True)
        ' The value 200 lies above the signed byte range, so it checks that the byte is stored
        ' unsigned.
        s.SetByte("byte", 200)
        s.SetInteger("int", -42)
        ' The value 1099511627776 is 2^40, beyond Integer range, so it checks full Long storage.
        s.SetLong("long", 1099511627776L)
        s.SetSingle("single", 1.5F)
        s.SetDouble("double", 2.25)
        s.SetDateTime("date", moment)
        ' An alpha of 128 checks that transparency survives. The colors are later compared by
        ' ToArgb because Color equality also compares naming state.
        s.SetColor("color", Color.FromArgb(128, 10, 20, 30))
        s.SetSize("size", New Size(3, 4))
        s.SetPoint("point", New Point(5, 6))
        ' The array is saved with a description, and GetStringArray returns that description
        ' through its ByRef argument.
        s.SetStringArray("list", {"a", "b", "c"}, "letters")
        cfg.Save()

        s = Open(file)("Typed")
        Assert.True(s.GetBoolean("bool"))
        Assert.Equal(CByte(200), s.GetByte("byte"))
        Assert.Equal(-42, s.GetInteger("int"))
        Assert.Equal(1099511627776L, s.GetLong("long"))
        Assert.Equal(1.5F, s.GetSingle("single"))
        Assert.Equal(2.25, s.GetDouble("double"))
        Assert.Equal(moment, s.GetDateTime("date"))
        Assert.Equal(Color.FromArgb(128, 10, 20, 30).ToArgb(), s.GetColor("color").ToArgb())
        Assert.Equal(New Size(3, 4), s.GetSize("size"))
        Assert.Equal(Of Object)(New Point(5, 6), s.GetPoint("point"))
        Dim description As String = Nothing
        Assert.Equal({"a", "b", "c"}, s.GetStringArray("list", description))
        Assert.Equal("letters", description)
    End Sub

    <Fact>
    Public Sub AbsentOrUnparsableValuesGiveTheDefault()
        Dim s As ConfigSection = Open(NewTempPath("defaults.xml"))("D")
        ' An unparsable value and a missing key must both yield the default passed to each typed
        ' getter.
        s.Set("bad", "not a value")
        For Each key As String In {"bad", "absent"}
            Assert.True(s.GetBoolean(key, True))
            Assert.Equal(CByte(7), s.GetByte(key, 7))
            Assert.Equal(7, s.GetInteger(key, 7))
            Assert.Equal(7L, s.GetLong(key, 7))
            Assert.Equal(7.5F, s.GetSingle(key, 7.5F))
            Assert.Equal(7.5, s.GetDouble(key, 7.5))
            ' Without a default, GetDateTime falls back to DateTime.MinValue and GetColor to
            ' Color.Empty; GetColor's default is given as an ARGB integer.
            Assert.Equal(DateTime.MinValue, s.GetDateTime(key))
            Assert.Equal(Color.Red.ToArgb(), s.GetColor(key, Color.Red.ToArgb()).ToArgb())
            Assert.True(s.GetColor(key).IsEmpty)
        Next
        ' The getters without a default give Size.Empty, Nothing for a font or bitmap, and an
        ' empty string array.
        Assert.Equal(Size.Empty, s.GetSize("absent"))
        Assert.Null(s.GetFont("absent"))
        Assert.Null(s.GetBitmap("absent"))
        Assert.Empty(s.GetStringArray("absent"))
    End Sub

    <Fact>
    Public Sub FontAndBitmapRoundTrip()
        Dim file As String = NewTempPath("drawing.xml")
        Dim cfg As New ReadWriteConfig(file)
        ' The size of 12.5 points and the combined Bold and Italic flags check that both survive
        ' the round trip exactly.
        Dim font As New Font(FontFamily.GenericSansSerif, 12.5F, FontStyle.Bold Or FontStyle.Italic)
        Dim bmp As New Bitmap(2, 2)
        bmp.SetPixel(0, 0, Color.Red)
        bmp.SetPixel(1, 1, Color.Blue)
        cfg("Look").SetFont("font", font)
        ' SetBitmap saves a description alongside the image, and GetBitmap returns it through a
        ' ByRef argument.
        cfg("Look").SetBitmap("logo", bmp, "the logo")
        cfg.Save()

        Dim s As ConfigSection = Open(file)("Look")
        Dim readFont As Font = s.GetFont("font")
        Assert.Equal(font.Name, readFont.Name)
        Assert.Equal(12.5F, readFont.Size)
        Assert.Equal(FontStyle.Bold Or FontStyle.Italic, readFont.Style)
        Dim description As String = Nothing
        Dim readBmp As Bitmap = s.GetBitmap("logo", description)
        Assert.Equal("the logo", description)
        Assert.Equal(New Size(2, 2), readBmp.Size)
        Assert.Equal(Color.Red.ToArgb(), readBmp.GetPixel(0, 0).ToArgb())
        Assert.Equal(Color.Blue.ToArgb(), readBmp.GetPixel(1, 1).ToArgb())
    End Sub

    <Fact>
    Public Sub CryptedValueNeedsTheConfigsKey()
        Dim file As String = NewTempPath("crypted-value.xml")
        ' Only the values set with SetCrypted are encrypted, under StrongKey; the file itself is
        ' later reopened as unencrypted with the same key.
        Dim cfg As New ReadWriteConfig(file, "Config", StrongKey)
        cfg("S").SetCrypted("password", "top secret")
        Assert.Equal("top secret", cfg("S").GetDecrypted("password"))
        ' The section's XML holds only the encrypted form, never the plain text.
        Assert.DoesNotContain("top secret", cfg("S").XML)
        Assert.Equal("none", cfg("S").GetDecrypted("absent", "none"))
        cfg.Save()

        Assert.Equal("top secret", Open(file, False, StrongKey)("S").GetDecrypted("password"))
        ' Decrypting under a different key gives some other text rather than raising an exception.
        Assert.NotEqual("top secret", Open(file, False, "An0ther$trongKey-9876543")("S").GetDecrypted("password"))
    End Sub

    <Fact>
    Public Sub EncryptedFileReadsBackOnlyUnderItsKey()
        ' The second key is made of non-ASCII characters, so the test covers keys beyond plain
        ' ASCII.
        For Each key As String In {StrongKey, "中文密码很长很长的钥匙"}
            Dim file As String = NewTempPath("crypted.xml")
            ' With crypted True the whole saved file is encrypted, so it holds no plain text and
            ' fails to load as XML.
            Dim cfg As New ReadWriteConfig(file, True, key)
            cfg("S").Set("user", "alice")
            cfg.Save()

            Assert.DoesNotContain("alice", System.IO.File.ReadAllText(file))
            Dim doc As New XmlDocument()
            Assert.ThrowsAny(Of XmlException)(Sub() doc.Load(file))
            Assert.Equal("alice", Open(file, True, key)("S").Get("user"))
        Next
    End Sub

    <Fact>
    Public Sub UnreadableFileIsReportedNotReplaced()
        Dim file As String = NewTempPath("crypted.xml")
        Dim cfg As New ReadWriteConfig(file, True, StrongKey)
        cfg("S").Set("user", "alice")
        cfg.Save()
        ' A wrong key makes opening the file throw, and the saved file is left intact, as the
        ' reopen under the right key shows.
        Assert.ThrowsAny(Of Exception)(Function() Open(file, True, "An0ther$trongKey-9876543"))
        Assert.Equal("alice", Open(file, True, StrongKey)("S").Get("user"))

        Dim damaged As String = NewTempPath("damaged.xml")
        ' Unclosed elements must surface as an XmlException and not be treated as an empty
        ' configuration.
        System.IO.File.WriteAllText(damaged, "<Config><section name=""S"">")
        Assert.ThrowsAny(Of XmlException)(Function() Open(damaged))
    End Sub

    <Fact>
    Public Sub WeakOrMissingKeyIsRefused()
        ' A key of 24 identical letters is refused with a plain Exception.
        Assert.Throws(Of Exception)(Function() New ReadWriteConfig(NewTempPath("weak.xml"), True, New String("a"c, 24)))
        ' Omitting the key when crypted is True raises ArgumentNullException.
        Assert.Throws(Of ArgumentNullException)(Function() New ReadWriteConfig(NewTempPath("nokey.xml"), True))
    End Sub

    <Fact>
    Public Sub AppStartKeepsGlobalAndUserSections()
        Dim file As String = NewTempPath("appstart.xml")
        ' AppStart opens the file with root element Settings. GlobalConfig is the section named
        ' __global, UserConfig is the section named after Environment.UserName, and Config is the
        ' underlying ReadWriteConfig that saves them.
        Dim app As New AppStart(file, "Settings")
        app.GlobalConfig.Set("theme", "dark")
        app.UserConfig.Set("recent", "a.txt")
        app.Config.Save()

        Dim doc As New XmlDocument()
        doc.Load(file)
        Assert.Equal("dark", doc.SelectSingleNode("/Settings/section[@name='__global']/item[@key='theme']/@value").Value)
        Assert.Equal("a.txt", doc.SelectSingleNode("/Settings/section[@name='" & Environment.UserName & "']/item[@key='recent']/@value").Value)
        Assert.Equal("a.txt", New AppStart(file, "Settings").UserConfig.Get("recent"))
    End Sub
End Class
