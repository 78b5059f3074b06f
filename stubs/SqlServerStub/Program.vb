' Stand-in for SQL Server, for development and tests on machines that have none: it listens on
' 127.0.0.1:<port>, speaks the part of TDS 7.4 that Mono's SqlClient uses for this site (pre-login,
' login, SQL batches, sp_executesql with int and nvarchar parameters) and hands each statement to
' SQLite (Mono.Data.Sqlite) on a database file that it creates anew from the schema script.
' Usage: mono SqlServerStub.exe <port> <database file> <schema script>
Imports System.Data.Common
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text

''' <summary>
''' Accepts each client on its own thread, reassembles its packets into messages, answers pre-login
''' and login with fixed replies, and runs plain batches and sp_executesql calls on one SQLite
''' connection shared under a lock, splitting replies by the packet size the client gave at login.
''' </summary>
Module Program
    Dim db As DbConnection

    Sub Main(ByVal args() As String)
        File.Delete(args(1))
        db = DbProviderFactories.GetFactory("Mono.Data.Sqlite").CreateConnection()
        db.ConnectionString = "Data Source=" & args(1)
        db.Open()
        Using cmd = db.CreateCommand()
            cmd.CommandText = File.ReadAllText(args(2))
            cmd.ExecuteNonQuery()
        End Using
        Dim listener As New TcpListener(IPAddress.Loopback, CInt(args(0)))
        listener.Start()
        Do
            Dim client = listener.AcceptTcpClient()
            Call New Threading.Thread(Sub() Serve(client)).Start()
        Loop
    End Sub

    Sub Serve(ByVal client As TcpClient)
        Dim packetSize As Integer = 4096
        Using s = client.GetStream()
            Do
                Dim msgType As Byte
                Dim msg = ReadMessage(s, msgType)
                If msg Is Nothing Then Exit Do
                Dim o As New BinaryWriter(New MemoryStream)
                Select Case msgType
                    Case &H12 ' pre-login: version, no encryption, no MARS
                        o.Write(New Byte() {0, 0, &H10, 0, 6, 1, 0, &H16, 0, 1, 4, 0, &H17, 0, 1, &HFF, &HF, 0, 7, &HD0, 0, 0, 2, 0})
                    Case &H10 ' login: collation, LOGINACK, DONE
                        ' Any login name and password is accepted, unlike SQL Server, which checks
                        ' them.
                        packetSize = BitConverter.ToInt32(msg, 8)
                        o.Write(New Byte() {&HE3, 8, 0, 7, 5, 4, 4, &HD0, 0, 0, 0, &HAD, 18, 0, 1, &H74, 0, 0, 4, 4})
                        o.Write(Encoding.Unicode.GetBytes("stub"))
                        o.Write(New Byte() {&HF, 0, 7, &HD0})
                        Done(o, 0, 0, 0)
                    Case 1 ' SQL batch after ALL_HEADERS
                        Dim h = BitConverter.ToInt32(msg, 0)
                        Execute(Encoding.Unicode.GetString(msg, h, msg.Length - h), New Dictionary(Of String, Object), o)
                    Case 3 ' RPC sp_executesql: statement, declarations, values
                        Dim r As New BinaryReader(New MemoryStream(msg))
                        r.ReadBytes(BitConverter.ToInt32(msg, 0) + 6)
                        Dim values As New List(Of Object), prms As New Dictionary(Of String, Object)
                        Do While r.BaseStream.Position < msg.Length
                            Dim name = Encoding.Unicode.GetString(r.ReadBytes(2 * r.ReadByte()))
                            r.ReadByte()
                            Dim v As Object
                            If r.ReadByte() = &HE7 Then
                                r.ReadBytes(7)
                                Dim len = r.ReadUInt16()
                                v = If(len = &HFFFF, DBNull.Value, CObj(Encoding.Unicode.GetString(r.ReadBytes(len))))
                            Else
                                r.ReadByte()
                                v = If(r.ReadByte() = 0, DBNull.Value, CObj(r.ReadInt32()))
                            End If
                            values.Add(v)
                            If values.Count > 2 Then prms(name) = v
                        Loop
                        ' The statement goes to SQLite as written, so T-SQL that SQLite does not
                        ' parse fails here, whereas SQL Server would run it.
                        Execute(CStr(values(0)), prms, o)
                    Case Else
                        Done(o, 0, 0, 0)
                End Select
                Send(s, CType(o.BaseStream, MemoryStream).ToArray(), packetSize)
            Loop
        End Using
        client.Close()
    End Sub

    Function ReadMessage(ByVal s As Stream, ByRef msgType As Byte) As Byte()
        Dim body As New MemoryStream
        Dim header(7) As Byte
        Do
            If Not ReadAll(s, header) Then Return Nothing
            msgType = header(0)
            Dim data(header(2) * 256 + header(3) - 9) As Byte
            If Not ReadAll(s, data) Then Return Nothing
            body.Write(data, 0, data.Length)
        Loop Until (header(1) And 1) = 1
        Return body.ToArray()
    End Function

    Function ReadAll(ByVal s As Stream, ByVal buf() As Byte) As Boolean
        Dim n = 0
        Do While n < buf.Length
            Dim k = s.Read(buf, n, buf.Length - n)
            If k = 0 Then Return False
            n += k
        Loop
        Return True
    End Function

    Sub Send(ByVal s As Stream, ByVal data() As Byte, ByVal packetSize As Integer)
        Dim pos = 0, id = 1
        Do
            Dim n = Math.Min(packetSize - 8, data.Length - pos)
            Dim last = pos + n = data.Length
            s.Write(New Byte() {4, If(last, 1, 0), CByte((n + 8) \ 256), CByte((n + 8) Mod 256), 0, 0, CByte(id Mod 256), 0}, 0, 8)
            s.Write(data, pos, n)
            pos += n
            id += 1
        Loop Until pos = data.Length
    End Sub

    Sub Done(ByVal o As BinaryWriter, ByVal status As UShort, ByVal curCmd As UShort, ByVal count As Long)
        o.Write(CByte(&HFD))
        o.Write(status)
        o.Write(curCmd)
        o.Write(count)
    End Sub

    ' Runs sql on SQLite and writes its result sets (int, float or nvarchar columns) or its error.
    Sub Execute(ByVal sql As String, ByVal prms As Dictionary(Of String, Object), ByVal o As BinaryWriter)
        SyncLock db
            Using cmd = db.CreateCommand()
                cmd.CommandText = sql
                For Each p In prms
                    Dim dp = cmd.CreateParameter()
                    dp.ParameterName = p.Key
                    dp.Value = p.Value
                    cmd.Parameters.Add(dp)
                Next
                Try
                    Using r = cmd.ExecuteReader()
                        Do
                            If r.FieldCount = 0 Then
                                Done(o, &H11, 0, r.RecordsAffected)
                                Continue Do
                            End If
                            Dim types(r.FieldCount - 1) As Char
                            o.Write(CByte(&H81))
                            o.Write(CUShort(r.FieldCount))
                            For i = 0 To r.FieldCount - 1
                                o.Write(New Byte() {0, 0, 0, 0, 1, 0})
                                Select Case Type.GetTypeCode(r.GetFieldType(i))
                                    Case TypeCode.Int16, TypeCode.Int32, TypeCode.Int64, TypeCode.Byte
                                        types(i) = "i"c
                                        o.Write(New Byte() {&H26, 4})
                                    ' Decimal values go out as float, so the client reads Double
                                    ' where SQL Server returns a decimal column as Decimal.
                                    Case TypeCode.Double, TypeCode.Single, TypeCode.Decimal
                                        types(i) = "f"c
                                        o.Write(New Byte() {&H6D, 8})
                                    Case Else
                                        types(i) = "s"c
                                        o.Write(New Byte() {&HE7, &H40, &H1F, 4, 4, &HD0, 0, 0})
                                End Select
                                o.Write(CByte(r.GetName(i).Length))
                                o.Write(Encoding.Unicode.GetBytes(r.GetName(i)))
                            Next
                            Dim rows As Long = 0
                            Do While r.Read()
                                o.Write(CByte(&HD1))
                                For i = 0 To r.FieldCount - 1
                                    Dim v = r.GetValue(i)
                                    If IsDBNull(v) Then
                                        o.Write(If(types(i) = "s"c, New Byte() {&HFF, &HFF}, New Byte() {0}))
                                    ElseIf types(i) = "i"c Then
                                        o.Write(CByte(4))
                                        o.Write(Convert.ToInt32(v))
                                    ElseIf types(i) = "f"c Then
                                        o.Write(CByte(8))
                                        o.Write(Convert.ToDouble(v))
                                    Else
                                        Dim b = Encoding.Unicode.GetBytes(v.ToString())
                                        o.Write(CUShort(b.Length))
                                        o.Write(b)
                                    End If
                                Next
                                rows += 1
                            Loop
                            Done(o, &H11, &HC1, rows)
                        Loop While r.NextResult()
                    End Using
                    Done(o, 0, 0, 0)
                Catch ex As DbException
                    Dim msg = Encoding.Unicode.GetBytes(ex.Message)
                    ' Every SQLite failure goes back with the same fixed values around SQLite's
                    ' message, not SQL Server's own error number and text.
                    o.Write(CByte(&HAA))
                    o.Write(CUShort(4 + 1 + 1 + 2 + msg.Length + 1 + 1 + 4))
                    o.Write(50000)
                    o.Write(New Byte() {1, 16})
                    o.Write(CUShort(msg.Length \ 2))
                    o.Write(msg)
                    o.Write(New Byte() {0, 0, 0, 0, 0, 0})
                    Done(o, 2, 0, 0)
                End Try
            End Using
        End SyncLock
    End Sub
End Module
