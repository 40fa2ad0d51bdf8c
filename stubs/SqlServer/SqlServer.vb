' Stand-in for Microsoft SQL Server, which can't be had here. It speaks the part of TDS 7.4 that
' Mono's SqlClient uses (pre-login, login, SQL batches and sp_executesql calls, no encryption) and
' hands each statement, with its parameter values, to SQLite.
' Usage: mono SqlServer.exe <port> <database file> <schema file for a new database>
Module SqlServer

    Dim ConnectionString As String

    Sub Main(ByVal args() As String)
        ConnectionString = "Data Source=" & args(1)
        If Not File.Exists(args(1)) Then
            Using db As New SqliteConnection(ConnectionString), cmd As New SqliteCommand(File.ReadAllText(args(2)), db)
                db.Open()
                cmd.ExecuteNonQuery()
            End Using
        End If
        Dim listener As New TcpListener(IPAddress.Loopback, CInt(args(0)))
        listener.Start()
        Do
            Dim client As TcpClient = listener.AcceptTcpClient()
            Dim worker As New Thread(Sub() Serve(client))
            worker.IsBackground = True
            worker.Start()
        Loop
    End Sub

    Sub Serve(ByVal client As TcpClient)
        Try
            Using stream As NetworkStream = client.GetStream(), db As New SqliteConnection(ConnectionString)
                db.Open()
                Do
                    Dim type As Byte
                    Dim message() As Byte = ReadMessage(stream, type)
                    If message Is Nothing Then Exit Do
                    Select Case type
                        Case &H12 ' PRELOGIN: version 15.0, encryption not supported
                            Send(stream, New Byte() {0, 0, 11, 0, 6, 1, 0, 17, 0, 1, &HFF, 15, 0, 7, &HD0, 0, 0, 2})
                        Case &H10 ' LOGIN7
                            ' Every LOGIN7 gets a successful answer whatever its login name and
                            ' password, whereas SQL Server checks them and refuses a failed login.
                            Send(stream, LoginAnswer())
                        Case &H1 ' SQLBatch
                            Dim start As Integer = BitConverter.ToInt32(message, 0)
                            ' The batch text goes to SQLite unchanged, so only statements SQLite's
                            ' own dialect accepts succeed; SQL Server would run them as T-SQL.
                            Send(stream, Execute(db, Encoding.Unicode.GetString(message, start, message.Length - start), New Dictionary(Of String, Object), &HFD))
                        Case &H3 ' RPC: sp_executesql
                            Dim values As New List(Of Object)
                            Dim names As New List(Of String)
                            Dim pos As Integer = BitConverter.ToInt32(message, 0) + 6
                            While pos < message.Length
                                names.Add(Encoding.Unicode.GetString(message, pos + 1, message(pos) * 2))
                                pos += message(pos) * 2 + 2
                                values.Add(ReadValue(message, pos))
                            End While
                            Dim parameters As New Dictionary(Of String, Object)
                            For i As Integer = 2 To names.Count - 1
                                parameters(names(i)) = values(i)
                            Next
                            Send(stream, Execute(db, values(0), parameters, &HFE))
                    End Select
                Loop
            End Using
        Catch ex As Exception
            ' The client went away, or sent what this stand-in doesn't speak: the connection ends.
        End Try
    End Sub

    ''' <summary>
    ''' A parameter's TYPE_INFO and value, from pos; pos moves past them. The site sends only strings.
    ''' </summary>
    Function ReadValue(ByVal message() As Byte, ByRef pos As Integer) As Object
        Dim type As Byte = message(pos)
        If type = &HE7 Then ' NVARCHAR: max length, collation, length, UCS-2 text
            Dim length As Integer = BitConverter.ToUInt16(message, pos + 8)
            pos += 10
            If length = &HFFFF Then Return DBNull.Value
            pos += length
            Return Encoding.Unicode.GetString(message, pos - length, length)
        End If
        ' Only NVARCHAR parameters are read; any other type throws here, and Serve's catch then
        ' ends the whole connection, whereas SQL Server accepts every parameter type.
        Throw New NotSupportedException("Parameter type " & type)
    End Function

    Function ReadMessage(ByVal stream As Stream, ByRef type As Byte) As Byte()
        Dim message As New MemoryStream
        Dim header(7) As Byte
        Do
            If Not ReadFully(stream, header) Then Return Nothing
            type = header(0)
            Dim body((header(2) * 256 + header(3)) - 9) As Byte
            If Not ReadFully(stream, body) Then Return Nothing
            message.Write(body, 0, body.Length)
        Loop Until (header(1) And 1) = 1
        Return message.ToArray()
    End Function

    Function ReadFully(ByVal stream As Stream, ByVal buffer() As Byte) As Boolean
        Dim done As Integer = 0
        While done < buffer.Length
            Dim count As Integer = stream.Read(buffer, done, buffer.Length - done)
            If count = 0 Then Return False
            done += count
        End While
        Return True
    End Function

    ''' <summary>
    ''' Sends a tabular result message in packets of at most 4096 bytes.
    ''' </summary>
    Sub Send(ByVal stream As Stream, ByVal payload() As Byte)
        Dim pos As Integer = 0
        Dim packetID As Byte = 1
        Do
            Dim size As Integer = Math.Min(4088, payload.Length - pos)
            Dim last As Boolean = pos + size = payload.Length
            stream.Write(New Byte() {4, If(last, 1, 0), (size + 8) \ 256, (size + 8) Mod 256, 0, 0, packetID, 0}, 0, 8)
            stream.Write(payload, pos, size)
            pos += size
            packetID = (packetID + 1) Mod 256
            If last Then Exit Do
        Loop
    End Sub

    ReadOnly Collation() As Byte = {9, 4, &HD0, 0, &H34}

    Function LoginAnswer() As Byte()
        Dim w As New BinaryWriter(New MemoryStream)
        w.Write(New Byte() {&HE3, 8, 0, 7, 5}) : w.Write(Collation) : w.Write(CByte(0))
        Token(w, &HE3, Sub(t)
                           t.Write(CByte(1)) : BVarChar(t, "App") : BVarChar(t, "master")
                       End Sub)
        Token(w, &HE3, Sub(t)
                           t.Write(CByte(4)) : BVarChar(t, "4096") : BVarChar(t, "4096")
                       End Sub)
        Token(w, &HAD, Sub(t)
                           t.Write(New Byte() {1, &H74, 0, 0, 4}) : BVarChar(t, "SQLite") : t.Write(New Byte() {15, 0, 0, 0})
                       End Sub)
        Done(w, &HFD, 0, 0)
        Return CType(w.BaseStream, MemoryStream).ToArray()
    End Function

    ''' <summary>
    ''' Runs one statement and answers with its result set and a DONE token of the given type, or
    ''' with an ERROR token when SQLite refuses it.
    ''' </summary>
    Function Execute(ByVal db As SqliteConnection, ByVal sql As String, ByVal parameters As Dictionary(Of String, Object), ByVal doneToken As Byte) As Byte()
        Dim w As New BinaryWriter(New MemoryStream)
        Try
            Using cmd As New SqliteCommand(sql, db)
                For Each p In parameters
                    cmd.Parameters.AddWithValue(p.Key, p.Value)
                Next
                Using reader As SqliteDataReader = cmd.ExecuteReader()
                    Dim count As Long = 0
                    Dim kinds As New List(Of String)
                    If reader.FieldCount > 0 Then
                        w.Write(CByte(&H81)) : w.Write(CUShort(reader.FieldCount))
                        For i As Integer = 0 To reader.FieldCount - 1
                            Dim kind As String = reader.GetDataTypeName(i).ToLower()
                            ' Each column becomes one of four kinds by its declared SQLite type
                            ' name, with anything else sent as NVARCHAR text; SQL Server reports
                            ' each column's own type.
                            kind = If(kind.Contains("bit"), "bit", If(kind.Contains("int"), "int", If(kind.Contains("date"), "date", "text")))
                            kinds.Add(kind)
                            w.Write(0) : w.Write(CUShort(1))
                            Select Case kind
                                Case "bit" : w.Write(New Byte() {&H68, 1})
                                Case "int" : w.Write(New Byte() {&H26, 4})
                                Case "date" : w.Write(New Byte() {&H6F, 8})
                                Case Else : w.Write(New Byte() {&HE7, &H40, &H1F}) : w.Write(Collation)
                            End Select
                            BVarChar(w, reader.GetName(i))
                        Next
                        While reader.Read()
                            w.Write(CByte(&HD1))
                            For i As Integer = 0 To reader.FieldCount - 1
                                WriteValue(w, kinds(i), If(reader.IsDBNull(i), Nothing, reader.GetValue(i)))
                            Next
                            count += 1
                        End While
                    Else
                        count = reader.RecordsAffected
                    End If
                    Done(w, doneToken, &H10, count)
                End Using
            End Using
        Catch ex As Exception
            w = New BinaryWriter(New MemoryStream)
            Token(w, &HAA, Sub(t)
                               ' Every error goes out with one fixed number, state and class,
                               ' whereas SQL Server gives each error its own number and severity.
                               t.Write(50000) : t.Write(New Byte() {1, 16}) : t.Write(CUShort(ex.Message.Length)) : t.Write(Encoding.Unicode.GetBytes(ex.Message))
                               BVarChar(t, "SQLite") : BVarChar(t, "") : t.Write(1)
                           End Sub)
            Done(w, doneToken, 2, 0)
        End Try
        Return CType(w.BaseStream, MemoryStream).ToArray()
    End Function

    Sub WriteValue(ByVal w As BinaryWriter, ByVal kind As String, ByVal value As Object)
        If value Is Nothing Then
            w.Write(If(kind = "text", New Byte() {&HFF, &HFF}, New Byte() {0}))
            Return
        End If
        Select Case kind
            Case "bit" : w.Write(CByte(1)) : w.Write(Convert.ToBoolean(value))
            Case "int" : w.Write(CByte(4)) : w.Write(Convert.ToInt32(value))
            Case "date"
                Dim d As DateTime = Convert.ToDateTime(value)
                w.Write(CByte(8)) : w.Write((d.Date - New DateTime(1900, 1, 1)).Days) : w.Write(CUInt(d.TimeOfDay.TotalMilliseconds * 3 / 10))
            Case Else
                Dim text() As Byte = Encoding.Unicode.GetBytes(Convert.ToString(value))
                w.Write(CUShort(text.Length)) : w.Write(text)
        End Select
    End Sub

    Sub Token(ByVal w As BinaryWriter, ByVal type As Byte, ByVal body As Action(Of BinaryWriter))
        Dim t As New BinaryWriter(New MemoryStream)
        body(t)
        Dim bytes() As Byte = CType(t.BaseStream, MemoryStream).ToArray()
        w.Write(type) : w.Write(CUShort(bytes.Length)) : w.Write(bytes)
    End Sub

    Sub BVarChar(ByVal w As BinaryWriter, ByVal text As String)
        w.Write(CByte(text.Length)) : w.Write(Encoding.Unicode.GetBytes(text))
    End Sub

    Sub Done(ByVal w As BinaryWriter, ByVal type As Byte, ByVal status As UShort, ByVal count As Long)
        w.Write(type) : w.Write(status) : w.Write(CUShort(0)) : w.Write(count)
    End Sub

End Module
