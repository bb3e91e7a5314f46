Imports System.Environment
Imports System.Security.Cryptography
Imports System.Xml
Imports System.IO

Namespace Alsavan.Configuration.IO
''' <summary>
''' Holds one XmlDocument loaded from a file, which can be encrypted as a whole. It hands out
''' ConfigSection wrappers over its top-level sections and writes the document back on Save.
''' </summary>
Public Class ReadWriteConfig
    Implements IDisposable

    ''' <summary>non-crypted constructor</summary>
    ''' <param name="filename">配置文件路径</param>
    ''' <param name="toplevelelementname">顶层根节点名称</param>
    ''' <param name="cryptkey">密码</param>
    Public Sub New(ByVal filename As String, Optional ByVal toplevelelementname As String = "Config", Optional ByVal cryptkey As String = "defaultkey")
        ' Plain-file constructor: the file is read and written as ordinary XML. cryptkey is still
        ' stored and used by SetCrypted/GetDecrypted for single values.
        InternalNew(filename, False, cryptkey, toplevelelementname)
    End Sub

    ''' <summary>crypted constructor</summary>
    ''' <param name="filename">配置文件路径</param>
    ''' <param name="crypted">是否启用加密功能</param>
    ''' <param name="toplevelelementname">顶层根节点名称</param>
    ''' <param name="cryptkey">密码</param>
    Public Sub New(ByVal filename As String, ByVal crypted As Boolean, Optional ByVal cryptkey As String = Nothing, Optional ByVal toplevelelementname As String = "Config")
        ' With crypted set to True, the whole file is decrypted with cryptkey on load and
        ' encrypted with it on save.
        InternalNew(filename, crypted, cryptkey, toplevelelementname)
    End Sub

    Private _xmlfile As String
    Private _toplevelelementname As String
    Private _xmldoc As XmlDocument
    Private _iscrypted As Boolean
    ''' <summary>
    ''' Key for whole-file encryption and for the per-value b64 entries.
    ''' </summary>
    Private _cryptkey As String = "defaultkey"
    Private Sub InternalNew(ByVal filename As String, ByVal crypted As Boolean, Optional ByVal cryptkey As String = "defaultkey", Optional ByVal toplevelelementname As String = "Config")
        Dim cd As New CryptDecrypt
        ' The key goes through CryptDecrypt's check before any field is assigned.
        cd.CheckIfIsWeakKey(cryptkey) : cd = Nothing
        _xmlfile = filename
        _toplevelelementname = toplevelelementname
        _iscrypted = crypted
        _cryptkey = cryptkey
        _xmldoc = New XmlDocument
        ' With no resolver, external resources referenced by the loaded file are not fetched.
        _xmldoc.XmlResolver = Nothing
        Dim is_new_config As Boolean = True
        ' A missing file is not an error: the configuration starts empty and the first Save
        ' creates the file.
        If File.Exists(_xmlfile) Then
            Try
                If _iscrypted Then
                    cd = New CryptDecrypt
                    Dim memsrm As MemoryStream = cd.LoadAndDecrypt(filename, _cryptkey)
                    If Not memsrm Is Nothing Then
                        _xmldoc.Load(memsrm)
                        is_new_config = False
                    End If
                    memsrm.Close() : memsrm = Nothing : cd = Nothing
                Else
                    _xmldoc.Load(_xmlfile)
                    is_new_config = False
                End If
            Catch ex As Exception
                ' Load or decryption errors reach the caller, and construction does not fall back
                ' to an empty document.
                Throw
            End Try
        End If

        ' A new document gets only the XML declaration. The root element is added later, by
        ' Section.
        If is_new_config Then
            _xmldoc.AppendChild(_xmldoc.CreateXmlDeclaration("1.0", "UTF-8", Nothing))
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Only drops the document reference. Nothing is saved, so unsaved changes are lost.
        _xmldoc = Nothing
    End Sub

    ''' <summary>
    ''' For a loaded file the existing root is used whatever its name; otherwise a root named
    ''' TopLevelElementName is created on the first call. Each call returns a new ConfigSection over
    ''' the same shared document, so changes made through any of them are saved together.
    ''' </summary>
    Default Public ReadOnly Property Section(ByVal sectionname As String) As ConfigSection
        Get
            If sectionname.Trim.Length = 0 Then Throw New Exception("Section 名不能为空")
            Dim _toplevelelement As XmlNode
            If _xmldoc.DocumentElement Is Nothing Then
                _toplevelelement = _xmldoc.AppendChild(_xmldoc.CreateElement(_toplevelelementname))
            Else
                _toplevelelement = _xmldoc.DocumentElement
            End If

            Dim _sectionnode As XmlNode = _toplevelelement.SelectSingleNode("section[@name='" + sectionname + "']")
            If _sectionnode Is Nothing Then
                _sectionnode = _toplevelelement.AppendChild(_xmldoc.CreateElement("section"))
                AppendAttribute(_sectionnode, "name", sectionname)
            End If
            Return New ConfigSection(Me, _xmldoc, _sectionnode)
        End Get
    End Property

    Private Sub AppendAttribute(ByVal node As XmlNode, ByVal attrname As String, ByVal value As String)
        Dim attr As XmlAttribute = node.Attributes(attrname)

        ' An empty value removes the attribute; otherwise it is set or created.
        If value.Length > 0 Then
            If attr Is Nothing Then
                attr = _xmldoc.CreateAttribute(attrname)
                attr.Value = value
                node.Attributes.Append(attr)
            Else
                attr.Value = value
                node.Attributes.Append(attr)
            End If
        Else
            If Not attr Is Nothing Then
                node.Attributes.Remove(attr)
            End If
        End If
    End Sub

    Public Sub Save()
        ' Writes to the path given at construction.
        Save(_xmlfile)
    End Sub

    Public Sub Save(ByVal filename As String)
        ' In encrypted mode the document is serialized to memory first, and CryptDecrypt encrypts
        ' that stream and writes it to filename.
        If _iscrypted Then
            Dim memsrm As New MemoryStream
            _xmldoc.Save(memsrm)
            Dim cd As New CryptDecrypt
            cd.EncryptAndSave(filename, memsrm, _cryptkey)
            cd = Nothing : memsrm.Close() : memsrm = Nothing
        Else
            _xmldoc.Save(filename)
        End If

    End Sub

    Public ReadOnly Property CryptKey() As String
        Get
            Return _cryptkey
        End Get
    End Property

    Public ReadOnly Property IsCrypted() As Boolean
        Get
            Return _iscrypted
        End Get
    End Property

    Public ReadOnly Property TopLevelElementName() As String
        Get
            Return _toplevelelementname
        End Get
    End Property

    Public ReadOnly Property FileName() As String
        Get
            Return _xmlfile
        End Get
    End Property
End Class
End Namespace
