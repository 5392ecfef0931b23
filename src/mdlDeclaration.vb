Option Strict Off
Option Explicit On

Module mdlDeclaration
    ' Global declarations

    Public g_strConnectionString As String

    Public g_appSettings As clsAppSettings = clsAppSettings.LoadSettings()

    Public Const g_strAppSettingFileName As String = "AppSettings.xml"
    ' Only a salted hash of the admin password is kept: PBKDF2 (Rfc2898DeriveBytes, HMAC-SHA1,
    ' 10000 rounds, 32 bytes) of the password with g_AdminPasswordSalt, both in Base64.
    Public Const g_AdminPasswordHash As String = "CsT0V5DoMkPLNERyuopKAGSbbG538jkrEYPdT8oz5Os="
    Public Const g_AdminPasswordSalt As String = "Y61GBSx/h1CJxWXMSYbCCg=="

	Public g_intSiteID As Integer = 0
	
	Public g_strSiteName As String = "Unknown"

	''' <summary>
	''' Starts at the time the module is first used, not at any record's date.
	''' </summary>
	Public g_dtLastRFIDRecordDate As Date = Date.Now
End Module
