Imports System.Reflection
Imports System.Xml
Imports PriceSurfer.Configuration

''' <summary>Config is shared state, so every test of it stays in this class and runs in turn.</summary>
Public Class PriceSurferConfigTests
    ''' <summary>
    ''' Holds the per-instance temporary folder. Each test gets its own copy of Client.config, so
    ''' writes in one test never reach the shipped file or another test's copy.
    ''' </summary>
    Private ReadOnly folder As String

    Public Sub New()
        ' NewTempPath is used only for its fresh, unique folder; the file name it appends is
        ' dropped.
        folder = Path.GetDirectoryName(NewTempPath("Client.config"))
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Client.config"), Path.Combine(folder, "Client.config"))
        ' The setter takes a folder and appends the file name, as the next test's first assertion
        ' shows, and it loads the settings from that file.
        Config.ConfigFileName = folder
    End Sub

    <Fact>
    Public Sub ConfigFileNameReadsTheTitleOfTheShippedFile()
        Assert.Equal(folder & "\Client.config", Config.ConfigFileName)
        Assert.Equal("PriceSurfer", Config.GetAPPTitle)
        Assert.Equal("Data Source=PriceSurfer.mdb", Config.ConnectionString)
        Config.GetAPPTitle = "Renamed"
        ' Assigning the folder again reloads from the file, and the title still reads Renamed
        ' afterward.
        Config.ConfigFileName = folder
        Assert.Equal("Renamed", Config.GetAPPTitle)
    End Sub

    <Fact>
    Public Sub EverySettingIsWrittenAndReadBack()
        ' These properties are left out of the generic write-and-read loop; the remaining tests
        ' check several of them separately.
        Dim inMemory As String() = {"ZipPath", "DBTemplatePath", "DBQuotationPath", "TemplateProductRow", "ConfigFileName", "DataBaseFileName", "GetAPPTitle"}
        ' Each public shared property gets "value of <Name>" and must read it back; a read-only
        ' one only has to return something other than Nothing.
        For Each setting As PropertyInfo In GetType(Config).GetProperties(BindingFlags.Public Or BindingFlags.Static)
            If inMemory.Contains(setting.Name) Then Continue For
            If setting.CanWrite Then
                setting.SetValue(Nothing, "value of " & setting.Name, Nothing)
                Assert.Equal("value of " & setting.Name, setting.GetValue(Nothing, Nothing))
            Else
                Assert.NotNull(setting.GetValue(Nothing, Nothing))
            End If
        Next
        Dim doc As New XmlDocument()
        doc.Load(Path.Combine(folder, "Client.config"))
        ' The file entry keyed PSQuatationPath holds the value written through the PSQuotationPath
        ' property.
        Assert.Equal("value of PSQuotationPath", doc.SelectSingleNode("/configuration/appSettings/add[@key='PSQuatationPath']/@value").Value)
    End Sub

    <Fact>
    Public Sub SettingAKeyTheFileLacksAddsNothing()
        Dim file As String = Path.Combine(folder, "Client.config")
        Dim doc As New XmlDocument()
        doc.Load(file)
        ' Deleting the HotList5 entry produces a file that lacks that key.
        Dim hotList5 As XmlNode = doc.SelectSingleNode("/configuration/appSettings/add[@key='HotList5']")
        hotList5.ParentNode.RemoveChild(hotList5)
        doc.Save(file)

        Config.HotList5 = "report.apt"
        ' The assignment is dropped: the getter returns an empty string and the key does not
        ' reappear in the file.
        Assert.Equal("", Config.HotList5)
        Assert.DoesNotContain("HotList5", System.IO.File.ReadAllText(file))
    End Sub

    <Fact>
    Public Sub InMemoryPathsAndRow()
        Config.ZipPath = "C:\PS"
        ' The setter appends "\Temp\", so "C:\PS" reads back as "C:\PS\Temp\".
        Assert.Equal("C:\PS\Temp\", Config.ZipPath)
        Dim table As New DataTable()
        table.Columns.Add("Code")
        Dim row As DataRow = table.Rows.Add("A1")
        Config.TemplateProductRow = row
        ' The property returns the very DataRow it was given, and Nothing clears it; assigning a
        ' string fails with InvalidCastException.
        Assert.Same(row, Config.TemplateProductRow)
        Config.TemplateProductRow = Nothing
        Assert.Null(Config.TemplateProductRow)
        Assert.Throws(Of InvalidCastException)(Sub() Config.TemplateProductRow = "not a row")
    End Sub

    <Fact>
    Public Sub OperatingSystemOfThisMachineIsUnknown()
        ' The test expects a Unix platform, where GetOperatingSystemVersion reports "Unknown".
        Assert.Equal(PlatformID.Unix, Environment.OSVersion.Platform)
        Assert.Equal("Unknown", Config.GetOperatingSystemVersion())
    End Sub
End Class
