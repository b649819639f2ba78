Imports System.Configuration
Imports MySql.Data.MySqlClient

Module GlobalData
    ''' <summary>
    ''' Written to WV_license.currentVersion when a standard, non-CustomClient key is activated.
    ''' </summary>
    Public VersionNow As String = "2.15.4"
    Public CustomClientVersion As String = ""
    ''' <summary>
    ''' groupClient, alreadyUsed and emailAddress are filled by CheckLK from the cache file or the
    ''' WV_license row.
    ''' </summary>
    Public groupClient As String = String.Empty
    Public alreadyUsed As Boolean
    Public emailAddress As String = String.Empty
    Public clientName As String = String.Empty
    Public GlobalGroupClient As String = String.Empty

    Public appData As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
    ''' <summary>
    ''' Folder names are relative AppSettings values placed under the user's local application data.
    ''' A missing setting makes Path.Combine throw when the module is first used.
    ''' </summary>
    Public defaultFolder As String = IO.Path.Combine(appData, ConfigurationManager.AppSettings("DefaultFolder"))
    Public WellelinFolder As String = IO.Path.Combine(appData, ConfigurationManager.AppSettings("WellelinFolder"))
    Public CustomTemplatePath As String = IO.Path.Combine(appData, ConfigurationManager.AppSettings("CustomTemplatePath"))

    Public LicenseKey As String = ConfigurationManager.AppSettings("LicenseKey")
    ''' <summary>
    ''' Every query helper in CheckLicenseKey opens a fresh MySqlConnection with this string.
    ''' </summary>
    Public connectionString As String = ConfigurationManager.AppSettings("ConnectionString")
    Public shortcutFilePath As String = ConfigurationManager.AppSettings("ShortcutPath")
    Public accessKey As String = ConfigurationManager.AppSettings("AccessKey")
    Public secretKey As String = ConfigurationManager.AppSettings("secretKey")
    Public spaceName As String = ConfigurationManager.AppSettings("spaceName")
    Public endpointUrl As String = ConfigurationManager.AppSettings("endpointUrl")
    Public OpenAIKey As String = ConfigurationManager.AppSettings("OpenAIKey")
    Public smtpHost As String = ConfigurationManager.AppSettings("SmtpHost")
    Public smtpPort As String = ConfigurationManager.AppSettings("SmtpPort")
End Module
