Imports System.Configuration
Imports System.Reflection
Imports System.IO

Namespace ShortCutFramework
Public Class AppSettings

    Public Const AdminConfigExtension As String = ".admin.config"
    Public Const ConfigKey_Admin_AppConfigPath As String = "AppConfigPath"
    Public Const ConfigKey_Application_ShortcutSources As String = "ShortcutSources"

    Private Shared pSettingsCollection As KeyValueConfigurationCollection
    ''' <summary>
    ''' Configuration settings file name.
    ''' </summary>
    Public Shared AppSettingsFileName As String


    ''' <summary>
    ''' Constructor.
    ''' </summary>
    Shared Sub New()
        ' load config 
        AppSettingsFileName = My.Application.Info.AssemblyName & ".dll.config"
        ' Loaded from the settings file; when no file is found it starts empty, so the
        ' single-argument GetConfigValue throws for every key until entries are added.
        pSettingsCollection = GetGlobalConfiguration()
        If pSettingsCollection Is Nothing Then
            pSettingsCollection = New KeyValueConfigurationCollection
        End If
    End Sub


    ''' <summary>
    ''' Access to settings configuration collection.
    ''' </summary>
    Public Shared ReadOnly Property ConfigurationCollection As KeyValueConfigurationCollection
        Get
            Return pSettingsCollection
        End Get
    End Property

    ''' <summary>
    ''' Returns configuration setting value for given key.
    ''' </summary>
    ''' <param name="key">Settings key.</param>
    Public Shared Function GetConfigValue(ByVal key As String) As String
        Return GetConfigValue(pSettingsCollection, key)
    End Function
    ''' <summary>
    ''' Returns configuration setting value for given key.
    ''' </summary>
    ''' <param name="config">Settings collection.</param>
    ''' <param name="key">Settings key.</param>
    Public Shared Function GetConfigValue(ByVal config As KeyValueConfigurationCollection, ByVal key As String) As String
        ' A missing key throws rather than returning Nothing, and a found value is returned
        ' trimmed.
        If Not config.AllKeys.Contains(key) Then
            Throw New ApplicationException(String.Format("Settings key {0} not found in configuration file.", key))
        End If

        Return config(key).Value.Trim()
    End Function
    ''' <summary>
    ''' Returns Nothing instead of throwing when no file is found or the file cannot be opened. The
    ''' override path is tried first, then the assembly folder's .dll.config file.
    ''' </summary>
    Private Shared Function GetGlobalConfiguration() As KeyValueConfigurationCollection
        'Read assembly path to get application settings config file path
        Dim AppConfigPath As String

        ' try user application data config location
        AppConfigPath = GetApplicationDataConfigPath()

        ' A folder path fails File.Exists, so the settings file name is appended: folder X becomes
        ' X\Name.dll.config, where Name is the assembly name. Path.Combine throws on null or
        ' invalid characters, and that is treated as no configuration.
        If String.IsNullOrEmpty(AppConfigPath) OrElse Not File.Exists(AppConfigPath) Then
            Try
                ' settings file in the application settings folder
                AppConfigPath = Path.Combine(AppConfigPath, AppSettingsFileName)

                If String.IsNullOrEmpty(AppConfigPath) OrElse Not File.Exists(AppConfigPath) Then
                    Return Nothing
                End If
            Catch ex As Exception
                Return Nothing
            End Try
        End If

        Dim configMap As New ExeConfigurationFileMap()

        ' setting config file
        configMap.ExeConfigFilename = AppConfigPath

        Dim adminConfig As System.Configuration.Configuration = Nothing
        ' Open failures are swallowed, so a malformed file yields Nothing rather than an
        ' exception.
        Try
            'open global configuration file from plaform config directory
            adminConfig = ConfigurationManager.OpenMappedExeConfiguration(configMap, ConfigurationUserLevel.None)
        Catch ex As Exception

        End Try

        If adminConfig Is Nothing Then
            Return Nothing
        End If

        'get settings '
        Return adminConfig.AppSettings.Settings
    End Function

#Region "Get Config Settings Files Path"

    ''' <summary>
    ''' Get Application settings path from common app data config path, that is installed during platform installation.
    ''' </summary>
    Private Shared Function GetApplicationDataConfigPath() As String
        Const configKey As String = ConfigKey_Admin_AppConfigPath

        ' read application settings folder path 
        Dim appConfig As KeyValueConfigurationCollection = OpenUserConfiguration()
        Dim appSettingsPath As String = String.Empty

        ' The indexer gives Nothing for an absent key, and without the override the assembly
        ' folder is returned.
        If appConfig Is Nothing OrElse appConfig(configKey) Is Nothing Then
            Return GetWellalorConfigPath()
        End If

        appSettingsPath = appConfig(configKey).Value
        ' The override must name the settings file itself, because a folder or a missing file
        ' fails File.Exists and falls back to the assembly folder.
        If Not File.Exists(appSettingsPath) Then
            Return GetWellalorConfigPath()
        End If

        Return appSettingsPath

    End Function
    ''' <summary>
    ''' Read User application data folder path for difetent application folders, if user has overriden any of the default folder paths.
    ''' </summary>
    Private Shared Function OpenUserConfiguration() As KeyValueConfigurationCollection

        Dim configMap As New ExeConfigurationFileMap()

        ' setting config file
        configMap.ExeConfigFilename = GetUserConfigPath()

        Dim adminConfig As System.Configuration.Configuration = Nothing
        ' Any failure while opening the override file yields Nothing, which leads to the
        ' assembly-folder fallback.
        Try

            'open global configuration file from plaform config directory
            adminConfig = ConfigurationManager.OpenMappedExeConfiguration(configMap, ConfigurationUserLevel.None)

            If adminConfig IsNot Nothing Then
                Return adminConfig.AppSettings.Settings
            End If

            Return Nothing

        Catch ex As Exception
            Return Nothing
        End Try

    End Function
    ''' <summary>
    ''' Get the folder of the executing assembly.
    ''' </summary>
    Private Shared Function GetWellalorConfigPath() As String
        Return Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location)

    End Function
    ''' <summary>
    ''' Get application name from the executing assembly file name.
    ''' </summary>
    Private Shared Function GetAppName() As String
        Return Path.GetFileNameWithoutExtension(Assembly.GetExecutingAssembly().Location)
    End Function


    ''' <summary>
    ''' Get admin.config file name.
    ''' </summary>
    Private Shared Function GetUserConfigExtension() As String

        Return GetAppName() & AdminConfigExtension

    End Function
    ''' <summary>
    ''' Get user.admin.config file path.
    ''' </summary>
    Private Shared Function GetUserConfigPath() As String
        ' For an assembly Foo.dll this is Foo.admin.config in the same folder.
        Return Path.Combine(GetWellalorConfigPath(), GetUserConfigExtension())

    End Function


#End Region


End Class
End Namespace
