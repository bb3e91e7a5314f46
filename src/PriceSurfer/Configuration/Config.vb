' Keeps the program's settings in shared members, some held only in memory and most read from or
' written to the appSettings section of an XML config file on every access. The ConfigFileName
' setter must run first: it fixes the file path that ReadFromConfig and WriteToConfig load each
' time, and it caches the application title. Each file-backed property maps to one fixed key, so
' its getter sees the file's current contents and its setter saves the whole file at once. A
' helper also turns the running platform's version numbers into a Windows release name.
Imports System.Xml
Namespace PriceSurfer.Configuration
''' -----------------------------------------------------------------------------
''' Project	 : PriceSurferServer
''' Class	 : Config
''' 
''' -----------------------------------------------------------------------------
''' <summary>
''' PriceSurferServer Configuration Settings
''' </summary>
''' <remarks>
''' </remarks>
''' -----------------------------------------------------------------------------
Public Class Config

    ''' <summary>
    ''' Backing field for TemplateProductRow; being Shared, one row is held for the whole process
    ''' and every caller sees the last row set.
    ''' </summary>
    Shared objProdRow As DataRow
#Region "Declarations"

    'Hold the config file name
    Private Shared ConFileName As String
    ''' <summary>
    ''' Cached copy of the AppTitle setting, filled when ConfigFileName is set and returned by
    ''' GetAPPTitle without re-reading the file.
    ''' </summary>
    Private Shared AppTitle As String
    ''' <summary>
    ''' These three names are held only in memory by DataBaseFileName, DBTemplatePath and
    ''' DBQuotationPath; they are never written to the config file and are empty again in a new
    ''' process.
    ''' </summary>
    Private Shared DBFileName As String
    Private Shared DBTemplateName As String
    Private Shared DBQuotationName As String
    Public Shared WarrantyCode As String
    Public Shared TemplateOpened As Integer
    Public Shared QuotationOpened As Integer
    Public Shared PriceListSelected As Integer
#End Region

#Region "Constants for importting"
    Public Shared CountryPosition As Short = 3
    ''' <summary>
    ''' The forms starting with "*." are wildcard patterns, while the ones ending in "Only" are bare
    ''' lower-case extensions with a leading dot.
    ''' </summary>
    Public Shared ReadOnly PriceListExtension As String = "*.Apt"
    Public Shared ReadOnly PriceListLSCAExtension As String = "*.Apl"
    Public Shared ReadOnly PriceListExtensionOnly As String = ".apt"
    Public Shared ReadOnly PriceListLSCAExtensionOnly As String = ".apl"

    Public Shared ReadOnly TemplateExtension As String = "*.Tpl"
    Public Shared ReadOnly QuotationExtension As String = "*.Quo"

    Public Shared ReadOnly DummyPricelist As String = "PL.dll"
    Public Shared ReadOnly DummyPricelistLSCA As String = "PLL.dll"
    Public Shared ReadOnly DummyDBTemplate As String = "PST.dll"
    Public Shared ReadOnly DummyDBQuotation As String = "PSQ.dll"
    Public Shared ReadOnly DummyQuotationTemplateDLL As String = "PSQT.dll"
    Public Shared ReadOnly DummyQuotationExcelTemplateDLL As String = "PSQET.dll"

    'Excel files
    Public Shared DummyExcelPricelist As String = "Pricelist.xls"
    Public Shared DummyExcelConvertPricelist As String = "PricelistExport.xls"
    Public Shared DummyExcelQuotation As String = "Quotation.xls"
    Public Shared DummyExcelConvertQuotation As String = "QuotationExport.xls"

    Public Shared DummyWordExport As String = "WordExport.doc"

    Private Shared TempZipPath As String

    ''' <summary>
    ''' Stores the given folder with "\Temp\" appended, so a value of "C:\Data" is read back as
    ''' "C:\Data\Temp\"; a folder that already ends in a backslash yields a doubled separator, and
    ''' Nothing yields just "\Temp\".
    ''' </summary>
    Public Shared Property ZipPath() As Object
        Set(ByVal Value As Object)
            TempZipPath = Value & "\Temp\"
        End Set
        Get
            Return TempZipPath
        End Get
    End Property

    Public Shared Property DBTemplatePath() As Object
        Set(ByVal Value As Object)
            DBTemplateName = CStr(Value)
        End Set
        Get
            Return DBTemplateName
        End Get
    End Property


    Public Shared Property DBQuotationPath() As Object
        Set(ByVal Value As Object)
            DBQuotationName = CStr(Value)
        End Set
        Get
            Return DBQuotationName
        End Get
    End Property

#End Region


#Region "Get Connection String"

    'New Code for Database
    Public Shared ReadOnly Property ConnectionString() As String
        Get
            ' Re-reads the file on each access; an empty string comes back when the key is absent
            ' from appSettings.
            Return ReadFromConfig("ConnectionString")
        End Get
    End Property

#End Region

    'New Code change for pricelist template products import from APINT.DLl

    Public Shared Property TemplateProductRow() As Object
        Get
            TemplateProductRow = objProdRow
        End Get
        Set(ByVal Value As Object)
            ' CType throws an InvalidCastException when the value is not a DataRow; Nothing is
            ' accepted and clears the stored row.
            objProdRow = CType(Value, DataRow)
        End Set
    End Property


#Region "Get File Name of Config File"

    Public Shared Property ConfigFileName() As String
        Get
            Return ConFileName
        End Get
        Set(ByVal Value As String)

            ' Takes a folder, not a file: a value of "D:\PS" gives "D:\PS\Client.config". The
            ' title is read right away, so the file must already exist there when this setter
            ' runs, and every other file-backed member depends on it having been set.
            ConFileName = Value & "\Client.config"

            AppTitle = ReadFromConfig("AppTitle")

        End Set
    End Property

    Public Shared Property DataBaseFileName() As String
        Get
            Return DBFileName
        End Get
        Set(ByVal Value As String)
            DBFileName = Value

        End Set
    End Property
#End Region

    Public Shared Property GetAPPTitle() As String
        Get
            ' Returns the cached title, so edits made directly to the file after ConfigFileName
            ' was set are not seen here.
            Return AppTitle
        End Get
        Set(ByVal Value As String)
            AppTitle = Value
            ' The cache is updated before saving, so the getter reflects the new title even when
            ' the AppTitle key is missing from the file and nothing is written there.
            WriteToConfig("AppTitle", AppTitle)

        End Set
    End Property

#Region "Get settings from config"
    ''' <summary>
    ''' Each property in this region maps to one fixed appSettings key: its getter loads the file
    ''' and returns "" for a missing key, and its setter saves the file, changing only a key that
    ''' already exists.
    ''' </summary>
    Public Shared Property PSHomePageURL() As String
        Get
            Return ReadFromConfig("PSHomePage")
        End Get
        Set(ByVal Value As String)
            WriteToConfig("PSHomePage", Value)
        End Set
    End Property
    ''' <summary>
    ''' Read-only, so the Default keys can only be changed by editing the file itself.
    ''' </summary>
    Public Shared ReadOnly Property PSDefaultHomePageURL() As Object
        Get
            Return ReadFromConfig("PSHomePageDefault")
        End Get
    End Property
    Public Shared Property PSUpdateURL() As String
        Get
            Return ReadFromConfig("PSUpdate")
        End Get
        Set(ByVal Value As String)
            WriteToConfig("PSUpdate", Value)
        End Set
    End Property
    Public Shared ReadOnly Property PSDefaultUpdateURL() As Object
        Get
            Return ReadFromConfig("PSUpdateDefault")
        End Get
    End Property
    Public Shared Property PSDownloadURL() As String
        Get
            Return ReadFromConfig("PSDownload")
        End Get
        Set(ByVal Value As String)
            WriteToConfig("PSDownload", Value)
        End Set
    End Property
    Public Shared ReadOnly Property PSDefaultDownloadURL() As String
        Get
            Return ReadFromConfig("PSDownloadDefault")
        End Get
    End Property

    Public Shared ReadOnly Property GetPSHelpContents() As String
        Get
            Return ReadFromConfig("PSHelpContents")
        End Get
    End Property
    Public Shared Property PSPricelistPath() As Object
        Get
            Return ReadFromConfig("PSPricelistPath")
        End Get
        Set(ByVal Value As Object)
            ' CStr converts the Object argument, so numbers or booleans passed here are stored as
            ' their string form.
            WriteToConfig("PSPricelistPath", CStr(Value))
        End Set
    End Property
    Public Shared Property PSOwnPricelistPath() As Object
        Get
            Return ReadFromConfig("PSOwnPricelistPath")
        End Get
        Set(ByVal Value As Object)
            WriteToConfig("PSOwnPricelistPath", CStr(Value))
        End Set
    End Property
    Public Shared Property PSTemplatePath() As Object
        Get
            Return ReadFromConfig("PSTemplatePath")
        End Get
        Set(ByVal Value As Object)
            WriteToConfig("PSTemplatePath", CStr(Value))
        End Set
    End Property
    Public Shared Property PSExportFilePath() As Object
        Get
            Return ReadFromConfig("PSExportFilePath")
        End Get
        Set(ByVal Value As Object)
            WriteToConfig("PSExportFilePath", CStr(Value))
        End Set
    End Property
    Public Shared Property PSQuotationPath() As Object
        Get
            ' The key is spelled "PSQuatationPath" and must match the entry in the file; changing
            ' the spelling here would make reads return "" and writes change nothing.
            Return ReadFromConfig("PSQuatationPath")
        End Get
        Set(ByVal Value As Object)
            WriteToConfig("PSQuatationPath", CStr(Value))
        End Set
    End Property
    Public Shared Property PSOfficeTemplatePath() As Object
        Get
            Return ReadFromConfig("PSOfficeTemplatePath")
        End Get
        Set(ByVal Value As Object)
            WriteToConfig("PSOfficeTemplatePath", CStr(Value))
        End Set
    End Property
    Public Shared Property DefaultPSPricelistPath() As Object
        Get
            Return ReadFromConfig("DefaultPSPricelistPath")
        End Get
        Set(ByVal Value As Object)
            WriteToConfig("DefaultPSPricelistPath", CStr(Value))
        End Set
    End Property
    Public Shared Property DefaultPSOwnPricelistPath() As Object
        Get
            Return ReadFromConfig("DefaultPSOwnPricelistPath")
        End Get
        Set(ByVal Value As Object)
            WriteToConfig("DefaultPSOwnPricelistPath", CStr(Value))
        End Set
    End Property
    Public Shared Property DefaultPSTemplatePath() As Object
        Get
            Return ReadFromConfig("DefaultPSTemplatePath")
        End Get
        Set(ByVal Value As Object)
            WriteToConfig("DefaultPSTemplatePath", CStr(Value))
        End Set
    End Property
    Public Shared Property DefaultPSExportFilePath() As Object
        Get
            Return ReadFromConfig("DefaultPSExportFilePath")
        End Get
        Set(ByVal Value As Object)
            WriteToConfig("DefaultPSExportFilePath", CStr(Value))
        End Set
    End Property
    Public Shared Property DefaultPSQuotationPath() As Object
        Get
            ' Uses the same "Quatation" spelling as PSQuotationPath, and it must match the file in
            ' the same way.
            Return ReadFromConfig("DefaultPSQuatationPath")
        End Get
        Set(ByVal Value As Object)
            WriteToConfig("DefaultPSQuatationPath", CStr(Value))
        End Set
    End Property
    Public Shared Property DefaultPSOfficeTemplatePath() As Object
        Get
            Return ReadFromConfig("DefaultPSOfficeTemplatePath")
        End Get
        Set(ByVal Value As Object)
            WriteToConfig("DefaultPSOfficeTemplatePath", CStr(Value))
        End Set
    End Property
    Public Shared Property PSDiscountStatus() As Object
        Get
            Return ReadFromConfig("PSDiscountStatus")
        End Get
        Set(ByVal Value As Object)
            ' Status and value settings are stored as text; callers get a String back through the
            ' Object type and must convert it themselves.
            WriteToConfig("PSDiscountStatus", CStr(Value))
        End Set
    End Property
    Public Shared Property PSDiscountValue() As Object
        Get
            Return ReadFromConfig("PSDiscountValue")
        End Get
        Set(ByVal Value As Object)
            WriteToConfig("PSDiscountValue", CStr(Value))
        End Set
    End Property
    Public Shared Property PSTaxStatus() As Object
        Get
            Return ReadFromConfig("PSTaxStatus")
        End Get
        Set(ByVal Value As Object)
            WriteToConfig("PSTaxStatus", CStr(Value))
        End Set
    End Property
    Public Shared Property PSTaxValue() As Object
        Get
            Return ReadFromConfig("PSTaxValue")
        End Get
        Set(ByVal Value As Object)
            WriteToConfig("PSTaxValue", CStr(Value))
        End Set
    End Property
    Public Shared Property PSTaxDescription() As Object
        Get
            Return ReadFromConfig("PSTaxDescription")
        End Get
        Set(ByVal Value As Object)
            WriteToConfig("PSTaxDescription", CStr(Value))
        End Set
    End Property

    Public Shared Property WinTile() As Object
        Get
            Return ReadFromConfig("WinTile")
        End Get
        Set(ByVal Value As Object)
            WriteToConfig("WinTile", CStr(Value))
        End Set
    End Property

    Public Shared ReadOnly Property GetAppVersion() As Object
        Get
            Return ReadFromConfig("Version")
        End Get

    End Property
    Public Shared ReadOnly Property GetQuotationTemplateNo() As Object
        Get
            Return ReadFromConfig("QTNo")
        End Get
    End Property
    Public Shared ReadOnly Property GetQuotationTemplateTitle() As Object
        Get
            Return ReadFromConfig("QTTitle")
        End Get

    End Property
    Public Shared Property GetQuotationCount() As Object
        Get
            Return ReadFromConfig("QCount")
        End Get
        Set(ByVal Value As Object)
            ' Updating the count takes one read and one write, each loading and parsing the file
            ' anew.
            WriteToConfig("QCount", CStr(Value))
        End Set
    End Property

    Public Shared Property GetQuotationOldIntial() As Object
        Get
            Return ReadFromConfig("QOldIntial")
        End Get
        Set(ByVal Value As Object)
            WriteToConfig("QOldIntial", CStr(Value))
        End Set
    End Property
    Public Shared ReadOnly Property DummyQuotationTemplate() As Object
        Get
            Return ReadFromConfig("QWordTemplate")
        End Get
    End Property

    Public Shared ReadOnly Property GetHelp() As Object
        Get
            ' Reads the same PSHelpContents key as GetPSHelpContents.
            Return ReadFromConfig("PSHelpContents")
        End Get
    End Property

    Public Shared ReadOnly Property DummyQuotationExcelTemplate() As Object
        Get
            Return ReadFromConfig("QExcelTemplate")
        End Get
    End Property

    ''' <summary>
    ''' The five HotList properties each own one key, HotList1 to HotList5; there is no indexed
    ''' access, so a sixth entry needs a new property and a new key in the file.
    ''' </summary>
    Public Shared Property HotList1() As String
        Get
            Return ReadFromConfig("HotList1")
        End Get
        Set(ByVal Value As String)
            WriteToConfig("HotList1", Value)
        End Set
    End Property
    Public Shared Property HotList2() As String
        Get
            Return ReadFromConfig("HotList2")
        End Get
        Set(ByVal Value As String)
            WriteToConfig("HotList2", Value)
        End Set
    End Property
    Public Shared Property HotList3() As String
        Get
            Return ReadFromConfig("HotList3")
        End Get
        Set(ByVal Value As String)
            WriteToConfig("HotList3", Value)
        End Set
    End Property
    Public Shared Property HotList4() As String
        Get
            Return ReadFromConfig("HotList4")
        End Get
        Set(ByVal Value As String)
            WriteToConfig("HotList4", Value)
        End Set
    End Property
    Public Shared Property HotList5() As String
        Get
            Return ReadFromConfig("HotList5")
        End Get
        Set(ByVal Value As String)
            WriteToConfig("HotList5", Value)
        End Set
    End Property


#End Region

#Region "Read config methods"
    ''' <summary>
    ''' Loads and parses the whole file on every call; with ConFileName unset, Load throws, and
    ''' nothing is cached between calls.
    ''' </summary>
    Private Shared Function ReadFromConfig(ByVal MyKey As String) As String

        'Now read from Config file
        'Create an XML document object
        Dim XMLParameters As New XmlDocument
        Dim objSearch As XmlNode

        ' Clearing the resolver stops the parser from fetching external resources the document
        ' refers to.
        XMLParameters.XmlResolver = Nothing
        XMLParameters.Load(ConFileName)

        'Use select single node to locate specific node
        objSearch = XMLParameters.DocumentElement.SelectSingleNode( _
                                    "/configuration/appSettings/add[@key=" & _
                                    Chr(34) & MyKey & Chr(34) & "]")

        ' The XPath query takes the first add element under appSettings whose key attribute equals
        ' MyKey wrapped in double quotes, so a key containing a double quote cannot be matched;
        ' with no match the result is an empty string.
        If objSearch Is Nothing Then
            ReadFromConfig = ""
        Else
            ' An add element that lacks a value attribute makes GetNamedItem return Nothing, and
            ' reading its Value then throws.
            ReadFromConfig = objSearch.Attributes.GetNamedItem("value").Value
        End If

        XMLParameters = Nothing
    End Function

    ''' <summary>
    ''' Returns MyValue unchanged whatever happens to the file. Only a key already present is
    ''' updated; a missing key adds nothing, yet the file is still saved, which rewrites it in the
    ''' XmlDocument's own formatting.
    ''' </summary>
    Private Shared Function WriteToConfig(ByVal MyKey As String, ByVal MyValue As String) As String

        Dim XMLParameters As New XmlDocument
        Dim objSearch As XmlNode

        WriteToConfig = MyValue

        XMLParameters.XmlResolver = Nothing
        XMLParameters.Load(ConFileName)

        'XMlDocument.DocumentElement selects single nodes
        objSearch = XMLParameters.DocumentElement.SelectSingleNode( _
                                    "/configuration/appSettings/add[@key=" & _
                                    Chr(34) & MyKey & Chr(34) & "]")

        'Change attribute
        If Not objSearch Is Nothing Then
            ' As in ReadFromConfig, the add element must carry a value attribute or this
            ' assignment throws.
            objSearch.Attributes.GetNamedItem("value").Value = MyValue
        End If

        'To permanently save changes you must save the document.
        XMLParameters.Save(ConFileName)

        XMLParameters = Nothing

    End Function
#End Region


    ''' <summary>
    ''' Maps the platform and version numbers to a release name. Win32Windows is split by the minor
    ''' number, e.g. minor 10 with build 2222 gives "Windows 98 Second Edition"; Win32NT is split by
    ''' the major number, with major 5 split again by minor.
    ''' </summary>
    Public Shared Function GetOperatingSystemVersion() As String
        ' Any exception is swallowed, and the function then returns Nothing.
        Try
            Dim osVer As OperatingSystem
            osVer = System.Environment.OSVersion

            Select Case osVer.Platform
                Case PlatformID.Win32Windows
                    ' A minor number other than 0, 10 or 90 leaves this Select without a Return,
                    ' so the function ends returning Nothing rather than "Unknown".
                    Select Case osVer.Version.Minor
                        Case 0
                            Return "Windows 95"
                        Case 10
                            If osVer.Version.Build = 2222 Then
                                Return "Windows 98 Second Edition"
                            Else
                                Return "Windows 98"
                            End If
                        Case 90
                            Return "Windows Me"
                    End Select
                Case PlatformID.Win32NT
                    Select Case osVer.Version.Major
                        Case 3
                            Return "Windows NT 3.51"
                        Case 4
                            Return "Windows NT 4.0"
                        Case 5
                            ' Major 5 with a minor number above 2 also falls through without a
                            ' Return and yields Nothing.
                            Select Case osVer.Version.Minor
                                Case 0
                                    Return "Windows 2000"
                                Case 1
                                    Return "Windows XP"
                                Case 2
                                    Return "Windows Server 2003"
                            End Select
                        ' Major numbers of 6 and above land here, as do those below 3.
                        Case Else
                            Return "Unknown"
                    End Select
                Case Else
                    Return "Unknown"
            End Select
        Catch
        End Try
    End Function

End Class
End Namespace
