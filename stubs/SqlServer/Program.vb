' A stand-in for Microsoft SQL Server, the host of the Alta databases. It speaks SQL Server's wire
' protocol (TDS 7.4) on 127.0.0.1:1433 to the framework's own SqlClient and runs the statements on
' SQLite (Mono.Data.Sqlite), one file per database, seeded from seed\<database>.sql.
' Start: mono SqlServer.exe [data folder]   Stop: end the process (Ctrl+C or kill <pid>).
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text.RegularExpressions
Imports System.Threading
Imports Mono.Data.Sqlite

Public Module Program
    Friend User As String
    Friend Password As String
    Friend DataFolder As String

    Public Sub Main(args As String())
        Dim baseDir = AppDomain.CurrentDomain.BaseDirectory
        Dim settings = XDocument.Load(Path.Combine(baseDir, "SqlServer.settings.xml")).Root
        User = settings.Element("User").Value
        Password = settings.Element("Password").Value
        DataFolder = Path.GetFullPath(Path.Combine(baseDir, If(args.Length > 0, args(0), settings.Element("DataFolder").Value)))
        Directory.CreateDirectory(DataFolder)
        For Each script In Directory.GetFiles(Path.Combine(baseDir, "seed"), "*.sql")
            Dim file = Path.Combine(DataFolder, Path.GetFileNameWithoutExtension(script) & ".db")
            If IO.File.Exists(file) Then Continue For
            Using con As New SqliteConnection("Data Source=" & file)
                con.Open()
                ' text columns compare without regard to case, as under SQL Server's usual case-insensitive collation
                Dim sql = Regex.Replace(IO.File.ReadAllText(script), "\b(n?(var)?char\(\d+\)|uniqueidentifier)(?=[,)])", "$1 COLLATE NOCASE", RegexOptions.IgnoreCase)
                Using cmd As New SqliteCommand(sql, con)
                    cmd.ExecuteNonQuery()
                End Using
            End Using
        Next

        Dim listener As New TcpListener(IPAddress.Parse(settings.Element("Address").Value), CInt(settings.Element("Port").Value))
        listener.Server.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, True)
        listener.Start()
        Console.WriteLine("listening on {0}, data in {1}", listener.LocalEndpoint, DataFolder)
        Do
            Dim client = listener.AcceptTcpClient()
            Dim session As New TdsSession(client)
            Dim worker As New Thread(AddressOf session.Run) With {.IsBackground = True}
            worker.Start()
        Loop
    End Sub
End Module
