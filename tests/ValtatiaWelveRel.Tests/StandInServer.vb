Imports System.Diagnostics
Imports System.Net
Imports System.Net.Sockets

''' <summary>
''' Starts the SQL Server stand-in on a free loopback port with a fresh database made from
''' database/schema.sql, points the program's connection string at it, and stops it by its process
''' id.
''' </summary>
Public Class StandInServer
    Implements IDisposable

    Public ReadOnly Property ConnectionString As String
    Public ReadOnly Property Folder As String = Path.Combine(Path.GetTempPath(), "welverel-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly m_pServer As Process

    Public Sub New()
        Dim strRoot As String = RepositoryRoot()
        Dim strServer As String = Directory.GetFiles(Path.Combine(strRoot, "stubs", "SqlServer", "bin"), "SqlServer.dll", SearchOption.AllDirectories).First()
        Directory.CreateDirectory(Folder)
        Dim tlPort As New TcpListener(IPAddress.Loopback, 0)
        tlPort.Start()
        Dim intPort As Integer = CType(tlPort.LocalEndpoint, IPEndPoint).Port
        tlPort.Stop()
        Dim psiServer As New ProcessStartInfo("dotnet", String.Format("exec ""{0}"" {1} ""{2}"" ""{3}""", strServer, intPort, Path.Combine(Folder, "test.db"), Path.Combine(strRoot, "database", "schema.sql"))) With {
            .UseShellExecute = False, .RedirectStandardOutput = True}
        m_pServer = Process.Start(psiServer)
        m_pServer.StandardOutput.ReadLine()
        ConnectionString = "Data Source=127.0.0.1," & intPort & ";Initial Catalog=WelveRel;User ID=sa;Password=stand-in;Connect Timeout=5"
        g_strConnectionString = ConnectionString
    End Sub

    Public Shared Function RepositoryRoot() As String
        Dim diFolder As New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        While Not Directory.Exists(Path.Combine(diFolder.FullName, "database"))
            diFolder = diFolder.Parent
        End While
        Return diFolder.FullName
    End Function

    ''' <summary>
    ''' Runs SQL with named values, for test data that the data layer does not write.
    ''' </summary>
    Public Sub Execute(ByVal strSQL As String, ParamArray aoValues() As Object)
        Using scConnection As New SqlConnection(ConnectionString)
            scConnection.Open()
            Using scCommand As New SqlCommand(strSQL, scConnection)
                For intIndex As Integer = 0 To aoValues.Length - 1 Step 2
                    scCommand.Parameters.AddWithValue(CStr(aoValues(intIndex)), aoValues(intIndex + 1))
                Next
                scCommand.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Adds a read of the tag at the site. The data layer's Insert leaves SiteID out.
    ''' </summary>
    Public Sub InsertRead(ByVal strBatch As String, ByVal strRFID As String, ByVal dtCreated As Date, ByVal intSiteID As Integer)
        Execute("INSERT INTO hBuffer (BufferID, BufferBatch, BufferRFID, BufferReaderName, BufferReaderCode, BufferDirection, BufferLatitude, BufferLongitude, BufferCreated, SiteID) " &
                "VALUES (@ID, @Batch, @RFID, 'Gate', 'G', 'IN', 0, 0, @Created, @SiteID)",
                "@ID", Guid.NewGuid(), "@Batch", strBatch, "@RFID", strRFID, "@Created", dtCreated, "@SiteID", intSiteID)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Process.GetProcessById(m_pServer.Id).Kill()
        m_pServer.WaitForExit()
        SqlConnection.ClearAllPools()
    End Sub
End Class

<CollectionDefinition("database")>
Public Class DatabaseCollection
    Implements ICollectionFixture(Of StandInServer)
End Class
