Option Strict Off
Option Explicit On

Module mdlDeclaration
    ' Global declarations

    Public g_strConnectionString As String

    Public g_appSettings As clsAppSettings = clsAppSettings.LoadSettings()

    Public Const g_strAppSettingFileName As String = "AppSettings.xml"
    Public Const g_AdminPassword As String = "<ADMIN_PASSWORD>"

	Public g_intSiteID As Integer = 0
	
	Public g_strSiteName As String = "Unknown"

	''' <summary>
	''' Starts at the time the module is first used, not at any record's date.
	''' </summary>
	Public g_dtLastRFIDRecordDate As Date = Date.Now
End Module
