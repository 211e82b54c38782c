''' <summary>
''' The program's start, its settings and the protection of its runtime files.
''' </summary>
Public Module Globals
    ' Node list file in the working folder, stored protected.
    Public NodesInfo As String = "NodesInfo.xml"
    Public NodesFile, NodeMetadataEntityFile, AppSettingsKeyValidated, CurrentRepositoyUrl As String
    Public AppDataDirectory As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\" & Application.ProductName
    Public AppConfigFile As String = Path.Combine(AppDataDirectory, "appSigware.config")
    Public AppConfigFileOut As String = AppConfigFile & "_Mod"

    Public Sub Main()
        LoadConnection(True)
        Using Updates As New UpdatesFrm
            Updates.ShowDialog()
        End Using
        Application.Run(New OptionsFrm(New SWSecure.SecurityContext))
    End Sub

    ''' <summary>
    ''' With Reload, the user's protected config, when there is one, is read over the settings.
    ''' The next ContextMain opens the database of the node that the settings name.
    ''' </summary>
    Public Sub LoadConnection(Reload As Boolean)
        Dim s = AppConfiguration.Settings
        If Reload AndAlso File.Exists(AppConfigFile) Then
            For Each e In XElement.Load(New MemoryStream(Unprotect(AppConfigFile))).<appSettings>.<add>
                s(e.@key) = e.@value
            Next
        End If
        NodesFile = s("NodesFile")
        NodeMetadataEntityFile = s("MetadataEntityFile")
        AppSettingsKeyValidated = s("AppSettingsKeyValidated")
        ContextMain.ConnectionString = New MySqlConnectionStringBuilder With {.Server = s("NodeHost"), .Port = s("NodePort"),
            .Database = s("NodeServiceName"), .UserID = s("NodeUserName"), .Password = s("NodePassword"),
            .SslMode = MySqlSslMode.None, .CharacterSet = "utf8mb4"}.ConnectionString
    End Sub

    ''' <summary>
    ''' Downloads the node list into the working folder and stores it protected.
    ''' </summary>
    Public Sub GetInfoNodesHttp()
        Dim FileName As String = Directory.GetCurrentDirectory() & "\" & NodesInfo
        Using wc As New Net.WebClient
            wc.DownloadFile(NodesFile, FileName)
        End Using
        EncryptFile(FileName, FileName & "_Mod")
    End Sub

    ' Files are protected for the current user (the framework's data protection); the new
    ' content goes to WorkFile first, then replaces FileName.
    Public Sub EncryptFile(FileName As String, WorkFile As String)
        ReplaceFile(FileName, WorkFile, ProtectedData.Protect(File.ReadAllBytes(FileName), Nothing, DataProtectionScope.CurrentUser))
    End Sub

    Public Sub DecryptFile(FileName As String, WorkFile As String)
        ReplaceFile(FileName, WorkFile, Unprotect(FileName))
    End Sub

    Private Function Unprotect(FileName As String) As Byte()
        Return ProtectedData.Unprotect(File.ReadAllBytes(FileName), Nothing, DataProtectionScope.CurrentUser)
    End Function

    Private Sub ReplaceFile(FileName As String, WorkFile As String, Content As Byte())
        File.WriteAllBytes(WorkFile, Content)
        File.Copy(WorkFile, FileName, True)
        File.Delete(WorkFile)
    End Sub
End Module

''' <summary>
''' The settings in memory: the defaults of the program's App.config, then the user's config.
''' </summary>
Public Class AppConfiguration
    Public Shared Settings As New Specialized.NameValueCollection

    Shared Sub New()
        Dim Config = ConfigurationManager.OpenExeConfiguration(GetType(AppConfiguration).Assembly.Location)
        For Each k As KeyValueConfigurationElement In Config.AppSettings.Settings
            Settings(k.Key) = k.Value
        Next
    End Sub
End Class
