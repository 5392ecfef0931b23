' Stand-in for SQL Server: listens on 127.0.0.1 only and speaks as much TDS as SqlClient sends
' for this program, handing every statement to SQLite through Microsoft.Data.Sqlite.
' Usage: SqlServer <port> <database file> [script]
' The script (database/schema.sql) runs only when the database file does not exist yet.
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports Microsoft.Data.Sqlite

Module Program
    Function Main(args As String()) As Integer
        If args.Length < 2 Then
            Console.Error.WriteLine("usage: SqlServer <port> <database file> [script]")
            Return 2
        End If
        Dim strConnection As String = New SqliteConnectionStringBuilder With {.DataSource = args(1), .DefaultTimeout = 30}.ToString()
        If args.Length > 2 AndAlso Not File.Exists(args(1)) Then
            Using cnDatabase As New SqliteConnection(strConnection)
                cnDatabase.Open()
                Using cmScript As SqliteCommand = cnDatabase.CreateCommand()
                    cmScript.CommandText = File.ReadAllText(args(2))
                    cmScript.ExecuteNonQuery()
                End Using
            End Using
        End If
        Dim tlListener As New TcpListener(IPAddress.Loopback, Integer.Parse(args(0)))
        tlListener.Start()
        Console.WriteLine("SQL Server stand-in listening on 127.0.0.1:" & args(0))
        Do
            Dim tsSession As New TdsSession(tlListener.AcceptTcpClient(), strConnection)
            Dim thSession As New Thread(AddressOf tsSession.Run) With {.IsBackground = True}
            thSession.Start()
        Loop
    End Function
End Module
