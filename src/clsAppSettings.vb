Imports System.IO
Imports System.Xml.Serialization

''' <summary>
''' The program's settings, kept in the XML file g_strAppSettingFileName beside the exe. A missing
''' file gives empty values and SiteID 0.
''' </summary>
<XmlRoot("AppSettings")>
Public Class clsAppSettings
    Public Property SQLConnectionString As String = ""
    Public Property SiteID As Integer = 0
    Public Property SiteName As String = ""
    Public Property LastRFIDRecordDate As String = ""
    Public Property LastRFIDRecordCheck As String = ""

    Private Shared ReadOnly Property FilePath As String
        Get
            ' Resolved against the application's base directory rather than the working directory,
            ' so load and save use the same file.
            Return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, g_strAppSettingFileName)
        End Get
    End Property

    ''' <summary>
    ''' With no file, a new instance holding the defaults above is returned. Elements missing from
    ''' an existing file also keep those defaults, because the serializer fills a new instance.
    ''' </summary>
    Friend Shared Function LoadSettings() As clsAppSettings
        If Not File.Exists(FilePath) Then Return New clsAppSettings
        Using srFile As New StreamReader(FilePath)
            Return CType(New XmlSerializer(GetType(clsAppSettings)).Deserialize(srFile), clsAppSettings)
        End Using
    End Function

    Friend Sub SaveSettings()
        ' Opening StreamWriter on a path replaces any existing file, so each save rewrites every
        ' property.
        Using swFile As New StreamWriter(FilePath)
            Dim xsSettings As New XmlSerializer(GetType(clsAppSettings))
            xsSettings.Serialize(swFile, Me)
        End Using
    End Sub
End Class
