' Stand-in for Microsoft SQL Server: speaks TDS on 127.0.0.1 and hands the SQL to SQLite.
' Usage: SqlServer <database file> [port]. A missing database file is made from seed.sql.

Module Program
    Sub Main(args As String())
        If args.Length < 1 Then
            Console.Error.WriteLine("usage: SqlServer <database file> [port]")
            Environment.Exit(2)
        End If
        Dim dbPath = Path.GetFullPath(args(0)), port = If(args.Length > 1, Integer.Parse(args(1)), 1433)
        Dim isNew = Not File.Exists(dbPath)
        Try
            Using c As New SqliteConnection("Data Source=" & dbPath), cmd = c.CreateCommand()
                c.Open()
                cmd.CommandText = "PRAGMA journal_mode = WAL;"
                If isNew Then cmd.CommandText &= Session.Rewrite(File.ReadAllText(Path.Combine(AppContext.BaseDirectory, "seed.sql")))
                cmd.ExecuteNonQuery()
            End Using
        Catch When isNew
            SqliteConnection.ClearAllPools()
            File.Delete(dbPath)
            Throw
        End Try
        Dim listener As New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        Console.WriteLine($"listening on 127.0.0.1:{port}")
        Do
            Dim client = listener.AcceptTcpClient()
            Dim session As New Session(client, dbPath)
            Dim t As New Thread(AddressOf session.Run) With {.IsBackground = True}
            t.Start()
        Loop
    End Sub
End Module
