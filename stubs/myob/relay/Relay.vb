' Stand-in for MYOB's ODBC driver (relay part): a TCP relay between the MariaDB ODBC driver and the
' MariaDB server of stubs/myob. MYOB takes several rows as "values ((...),(...))", which MariaDB refuses;
' the relay rewrites that form into "values (...),(...)" in the client's query and prepare packets and
' passes every other byte through untouched. Usage: mono myobRelay.exe [listen port] [server port].
Module Relay

    ' Bytes map one to one to Latin-1 chars, so the text round-trips whatever the connection's charset is.
    ReadOnly Latin1 As Encoding = Encoding.GetEncoding(28591)

    Sub Main(args As String())
        Dim listenPort As Integer = If(args.Length > 0, CInt(args(0)), 3306)
        Dim serverPort As Integer = If(args.Length > 1, CInt(args(1)), 3307)
        Dim listener As New TcpListener(IPAddress.Loopback, listenPort)
        listener.Start()
        Console.WriteLine("relay 127.0.0.1:" & listenPort & " -> 127.0.0.1:" & serverPort)
        Do
            Dim client As TcpClient = listener.AcceptTcpClient()
            Dim server As New TcpClient()
            Try
                server.Connect(IPAddress.Loopback, serverPort)
            Catch ex As SocketException
                Console.WriteLine("server not reachable: " & ex.Message)
                client.Close()
                Continue Do
            End Try
            client.NoDelay = True
            server.NoDelay = True
            Dim fromClient As Stream = client.GetStream()
            Dim fromServer As Stream = server.GetStream()
            Dim up As New Thread(Sub() Pump(fromClient, fromServer, True))
            Dim down As New Thread(Sub() Pump(fromServer, fromClient, False))
            up.IsBackground = True
            down.IsBackground = True
            up.Start()
            down.Start()
        Loop
    End Sub

    ' Copies one direction of a connection. From the client, each packet (3-byte length, sequence number,
    ' payload) is read whole; a command packet (sequence 0) that is COM_QUERY (3) or COM_STMT_PREPARE (22)
    ' has its statement rewritten and its length set anew. The end of either side closes both.
    Sub Pump(input As Stream, output As Stream, fromClient As Boolean)
        Try
            If Not fromClient Then
                Dim buffer(65535) As Byte
                Dim n As Integer = input.Read(buffer, 0, buffer.Length)
                While n > 0
                    output.Write(buffer, 0, n)
                    n = input.Read(buffer, 0, buffer.Length)
                End While
            Else
                Dim header(3) As Byte
                While ReadAll(input, header, 4)
                    Dim length As Integer = header(0) Or (CInt(header(1)) << 8) Or (CInt(header(2)) << 16)
                    Dim payload(length - 1) As Byte
                    If Not ReadAll(input, payload, length) Then Exit While
                    If header(3) = 0 AndAlso length > 1 AndAlso length < &HFFFFFF AndAlso (payload(0) = 3 OrElse payload(0) = 22) Then
                        Dim sql As String = Latin1.GetString(payload, 1, length - 1)
                        Dim rewritten As String = Unwrap(sql)
                        If rewritten <> sql Then
                            payload = New Byte() {payload(0)}.Concat(Latin1.GetBytes(rewritten)).ToArray()
                            length = payload.Length
                            header(0) = CByte(length And &HFF)
                            header(1) = CByte((length >> 8) And &HFF)
                            header(2) = CByte((length >> 16) And &HFF)
                        End If
                    End If
                    output.Write(header, 0, 4)
                    output.Write(payload, 0, length)
                End While
            End If
        Catch ex As Exception     ' the other side closed the connection
        End Try
        input.Close()
        output.Close()
    End Sub

    Function ReadAll(input As Stream, buffer As Byte(), count As Integer) As Boolean
        Dim done As Integer = 0
        While done < count
            Dim n As Integer = input.Read(buffer, done, count - done)
            If n <= 0 Then Return False
            done += n
        End While
        Return True
    End Function

    ' Drops the outer brackets of "values ((...),(...))" when everything inside them is bracketed rows
    ' separated by commas. Quoted text is skipped; a quote inside it is doubled (no backslash escapes).
    Function Unwrap(sql As String) As String
        Dim i As Integer = 0
        While i < sql.Length
            Dim c As Char = sql(i)
            If c = "'"c OrElse c = """"c OrElse c = "`"c Then
                i = QuoteEnd(sql, i)
            ElseIf String.Compare(sql, i, "values", 0, 6, StringComparison.OrdinalIgnoreCase) = 0 AndAlso
                   (i = 0 OrElse Not IsWordChar(sql(i - 1))) AndAlso (i + 6 >= sql.Length OrElse Not IsWordChar(sql(i + 6))) Then
                Dim open As Integer = SkipSpace(sql, i + 6)
                If open < sql.Length AndAlso sql(open) = "("c Then
                    Dim close As Integer = CloseOf(sql, open)
                    If close > 0 AndAlso OnlyRows(sql, open + 1, close) Then
                        sql = sql.Substring(0, open) & sql.Substring(open + 1, close - open - 1) & sql.Substring(close + 1)
                    End If
                End If
                i += 6
            Else
                i += 1
            End If
        End While
        Return sql
    End Function

    ' True when sql(from) up to sql(upTo) holds one or more "(...)" separated by commas.
    Function OnlyRows(sql As String, from As Integer, upTo As Integer) As Boolean
        Dim j As Integer = SkipSpace(sql, from)
        Do
            If j >= upTo OrElse sql(j) <> "("c Then Return False
            j = CloseOf(sql, j)
            If j < 0 OrElse j >= upTo Then Return False
            j = SkipSpace(sql, j + 1)
            If j = upTo Then Return True
            If sql(j) <> ","c Then Return False
            j = SkipSpace(sql, j + 1)
        Loop
    End Function

    ' Index of the ")" that closes the "(" at open, or -1.
    Function CloseOf(sql As String, open As Integer) As Integer
        Dim depth As Integer = 0
        Dim i As Integer = open
        While i < sql.Length
            Select Case sql(i)
                Case "'"c, """"c, "`"c
                    i = QuoteEnd(sql, i) - 1
                Case "("c
                    depth += 1
                Case ")"c
                    depth -= 1
                    If depth = 0 Then Return i
            End Select
            i += 1
        End While
        Return -1
    End Function

    ' Index just past the quoted text that starts at start.
    Function QuoteEnd(sql As String, start As Integer) As Integer
        Dim i As Integer = sql.IndexOf(sql(start), start + 1)
        Return If(i < 0, sql.Length, i + 1)
    End Function

    Function SkipSpace(sql As String, i As Integer) As Integer
        While i < sql.Length AndAlso Char.IsWhiteSpace(sql(i))
            i += 1
        End While
        Return i
    End Function

    Function IsWordChar(c As Char) As Boolean
        Return Char.IsLetterOrDigit(c) OrElse c = "_"c
    End Function

End Module
