Imports System.Drawing
Imports System.IO
Imports System.Xml

Namespace Alsavan.Configuration.IO
''' <summary>
''' Wraps one element of a ReadWriteConfig document. Plain values are &lt;item key value&gt;
''' children, arrays are &lt;array&gt; children, and bitmaps and encrypted strings are &lt;b64&gt;
''' children.
''' </summary>
Public Class ConfigSection
    ''' <summary>
    ''' All three are kept as given. node must belong to doc, because every element and attribute
    ''' added below is created through doc and then appended under node.
    ''' </summary>
    Public Sub New(ByVal rwconfig As ReadWriteConfig, ByVal doc As XmlDocument, ByVal node As XmlNode)
        _rwconfig = rwconfig
        _doc = doc
        _node = node
    End Sub

    ''' <summary>
    ''' Returns a nested section by finding a child &lt;section&gt; whose name attribute matches. If
    ''' there is none, one is appended, so even reading a missing section changes the document and
    ''' shows up after Save. Names that are blank after trimming throw.
    ''' </summary>
    Default Public ReadOnly Property Section(ByVal sectionname As String) As ConfigSection
        Get
            If sectionname.Trim.Length = 0 Then Throw New Exception("Section 名不能为空！")

            Dim _sectionnode As XmlNode = _node.SelectSingleNode("section[@name='" + sectionname + "']")
            If _sectionnode Is Nothing Then
                ' AppendChild returns the appended element, so _sectionnode then refers to the new
                ' child.
                _sectionnode = _node.AppendChild(_doc.CreateElement("section"))
                AppendAttribute(_sectionnode, "name", sectionname)
            End If
            Return New ConfigSection(_rwconfig, _doc, _sectionnode)
        End Get
    End Property

#Region "常规方法"
    ''' <summary>
    ''' Creates the item element on first use, then rewrites its key and value attributes.
    ''' AppendAttribute removes an attribute when the value is empty, so Set("k", "") leaves an item
    ''' with no value attribute, and Get("k", "x") then returns "x".
    ''' </summary>
    Sub [Set](ByVal key As String, ByVal value As String)
        Dim _itemnode As XmlNode = _node.SelectSingleNode("item[@key='" + key + "']")
        If _itemnode Is Nothing Then
            _itemnode = _doc.CreateElement("item") : _node.AppendChild(_itemnode)
        End If

        AppendAttribute(_itemnode, "key", key)
        AppendAttribute(_itemnode, "value", value)
    End Sub

    ''' <summary>
    ''' Returns defval when the item is missing or has no value attribute.
    ''' </summary>
    Function [Get](ByVal key As String, Optional ByVal defval As String = Nothing) As String
        Dim tmp As String = InternalGet(key)
        If tmp Is Nothing Then
            Return defval
        Else
            Return tmp
        End If
    End Function

    ''' <summary>
    ''' Nothing means no item or no value attribute. This lets the typed getters tell a missing
    ''' value apart from text that does not parse.
    ''' </summary>
    Private Function InternalGet(ByVal key As String) As String
        Dim _itemnode As XmlNode = _node.SelectSingleNode("item[@key='" + key + "']")
        If Not _itemnode Is Nothing Then
            Return GetAttribute(_itemnode, "value", Nothing)
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Checks plain items first, then b64 nodes (bitmaps and encrypted strings). Array nodes are
    ''' not checked, so a key written only through SetStringArray reports False.
    ''' </summary>
    Function ValueExist(ByVal key As String) As Boolean
        Dim exist As Boolean = False
        Dim _itemnode As XmlNode
        _itemnode = _node.SelectSingleNode("item[@key='" + key + "']")
        If Not _itemnode Is Nothing Then exist = True
        If Not exist Then
            _itemnode = _node.SelectSingleNode("b64[@key='" + key + "']")
            If Not _itemnode Is Nothing Then exist = True
        End If
        Return exist
    End Function
#End Region

#Region "强类型版本"
#Region "Boolean"
    ' SetBoolean
    Sub SetBoolean(ByVal key As String, ByVal value As Boolean)
        ' Boolean.ToString writes "True" or "False", which Boolean.Parse reads back.
        [Set](key, value.ToString)
    End Sub

    ' GetBoolean
    Function GetBoolean(ByVal key As String, Optional ByVal defval As Boolean = False) As Boolean
        Dim tmp As String = InternalGet(key)
        If tmp Is Nothing Then
            Return defval
        End If
        Try
            ' Text that is not a boolean, such as "yes", makes Parse throw, and defval is
            ' returned.
            Return Boolean.Parse(tmp)
        Catch ex As Exception
            Return defval
        End Try
    End Function
#End Region

#Region "Byte"
    '// SetByte
    Sub SetByte(ByVal key As String, ByVal value As Byte)
        [Set](key, value.ToString)
    End Sub

    ' GetByte
    Function GetByte(ByVal key As String, Optional ByVal defval As Byte = 0) As Byte
        Dim tmp As String = InternalGet(key)
        If tmp Is Nothing Then Return defval
        Try
            ' Non-numeric text or a number outside 0..255 makes Parse throw, so defval is
            ' returned.
            Return Byte.Parse(tmp)
        Catch ex As Exception
            Return defval
        End Try
    End Function
#End Region

#Region "Integer"
    '// SetInteger
    Sub SetInteger(ByVal key As String, ByVal value As Integer)
        [Set](key, value.ToString)
    End Sub

    ' GetInteger
    Function GetInteger(ByVal key As String, Optional ByVal defval As Integer = 0) As Integer
        Dim tmp As String = InternalGet(key)
        If tmp Is Nothing Then
            Return defval
        Else
            Try
                ' Both ToString in SetInteger and Parse here use the current culture. Overflowing
                ' or non-numeric text returns defval.
                Return Integer.Parse([Get](key))
            Catch ex As Exception
                Return defval
            End Try
        End If
    End Function
#End Region

#Region "Long"
    '// SetLong
    Sub SetLong(ByVal key As String, ByVal value As Long)
        [Set](key, value.ToString)
    End Sub

    ' GetLong
    Function GetLong(ByVal key As String, Optional ByVal defval As Long = 0) As Long
        Dim tmp As String = InternalGet(key)
        If tmp Is Nothing Then
            Return defval
        Else
            Try
                Return Long.Parse([Get](key))
            Catch ex As Exception
                Return defval
            End Try
        End If
    End Function
#End Region

#Region "Single"
    '// SetSingle
    Sub SetSingle(ByVal key As String, ByVal value As Single)
        [Set](key, value.ToString)
    End Sub

    ' GetSingle
    Function GetSingle(ByVal key As String, Optional ByVal defval As Single = 0.0F) As Single
        Dim tmp As String = InternalGet(key)
        If tmp Is Nothing Then
            Return defval
        Else
            Try
                ' Single and Double are written and parsed with the current culture's number
                ' format. Text that format cannot parse returns defval.
                Return Single.Parse([Get](key))
            Catch ex As Exception
                Return defval
            End Try
        End If
    End Function
#End Region

#Region "Double"
    '// SetDouble
    Sub SetDouble(ByVal key As String, ByVal value As Double)
        [Set](key, value.ToString)
    End Sub

    ' GetDouble
    Function GetDouble(ByVal key As String, Optional ByVal defval As Double = 0.0#) As Double
        Dim tmp As String = InternalGet(key)
        If tmp Is Nothing Then
            Return defval
        Else
            Try
                Return Double.Parse([Get](key))
            Catch ex As Exception
                Return defval
            End Try
        End If
    End Function
#End Region

#Region "Font"
    '// Font
    Sub SetFont(ByVal key As String, ByVal value As Font)
        ' Font items carry fontname, size and style attributes instead of value. So Get returns
        ' its default for such a key, and GetFont reads only these three attributes.
        Dim _itemnode As XmlNode = _node.SelectSingleNode("item[@key='" + key + "']")
        If _itemnode Is Nothing Then
            _itemnode = _doc.CreateElement("item") : _node.AppendChild(_itemnode)
        End If

        AppendAttribute(_itemnode, "key", key)
        AppendAttribute(_itemnode, "fontname", value.Name)
        AppendAttribute(_itemnode, "size", value.Size.ToString)
        ' The style is stored as its integer flag value; for example, Bold or Italic combined is
        ' "3".
        AppendAttribute(_itemnode, "style", CInt(value.Style).ToString)
    End Sub

    Function GetFont(ByVal key As String, Optional ByVal defval As Font = Nothing) As Font
        Dim _itemnode As XmlNode = _node.SelectSingleNode("item[@key='" + key + "']")
        If _itemnode Is Nothing Then
            Return defval
        Else
            Try
                ' A missing attribute comes back as "" from GetAttribute, and the conversion then
                ' throws. So a partly written font item returns defval.
                Dim f As New Font(New FontFamily(GetAttribute(_itemnode, "fontname")), _
                                  CSng(GetAttribute(_itemnode, "size")), CType(Integer.Parse(GetAttribute(_itemnode, "style")), Drawing.FontStyle))
                Return f
            Catch ex As Exception
                Return defval
            End Try
        End If
    End Function
#End Region

#Region "Size"
    '// Size
    Sub SetSize(ByVal key As String, ByVal value As Size)
        ' Size and Point both use item elements and are told apart only by width/height versus
        ' x/y. A key reused for both keeps all four attributes.
        Dim _itemnode As XmlNode = _node.SelectSingleNode("item[@key='" + key + "']")
        If _itemnode Is Nothing Then
            _itemnode = _doc.CreateElement("item") : _node.AppendChild(_itemnode)
        End If

        AppendAttribute(_itemnode, "key", key)
        AppendAttribute(_itemnode, "width", value.Width.ToString)
        AppendAttribute(_itemnode, "height", value.Height.ToString)
    End Sub

    Sub SetPoint(ByVal key As String, ByVal value As Point)
        Dim _itemnode As XmlNode = _node.SelectSingleNode("item[@key='" + key + "']")
        If _itemnode Is Nothing Then
            _itemnode = _doc.CreateElement("item") : _node.AppendChild(_itemnode)
        End If

        AppendAttribute(_itemnode, "key", key)
        AppendAttribute(_itemnode, "x", value.X.ToString)
        AppendAttribute(_itemnode, "y", value.Y.ToString)
    End Sub

    Function GetSize(ByVal key As String, Optional ByVal defval As Object = Nothing) As Size
        Try
            Dim _itemnode As XmlNode = _node.SelectSingleNode("item[@key='" + key + "']")
            ' defval is an Object: Nothing converts to an empty Size (0, 0), and a boxed Size is
            ' returned as it is.
            If _itemnode Is Nothing Then Return defval
            ' The Point constructor of Size copies X into Width and Y into Height.
            Return New Size(New Point(CInt(GetAttribute(_itemnode, "width")), CInt(GetAttribute(_itemnode, "height"))))
        Catch ex As Exception
            Return defval
        End Try
    End Function

    Function GetPoint(ByVal key As String, Optional ByVal defval As Object = Nothing) As Point
        Try
            Dim _itemnode As XmlNode = _node.SelectSingleNode("item[@key='" + key + "']")
            If _itemnode Is Nothing Then Return defval
            Return New Point(CInt(GetAttribute(_itemnode, "x")), CInt(GetAttribute(_itemnode, "y")))
        Catch ex As Exception
            Return defval
        End Try
    End Function
#End Region

#Region "Color"
    '// Color
    Sub SetColor(ByVal key As String, ByVal value As Color)
        ' Stored as the signed 32-bit ARGB integer; for example, opaque red is "-65536".
        [Set](key, value.ToArgb.ToString())
    End Sub

    ''' <summary>
    ''' defval is an ARGB integer where 0 means no default. A missing or unparsable value then
    ''' returns an empty Color, so transparent black (ARGB 0) cannot be given as the default.
    ''' </summary>
    Function GetColor(ByVal key As String, Optional ByVal defval As Integer = 0) As Color
        Dim tmp As String = InternalGet(key)
        If tmp Is Nothing Then
            If defval = 0 Then
                Return Nothing
            Else
                Return Color.FromArgb(defval)
            End If
        End If

        Try
            Return Color.FromArgb(CInt(tmp))
        Catch ex As Exception
            If defval = 0 Then
                Return Nothing
            Else
                Return Color.FromArgb(defval)
            End If
        End Try
    End Function
#End Region

#Region "String Array"
    '/**
    ' * =====================
    ' * 字符串数组/列表 Methods
    ' * =====================
    ' */
    ' SetStringArray
    Sub SetStringArray(ByVal key As String, ByVal strarr() As String, Optional ByVal description As String = "")
        ' Arrays use their own <array> element with one <item> child per string, apart from any
        ' plain item with the same key.
        Dim _arraynode As XmlNode = _node.SelectSingleNode("array[@key='" + key + "']")
        If _arraynode Is Nothing Then
            _arraynode = _doc.CreateNode(XmlNodeType.Element, "array", "")
            _node.AppendChild(_arraynode)
        Else
            ' RemoveAll drops the old children and attributes alike, which is why key is written
            ' again below.
            _arraynode.RemoveAll()
        End If
        AppendAttribute(_arraynode, "key", key)
        ' An empty description removes the desc attribute, and GetStringArray then reports "".
        AppendAttribute(_arraynode, "desc", description)
        For Each v As Object In strarr
            Dim _itemnode As XmlNode = _doc.CreateNode(XmlNodeType.Element, "item", "")
            ' Each string is stored as element text, so characters such as < are escaped instead
            ' of being read as markup.
            _itemnode.InnerText = v.ToString
            _arraynode.AppendChild(_itemnode)
        Next
    End Sub

    ' GetStringArray
    Function GetStringArray(ByVal key As String, Optional ByRef description As String = "") As String()
        ' A missing array returns an empty array and leaves description unchanged.
        Dim _arraynode As XmlNode = _node.SelectSingleNode("array[@key='" + key + "']")
        If _arraynode Is Nothing Then Return New String() {}
        description = GetAttribute(_arraynode, "desc")
        If _arraynode.HasChildNodes Then
            ' Sized with upper bound Count - 1, which in VB gives exactly Count slots, one per
            ' child node.
            Dim strarr(_arraynode.ChildNodes.Count - 1) As String
            Dim i As Integer = 0
            For Each v As XmlNode In _arraynode.ChildNodes
                strarr(i) = v.InnerText : i += 1
            Next
            Return strarr
        Else
            Return New String() {}
        End If
    End Function
#End Region

#Region "Bitmap"
    '/**
    ' * ===============
    ' * 图片 Methods
    ' * ===============
    ' */
    ' SetBitmap
    Sub SetBitmap(ByVal key As String, ByVal bmp As Bitmap, Optional ByVal description As String = "")
        ' Bitmaps share the b64 element with encrypted strings, so SetBitmap and SetCrypted on the
        ' same key overwrite each other's text.
        Dim _bitmapnode As XmlNode = _node.SelectSingleNode("b64[@key='" + key + "']")
        If _bitmapnode Is Nothing Then
            _bitmapnode = _doc.CreateNode(XmlNodeType.Element, "b64", "")
            AppendAttribute(_bitmapnode, "key", key)
            _node.AppendChild(_bitmapnode)
        End If
        AppendAttribute(_bitmapnode, "desc", description)
        ' A Nothing bitmap only updates the description, and earlier image data stays in place.
        If bmp Is Nothing Then
            Return
        End If
        Dim mem As New MemoryStream
        ' Encoded as PNG, then as Base64, so the image bytes can be stored as XML character data.
        bmp.Save(mem, Drawing.Imaging.ImageFormat.Png)
        Dim encstr As String = Convert.ToBase64String(mem.ToArray)
        mem.Close() : mem = Nothing

        _bitmapnode.InnerText = encstr
    End Sub

    ' GetBitmap
    Function GetBitmap(ByVal key As String, Optional ByRef description As String = "") As Bitmap
        Dim _bitmapnode As XmlNode = _node.SelectSingleNode("b64[@key='" + key + "']")
        If Not _bitmapnode Is Nothing Then
            description = GetAttribute(_bitmapnode, "desc")
            Dim encstr As String = _bitmapnode.InnerText
            ' An empty b64 node, which holds only a description, returns Nothing instead of being
            ' passed to FromBase64String.
            If encstr.Length > 0 Then
                Dim bits() As Byte = Convert.FromBase64String(encstr)
                Dim mem As New MemoryStream(bits)
                Dim b As New Bitmap(mem) 'the bitmap keeps reading mem, so mem stays open
                Return b
            Else
                Return Nothing
            End If
        Else
            Return Nothing
        End If
    End Function

#End Region

#Region "Crypted"
    '/**
    ' * ============================================
    ' * 
    ' * Crypted 密文 Methods
    ' * 
    ' * ============================================
    ' */
    ' SetCrypted
    Sub SetCrypted(ByVal key As String, ByVal value As String)
        ' The text is produced by CryptDecrypt with the owning config's CryptKey. GetDecrypted can
        ' only reverse it through a config that holds the same key.
        Dim _encryptionnode As XmlNode = _node.SelectSingleNode("b64[@key='" + key + "']")
        If _encryptionnode Is Nothing Then
            _encryptionnode = _doc.CreateNode(XmlNodeType.Element, "b64", "")
            AppendAttribute(_encryptionnode, "key", key)
            _node.AppendChild(_encryptionnode)
        End If

        Dim crypter As New Configuration.IO.CryptDecrypt
        _encryptionnode.InnerText = crypter.Crypt(value, _rwconfig.CryptKey)
        crypter = Nothing
    End Sub

    ' GetDecrypted
    Function GetDecrypted(ByVal key As String, Optional ByVal defval As String = Nothing) As String
        Dim _encryptionnode As XmlNode = _node.SelectSingleNode("b64[@key='" + key + "']")

        ' A missing node or empty text returns defval unchanged.
        Dim decr As String = defval
        If Not _encryptionnode Is Nothing Then
            Dim tmp As String = _encryptionnode.InnerText
            If tmp.Length > 0 Then
                Dim crypter As New Configuration.IO.CryptDecrypt
                decr = crypter.Decrypt(tmp, _rwconfig.CryptKey)
                crypter = Nothing
            End If
        End If
        Return decr
    End Function
#End Region

#Region "日期"
    '/**
    ' * ============================================
    ' * 
    ' * 日期 Methods
    ' * 
    ' * ============================================
    ' */
    Sub SetDateTime(ByVal key As String, ByVal value As DateTime)
        ' ToString and Parse both use the current culture, and the default format has no
        ' fractional seconds. So the value read back can differ from the one written by less than
        ' a second.
        [Set](key, value.ToString)
    End Sub
    Function GetDateTime(ByVal key As String) As DateTime
        Dim tmp As String = InternalGet(key)
        ' Nothing converts to DateTime.MinValue, which is what a missing or unparsable value
        ' returns.
        If tmp Is Nothing Then Return Nothing
        Try
            Return DateTime.Parse([Get](key))
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
#End Region

#End Region


    ' XML code
    Public Property XML() As String
        Get
            ' Raw markup of everything under this section. Setting it replaces all items, arrays
            ' and subsections at once and throws on malformed XML.
            Return _node.InnerXml
        End Get
        Set(ByVal Value As String)
            _node.InnerXml = Value
        End Set
    End Property

    ' Save Configuration
    Sub Save()
        ' Writes the whole document through the owning ReadWriteConfig, not just this section.
        _rwconfig.Save()
    End Sub

    ''' <summary>
    ''' A Nothing or empty value removes the attribute; any other value sets it or creates it.
    ''' Appending an attribute already on the node leaves a single attribute of that name.
    ''' </summary>
    Private Sub AppendAttribute(ByVal node As XmlNode, ByVal attrname As String, ByVal value As String)
        Dim attr As XmlAttribute = node.Attributes(attrname)

        If Not String.IsNullOrEmpty(value) Then
            If attr Is Nothing Then
                attr = _doc.CreateAttribute(attrname)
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

    ''' <summary>
    ''' Returns "" for a missing attribute unless the caller passes Nothing, as InternalGet does to
    ''' signal absence.
    ''' </summary>
    Private Function GetAttribute(ByVal node As XmlNode, ByVal attrname As String, Optional ByVal defval As String = "") As String
        Dim attr As XmlAttribute = node.Attributes(attrname)
        If Not attr Is Nothing Then
            Return attr.Value
        Else
            Return defval
        End If
    End Function

    ''' <summary>
    ''' The document that owns _node; every element and attribute added here is created from it.
    ''' </summary>
    Private _doc As XmlDocument
    Private _node As XmlNode

    ''' <summary>
    ''' Owning config, which supplies CryptKey and Save.
    ''' </summary>
    Private _rwconfig As ReadWriteConfig
    Public ReadOnly Property ReadWriteConfig() As ReadWriteConfig
        Get
            Return _rwconfig
        End Get
    End Property
End Class
End Namespace
