' Stand-in for Microsoft SQL Server (MSDE), which these machines cannot have: a small TDS server on
' the loopback address that keeps each database in a SQLite file of its data folder and lets SQLite
' do the SQL work. It speaks only as much TDS as Mono's SqlClient needs and takes the Windows
' sign-in token of LOGIN7 unchecked.
'
' Usage: SqlServer.exe dataFolder [port]   (port 1433 when none)
Module Program
    Private dataFolder As String

    Sub Main(ByVal args As String())
        dataFolder = args(0)
        Dim port As Integer = If(args.Length > 1, CInt(args(1)), 1433)
        Directory.CreateDirectory(dataFolder)
        Using master As SqliteConnection = OpenDatabase("master")
            Using command As New SqliteCommand("CREATE TABLE IF NOT EXISTS sysdatabases (name TEXT PRIMARY KEY COLLATE NOCASE); INSERT OR IGNORE INTO sysdatabases (name) VALUES ('master')", master)
                command.ExecuteNonQuery()
            End Using
        End Using

        Dim listener As New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        Console.WriteLine("Stand-in SQL Server listening on port {0}, data in {1}", port, dataFolder)
        Do
            Dim client As TcpClient = listener.AcceptTcpClient()
            Dim session As New Threading.Thread(Sub() Serve(client))
            session.IsBackground = True
            session.Start()
        Loop
    End Sub

    Private Function DatabaseFile(ByVal name As String) As String
        Return Path.Combine(dataFolder, name & ".sqlite")
    End Function

    ''' <summary>
    ''' Opens (or makes) a database file and gives the connection the catalog that SQL-DMO reads:
    ''' the table syscomments keeps procedure and function texts, the views sysobjects and
    ''' syscolumns describe what the database holds.
    ''' </summary>
    Private Function OpenDatabase(ByVal name As String) As SqliteConnection
        Dim connection As New SqliteConnection("Data Source=" & DatabaseFile(name) & ";Version=3;Default Timeout=30")
        connection.Open()
        Using command As New SqliteCommand( _
            "CREATE TABLE IF NOT EXISTS syscomments (id TEXT PRIMARY KEY COLLATE NOCASE, xtype TEXT, text TEXT);" & _
            "CREATE TEMP VIEW sysobjects AS SELECT name AS id, name, CASE WHEN type = 'view' THEN 'V' " & _
            "WHEN name IN ('syscomments', 'sysdatabases') OR name LIKE 'sqlite%' THEN 'S' ELSE 'U' END AS xtype " & _
            "FROM main.sqlite_master WHERE type IN ('table', 'view') UNION ALL SELECT id, id, xtype FROM main.syscomments;" & _
            "CREATE TEMP VIEW syscolumns AS SELECT m.name AS id, c.name AS name, c.cid + 1 AS colid " & _
            "FROM main.sqlite_master m JOIN pragma_table_info(m.name) c WHERE m.type IN ('table', 'view');", connection)
            command.ExecuteNonQuery()
        End Using
        Return connection
    End Function

    Private Sub Serve(ByVal client As TcpClient)
        Dim database As SqliteConnection = Nothing
        Try
            Dim stream As NetworkStream = client.GetStream()
            Do
                Dim type As Byte
                Dim message As Byte() = ReadMessage(stream, type)
                If message Is Nothing Then Exit Do
                Dim reply As New Reply
                Select Case type
                    Case &H12 ' PRELOGIN: VERSION and ENCRYPTION (not supported)
                        reply.Bytes(0, 0, 11, 0, 6, 1, 0, 17, 0, 1, &HFF, 8, 0, 0, 0, 0, 0, 2)
                    Case &H10 ' LOGIN7
                        Dim name As String = Encoding.Unicode.GetString(message, BitConverter.ToUInt16(message, 68), 2 * BitConverter.ToUInt16(message, 70))
                        If name = "" Then name = "master"
                        If File.Exists(DatabaseFile(name)) Then
                            database = OpenDatabase(name)
                            reply.LoginAck()
                            reply.Done(0, 0)
                        Else
                            reply.ErrorMessage(String.Format("Cannot open database ""{0}"" requested by the login. The login failed.", name))
                            reply.Done(2, 0)
                        End If
                    Case &H1 ' SQL batch: ALL_HEADERS, then the text
                        Dim headers As Integer = BitConverter.ToInt32(message, 0)
                        RunBatch(database, Encoding.Unicode.GetString(message, headers, message.Length - headers), reply)
                    Case Else
                        Continue Do
                End Select
                reply.Send(stream)
            Loop
        Catch ex As IOException
        Finally
            If database IsNot Nothing Then database.Dispose()
            client.Close()
        End Try
    End Sub

    ''' <summary>Reads the packets of one message; Nothing when the client has gone.</summary>
    Private Function ReadMessage(ByVal stream As Stream, ByRef type As Byte) As Byte()
        Dim message As New MemoryStream
        Dim header(7) As Byte
        Do
            If Not ReadFully(stream, header) Then Return Nothing
            type = header(0)
            Dim payload((header(2) * 256 + header(3)) - 9) As Byte
            If Not ReadFully(stream, payload) Then Return Nothing
            message.Write(payload, 0, payload.Length)
        Loop Until (header(1) And 1) = 1
        Return message.ToArray()
    End Function

    Private Function ReadFully(ByVal stream As Stream, ByVal buffer As Byte()) As Boolean
        Dim done As Integer = 0
        While done < buffer.Length
            Dim count As Integer = stream.Read(buffer, done, buffer.Length - done)
            If count = 0 Then Return False
            done += count
        End While
        Return True
    End Function

    Private Sub RunBatch(ByVal database As SqliteConnection, ByVal sql As String, ByVal reply As Reply)
        Try
            Dim statement As String = Translate(database, sql)
            If statement IsNot Nothing Then
                Using command As New SqliteCommand(statement, database)
                    Using reader As SqliteDataReader = command.ExecuteReader()
                        Do
                            If reader.FieldCount > 0 Then reply.Result(reader)
                        Loop While reader.NextResult()
                    End Using
                End Using
            End If
            reply.Done(0, 0)
        Catch ex As Exception
            reply.ErrorMessage(ex.Message)
            reply.Done(2, 0)
        End Try
    End Sub

    ''' <summary>
    ''' Carries out the T-SQL that SQLite reads otherwise and returns Nothing, or returns the
    ''' statement for SQLite: TOP n becomes LIMIT n.
    ''' </summary>
    Private Function Translate(ByVal database As SqliteConnection, ByVal sql As String) As String
        Dim match As Match = Regex.Match(sql, "^\s*CREATE\s+DATABASE\s+\[?(.+?)\]?\s*;?\s*$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
        If match.Success Then
            Dim name As String = match.Groups(1).Value.Replace("]]", "]")
            If File.Exists(DatabaseFile(name)) Then
                Throw New InvalidOperationException(String.Format("Database '{0}' already exists. Choose a different database name.", name))
            End If
            OpenDatabase(name).Dispose()
            Using master As SqliteConnection = OpenDatabase("master")
                Using command As New SqliteCommand("INSERT INTO sysdatabases (name) VALUES (@name)", master)
                    command.Parameters.AddWithValue("@name", name)
                    command.ExecuteNonQuery()
                End Using
            End Using
            Return Nothing
        End If

        ' SQLite has no procedures or functions: their text is kept for SQL-DMO to list and read.
        match = Regex.Match(sql, "^\s*CREATE\s+(PROC|PROCEDURE|FUNCTION)\s+(?:\[?dbo\]?\.)?\[?([^\s\[\]\(]+)", RegexOptions.IgnoreCase)
        If match.Success Then
            Using command As New SqliteCommand("INSERT INTO syscomments (id, xtype, text) VALUES (@id, @xtype, @text)", database)
                command.Parameters.AddWithValue("@id", match.Groups(2).Value)
                command.Parameters.AddWithValue("@xtype", If(match.Groups(1).Value.ToUpper() = "FUNCTION", "FN", "P"))
                command.Parameters.AddWithValue("@text", sql.Trim())
                command.ExecuteNonQuery()
            End Using
            Return Nothing
        End If

        Return Regex.Replace(sql, "^(\s*SELECT\s+)TOP\s+(\d+)\s+(.*)$", "$1$3 LIMIT $2", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
    End Function
End Module
