Namespace Alsavan.Configuration
Public Class AppStart

    ''' <summary>
    ''' Opens the file through the plain-file ReadWriteConfig constructor, with the
    ''' toplevelelementname as the root name and "defaultkey" as the per-value key.
    ''' </summary>
    Public Sub New(ByVal _cfgFilePath As String, ByVal toplevelelementname As String)
        _config = New Alsavan.Configuration.IO.ReadWriteConfig(_cfgFilePath, toplevelelementname, "defaultkey")
    End Sub

    Private _config As IO.ReadWriteConfig
    Public Property Config() As IO.ReadWriteConfig
        Get
            Return _config
        End Get
        Set(ByVal Value As IO.ReadWriteConfig)
            _config = Value
        End Set
    End Property

    Public ReadOnly Property GlobalConfig() As IO.ConfigSection
        Get
            ' Section shared by all users, created on first access.
            Return _config("__global")
        End Get
    End Property

    ''' <summary>获取用户配置节</summary>
    Public ReadOnly Property UserConfig() As IO.ConfigSection
        Get
            ' Section named after the current OS user name. Each account gets its own settings in
            ' the same file.
            Return _config(System.Environment.UserName)
        End Get
    End Property

End Class
End Namespace
