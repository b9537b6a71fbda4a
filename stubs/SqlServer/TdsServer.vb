' SQL Server stand-in: listens on 127.0.0.1 (appSettings Port, 1433 by default) and speaks TDS 7.x to SqlClient:
' pre-login (no encryption), login, SQL batches, RPC sp_executesql, transaction requests and attention.
' Each TDS connection gets one MariaDB session (appSettings MariaDB plus the login's user, password and
' database) in sql_mode MSSQL; the T-SQL is rewritten by TSql.vb and MariaDB errors come back with the
' SQL Server numbers the project's code tests (208, 913 ...).
Imports System.Configuration
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports MySql.Data.MySqlClient

Public Module Program
    Public Sub Main()
        Dim port = CInt(If(ConfigurationManager.AppSettings("Port"), "1433"))
        Dim listener As New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        Console.WriteLine("SQL Server stand-in on 127.0.0.1:" & port)
        Do
            Dim client = listener.AcceptTcpClient()
            Dim th As New Thread(AddressOf New Session(client).Run)
            th.IsBackground = True
            th.Start()
        Loop
    End Sub
End Module

Public Class SqlError
    Inherits Exception
    Public Number As Integer

    Public Sub New(number As Integer, message As String)
        MyBase.New(message)
        Me.Number = number
    End Sub
End Class

Public Class Session
    Private Shared ReadOnly Collation As Byte() = {&H9, &H4, &HD0, &H0, &H34} ' LCID 1033, CI_AS, sort 52
    Private ReadOnly Client As TcpClient
    Private ReadOnly Net As NetworkStream
    Private Db As MySqlConnection
    Private Out As New MemoryStream
    Private PacketId As Byte
    Private TdsVersion As UInteger = &H74000004UI
    Private InitialDb As String = ""
    Private CurrentDb As String = ""
    Private NoCount As Boolean
    Private TranId As Long
    Private InRpc As Boolean
    Private ReadOnly Temps As New HashSet(Of String)

    Public Sub New(c As TcpClient)
        Client = c
        Net = c.GetStream()
    End Sub

    Public Sub Run()
        Try
            Do
                Dim type As Byte = 0, status As Byte = 0
                Dim msg = ReadMessage(type, status)
                If msg Is Nothing Then Exit Do
                If (status And &H18) <> 0 AndAlso Db IsNot Nothing Then ResetSession()
                Select Case type
                    Case &H12 : PreLogin()
                    Case &H10 : If Not Login(msg) Then Exit Do
                    Case &H1 : Batch(msg)
                    Case &H3 : Rpc(msg)
                    Case &HE : TransactionRequest(msg)
                    Case &H6 : Done(&HFD, &H20, 0, 0) : Send()
                End Select
            Loop
        Catch ex As IOException
        Catch ex As SocketException
        Catch ex As Exception
            Console.Error.WriteLine(ex.ToString())
        Finally
            If Db IsNot Nothing Then Db.Dispose()
            Client.Close()
        End Try
    End Sub

    ' ---------------- packets ----------------

    Private Function ReadExact(n As Integer) As Byte()
        Dim b(n - 1) As Byte, got = 0
        While got < n
            Dim r = Net.Read(b, got, n - got)
            If r <= 0 Then Return Nothing
            got += r
        End While
        Return b
    End Function

    Private Function ReadMessage(ByRef type As Byte, ByRef status As Byte) As Byte()
        Dim ms As New MemoryStream
        Do
            Dim h = ReadExact(8)
            If h Is Nothing Then Return Nothing
            type = h(0)
            status = status Or h(1)
            Dim body = ReadExact(h(2) * 256 + h(3) - 8)
            If body Is Nothing Then Return Nothing
            ms.Write(body, 0, body.Length)
            If (h(1) And 1) = 1 Then Return ms.ToArray()
        Loop
    End Function

    Private Sub Send()
        Dim data = Out.ToArray(), pos = 0
        Out = New MemoryStream
        Do
            Dim n = Math.Min(4088, data.Length - pos)
            Dim last = pos + n >= data.Length
            Dim h As Byte() = {4, CByte(If(last, 1, 0)), CByte((n + 8) >> 8), CByte((n + 8) And 255), 0, 0, PacketId, 0}
            PacketId = CByte((PacketId + 1) And 255)
            Net.Write(h, 0, 8)
            Net.Write(data, pos, n)
            pos += n
            If last Then Exit Do
        Loop
    End Sub

    Private Sub B(v As Integer)
        Out.WriteByte(CByte(v And 255))
    End Sub

    Private Sub W(bytes As Byte())
        Out.Write(bytes, 0, bytes.Length)
    End Sub

    Private Sub U16(v As Integer)
        W(BitConverter.GetBytes(CUShort(v And &HFFFF)))
    End Sub

    Private Sub BVarChar(s As String)
        B(s.Length)
        W(Encoding.Unicode.GetBytes(s))
    End Sub

    ''' <summary>A token with a 2-byte length: the body is written by fill.</summary>
    Private Sub Token(tok As Integer, fill As Action)
        Dim outer = Out
        Out = New MemoryStream
        fill()
        Dim body = Out.ToArray()
        Out = outer
        B(tok)
        U16(body.Length)
        W(body)
    End Sub

    Private Sub Done(tok As Integer, status As Integer, curCmd As Integer, count As Long)
        B(tok)
        U16(status)
        U16(curCmd)
        W(BitConverter.GetBytes(count))
    End Sub

    Private Sub EnvChange(type As Integer, newV As String, oldV As String)
        Token(&HE3, Sub()
                        B(type)
                        BVarChar(newV)
                        BVarChar(oldV)
                    End Sub)
    End Sub

    Private Sub EnvBytes(type As Integer, newV As Byte(), oldV As Byte())
        Token(&HE3, Sub()
                        B(type)
                        B(newV.Length) : W(newV)
                        B(oldV.Length) : W(oldV)
                    End Sub)
    End Sub

    Private Sub ErrorToken(number As Integer, message As String, Optional cls As Integer = 16, Optional tok As Integer = &HAA)
        Token(tok, Sub()
                       W(BitConverter.GetBytes(number))
                       B(1)
                       B(cls)
                       U16(message.Length)
                       W(Encoding.Unicode.GetBytes(message))
                       BVarChar("127.0.0.1")
                       BVarChar("")
                       W(BitConverter.GetBytes(1))
                   End Sub)
    End Sub

    ' ---------------- pre-login and login ----------------

    Private Sub PreLogin()
        ' VERSION, ENCRYPTION = not supported, INSTOPT = ok, THREADID, MARS = off
        Dim data As Byte() = {11, 0, 12, 56, 0, 0, 2, 0, 0, 0, 0, 0}
        Dim lens = {6, 1, 1, 4, 1}
        Dim off = 5 * 5 + 1
        For k = 0 To 4
            B(k) : B(off >> 8) : B(off And 255) : B(0) : B(lens(k))
            off += lens(k)
        Next
        B(&HFF)
        Out.Write(data, 0, 6 + 1 + 1 + 4) : B(0)
        Send()
    End Sub

    Private Function Str16(m As Byte(), at As Integer) As String
        Dim off = BitConverter.ToUInt16(m, at), len = BitConverter.ToUInt16(m, at + 2)
        Return Encoding.Unicode.GetString(m, off, len * 2)
    End Function

    Private Function Login(m As Byte()) As Boolean
        TdsVersion = BitConverter.ToUInt32(m, 4)
        Dim user = Str16(m, 40)
        Dim pwOff = BitConverter.ToUInt16(m, 44), pwLen = BitConverter.ToUInt16(m, 46)
        Dim pw(pwLen * 2 - 1) As Byte
        For k = 0 To pw.Length - 1
            Dim x = m(pwOff + k) Xor &HA5
            pw(k) = CByte(((x And &HF) << 4) Or (x >> 4))
        Next
        Dim password = Encoding.Unicode.GetString(pw)
        InitialDb = Str16(m, 68)
        Dim cs As New MySqlConnectionStringBuilder(If(ConfigurationManager.AppSettings("MariaDB"), "Server=127.0.0.1;Port=3306"))
        cs.UserID = user
        cs.Password = password
        cs.Database = InitialDb
        cs.CharacterSet = "utf8mb4"
        cs.AllowUserVariables = True
        cs.ConvertZeroDateTime = True
        cs.Pooling = False
        cs.SslMode = MySqlSslMode.None
        cs.DefaultCommandTimeout = 0
        Try
            Db = New MySqlConnection(cs.ConnectionString)
            Db.Open()
            Exec("SET sql_mode = 'MSSQL,NO_BACKSLASH_ESCAPES'").Dispose()
        Catch ex As MySqlException
            If ex.Number = 1049 OrElse (TypeOf ex.InnerException Is MySqlException AndAlso CType(ex.InnerException, MySqlException).Number = 1049) Then
                ErrorToken(4060, "Cannot open database """ & InitialDb & """ requested by the login. The login failed.", 11)
            Else
                ErrorToken(18456, "Login failed for user '" & user & "'.", 14)
            End If
            Done(&HFD, 2, 0, 0)
            Send()
            Return False
        End Try
        CurrentDb = If(InitialDb = "", "master", InitialDb)
        EnvChange(1, CurrentDb, "master")
        EnvBytes(7, Collation, {})
        Token(&HAD, Sub()
                        B(1)
                        Dim v = BitConverter.GetBytes(TdsVersion)
                        Array.Reverse(v)
                        W(v)
                        BVarChar("Microsoft SQL Server")
                        W({11, 0, 12, 56})
                    End Sub)
        Done(&HFD, 0, 0, 0)
        Send()
        Return True
    End Function

    Private Sub ResetSession()
        NoCount = False
        For Each t In Temps
            Exec("DROP TEMPORARY TABLE IF EXISTS `_tmp_" & t.Replace("`", "``") & "`").Dispose()
        Next
        Temps.Clear()
        If InitialDb <> "" AndAlso CurrentDb <> InitialDb Then
            Try
                Exec("USE `" & InitialDb.Replace("`", "``") & "`").Dispose()
                CurrentDb = InitialDb
            Catch ex As MySqlException
            End Try
        End If
        EnvBytes(18, {}, {})
    End Sub

    Private Function Exec(sql As String) As MySqlDataReader
        Dim cmd As New MySqlCommand(sql, Db)
        Return cmd.ExecuteReader()
    End Function

    ' ---------------- requests ----------------

    Private Shared Function SkipHeaders(m As Byte()) As Integer
        Return CInt(BitConverter.ToUInt32(m, 0))
    End Function

    Private Sub Batch(m As Byte())
        Dim at = SkipHeaders(m)
        Run(Encoding.Unicode.GetString(m, at, m.Length - at), Nothing)
    End Sub

    Private Sub Rpc(m As Byte())
        Dim r As New ParamReader(m, SkipHeaders(m))
        Dim nameLen = r.U16()
        Dim procId = If(nameLen = &HFFFF, r.U16(), -1)
        Dim procName = If(nameLen = &HFFFF, "", r.Chars(nameLen))
        r.U16()
        If procId <> 10 AndAlso procName.ToLowerInvariant() <> "sp_executesql" Then
            InRpc = True
            ErrorToken(2812, "Could not find stored procedure '" & If(procName = "", procId.ToString(), procName) & "'.")
            Done(&HFE, 2, 0, 0)
            InRpc = False
            Send()
            Return
        End If
        Dim sql As String = Nothing
        Dim ps As New Dictionary(Of String, Tok)
        Dim k = 0
        While r.More()
            Dim name = r.Chars(r.Byte1())
            r.Byte1()
            Dim v = r.Value()
            If k = 0 Then
                sql = CStr(v)
            ElseIf k > 1 Then
                ps(name.ToLowerInvariant()) = Literal(v)
            End If
            k += 1
        End While
        InRpc = True
        Run(sql, ps)
        InRpc = False
    End Sub

    ''' <summary>A parameter value as a MariaDB literal token (sql_mode NO_BACKSLASH_ESCAPES).</summary>
    Private Shared Function Literal(v As Object) As Tok
        If v Is Nothing OrElse TypeOf v Is DBNull Then Return New Tok(TokKind.Word, "NULL")
        If TypeOf v Is String Then Return New Tok(TokKind.Str, "'" & CStr(v).Replace("'", "''") & "'")
        If TypeOf v Is Date Then Return New Tok(TokKind.Str, "'" & CDate(v).ToString("yyyy-MM-dd HH:mm:ss.fff", Globalization.CultureInfo.InvariantCulture) & "'") With {.IsDate = True}
        If TypeOf v Is Boolean Then Return New Tok(TokKind.Num, If(CBool(v), "1", "0"))
        If TypeOf v Is Byte() Then Return New Tok(TokKind.Str, "X'" & BitConverter.ToString(CType(v, Byte())).Replace("-", "") & "'")
        If TypeOf v Is Guid Then Return New Tok(TokKind.Str, "'" & v.ToString() & "'")
        Return New Tok(TokKind.Num, Convert.ToString(v, Globalization.CultureInfo.InvariantCulture))
    End Function

    Private Sub TransactionRequest(m As Byte())
        Dim at = SkipHeaders(m)
        Dim req = BitConverter.ToUInt16(m, at)
        Try
            Select Case req
                Case 5 : Begin()
                Case 7 : Finish("COMMIT", 9)
                Case 8 : Finish("ROLLBACK", 10)
                Case Else : Throw New SqlError(50000, "Transaction request " & req & " is not supported.")
            End Select
            Done(&HFD, 0, 0, 0)
        Catch ex As Exception
            SendError(ex)
            Done(&HFD, 2, 0, 0)
        End Try
        Send()
    End Sub

    Private Sub Begin()
        Exec("START TRANSACTION").Dispose()
        TranId += 1
        EnvBytes(8, BitConverter.GetBytes(TranId), {})
    End Sub

    Private Sub Finish(sql As String, env As Integer)
        Exec(sql).Dispose()
        EnvBytes(env, {}, BitConverter.GetBytes(TranId))
    End Sub

    ' ---------------- statements ----------------

    Private Sub Run(sql As String, ps As Dictionary(Of String, Tok))
        Dim failed = False
        Try
            For Each st In TSql.Parse(sql)
                Execute(st, ps)
            Next
        Catch ex As Exception
            SendError(ex)
            failed = True
        End Try
        If InRpc Then
            B(&H79) : W(BitConverter.GetBytes(0))
            Done(&HFE, If(failed, 2, 0), 0, 0)
        Else
            Done(&HFD, If(failed, 2, 0), 0, 0)
        End If
        Send()
    End Sub

    Private Sub SendError(ex As Exception)
        Dim se = TryCast(ex, SqlError)
        Dim me2 = TryCast(ex, MySqlException)
        If se IsNot Nothing Then
            ErrorToken(se.Number, se.Message)
        ElseIf me2 IsNot Nothing Then
            ErrorToken(MapNumber(me2), MapMessage(me2))
        Else
            ErrorToken(50000, ex.Message)
        End If
    End Sub

    Private Shared Function Quoted(msg As String) As String
        Dim a = msg.IndexOf("'"c), z = If(a >= 0, msg.IndexOf("'"c, a + 1), -1)
        Return If(a >= 0 AndAlso z > a, msg.Substring(a + 1, z - a - 1), "")
    End Function

    Private Shared Function MapNumber(e As MySqlException) As Integer
        Select Case e.Number
            Case 1146 : Return 208
            Case 1049 : Return 913
            Case 1050 : Return 2714
            Case 1007 : Return 1801
            Case 1054 : Return 207
            Case 1062 : Return 2627
            Case 1064 : Return 102
            Case Else : Return 50000
        End Select
    End Function

    Private Shared Function MapMessage(e As MySqlException) As String
        Dim q = Quoted(e.Message)
        Select Case e.Number
            Case 1146 : Return "Invalid object name '" & q.Substring(q.IndexOf("."c) + 1) & "'."
            Case 1049 : Return "Database '" & q & "' does not exist. Make sure that the name is entered correctly."
            Case 1050 : Return "There is already an object named '" & q & "' in the database."
            Case 1007 : Return "Database '" & q & "' already exists. Choose a different database name."
            Case 1054 : Return "Invalid column name '" & q & "'."
            Case Else : Return e.Message
        End Select
    End Function

    Private Sub Execute(st As Stmt, ps As Dictionary(Of String, Tok))
        If TypeOf st Is BlockStmt Then
            For Each s In CType(st, BlockStmt).Body
                Execute(s, ps)
            Next
        ElseIf TypeOf st Is IfStmt Then
            Dim f = CType(st, IfStmt)
            Dim yes As Boolean
            Using rd = Exec("SELECT CASE WHEN " & TSql.Rewrite(f.Cond, ps) & " THEN 1 ELSE 0 END")
                rd.Read()
                yes = Convert.ToInt32(rd(0)) = 1
            End Using
            If yes Then
                Execute(f.ThenS, ps)
            ElseIf f.ElseS IsNot Nothing Then
                Execute(f.ElseS, ps)
            End If
        Else
            Simple(CType(st, SimpleStmt), ps)
        End If
    End Sub

    Private Function Word(s As SimpleStmt, n As Integer) As Tok
        Dim k = 0
        For Each t In s.Toks
            If t.Kind = TokKind.Space Then Continue For
            If k = n Then Return t
            k += 1
        Next
        Return New Tok(TokKind.Space, "")
    End Function

    Private Sub Simple(s As SimpleStmt, ps As Dictionary(Of String, Tok))
        Dim w1 = Word(s, 1)
        Select Case s.Kind
            Case "SET"
                If w1.IsW("NOCOUNT") Then
                    NoCount = Word(s, 2).IsW("ON")
                    Return
                End If
                If w1.Kind = TokKind.Word AndAlso Not w1.IsW("TRANSACTION") Then Return ' DATEFORMAT, ANSI_NULLS ...: session options MariaDB keeps its own way
            Case "PRINT", "GO"
                Return
            Case "USE"
                Dim name = w1.Name
                Try
                    Exec("USE `" & name.Replace("`", "``") & "`").Dispose()
                Catch ex As MySqlException When ex.Number = 1049
                    Throw New SqlError(911, "Database '" & name & "' does not exist. Make sure that the name is entered correctly.")
                End Try
                EnvChange(1, name, CurrentDb)
                ErrorToken(5701, "Changed database context to '" & name & "'.", 0, &HAB)
                CurrentDb = name
                Return
            Case "BEGIN"
                Begin()
                Return
            Case "COMMIT"
                Finish("COMMIT", 9)
                Return
            Case "ROLLBACK"
                Finish("ROLLBACK", 10)
                Return
        End Select
        If s.Kind = "CREATE" Then
            For Each t In s.Toks.Where(Function(x) x.Kind = TokKind.Temp)
                Temps.Add(t.Text.TrimStart("#"c))
            Next
        End If
        Dim sql = TSql.Rewrite(s.Toks, ps)
        Dim doneTok = If(InRpc, &HFF, &HFD)
        Dim rd As MySqlDataReader
        Try
            rd = Exec(sql)
        Catch ex As MySqlException
            Console.Error.WriteLine("MariaDB error " & ex.Number & " on: " & sql)
            Dim q = Quoted(ex.Message)
            If ex.Number = 1146 AndAlso q.Contains(".") Then
                ' a table of a database that does not exist: SQL Server says 913
                Dim dbName = q.Substring(0, q.IndexOf("."c))
                Dim cmd As New MySqlCommand("SELECT COUNT(*) FROM information_schema.SCHEMATA WHERE SCHEMA_NAME = @name", Db)
                cmd.Parameters.AddWithValue("@name", dbName)
                Using c = cmd.ExecuteReader()
                    c.Read()
                    If c.GetInt32(0) = 0 Then Throw New SqlError(913, "Could not find database ID for '" & dbName & "'. Database may not be activated yet or may be in transition.")
                End Using
            End If
            Throw
        End Try
        Using rd
            If rd.FieldCount > 0 Then
                Dim rows = SendRows(rd)
                Done(doneTok, If(NoCount, 1, &H11), &HC1, rows)
            Else
                Done(doneTok, If(NoCount, 1, &H11), 0, Math.Max(rd.RecordsAffected, 0))
            End If
        End Using
    End Sub

    ' ---------------- result sets ----------------

    Private Enum Col
        Int
        Bit
        Flt
        Dec
        DateTime
        NVarChar
        NVarMax
        VarBinMax
    End Enum

    Private Function SendRows(rd As MySqlDataReader) As Long
        Dim n = rd.FieldCount
        Dim kinds(n - 1) As Col, sizes(n - 1) As Integer, scales(n - 1) As Integer
        Dim schema = rd.GetSchemaTable()
        B(&H81) : U16(n)
        For i = 0 To n - 1
            Dim t = rd.GetFieldType(i)
            Dim colSize = CInt(If(IsDBNull(schema.Rows(i)("ColumnSize")), 0, schema.Rows(i)("ColumnSize")))
            W(BitConverter.GetBytes(0)) : U16(1)
            If t Is GetType(Boolean) Then
                kinds(i) = Col.Bit : B(&H68) : B(1)
            ElseIf t Is GetType(Byte) OrElse t Is GetType(SByte) OrElse t Is GetType(Int16) OrElse t Is GetType(UInt16) OrElse t Is GetType(Int32) OrElse t Is GetType(UInt32) OrElse t Is GetType(Int64) OrElse t Is GetType(UInt64) Then
                sizes(i) = If(t Is GetType(Int64) OrElse t Is GetType(UInt64) OrElse t Is GetType(UInt32), 8, If(t Is GetType(Int32) OrElse t Is GetType(UInt16), 4, 2))
                kinds(i) = Col.Int : B(&H26) : B(sizes(i))
            ElseIf t Is GetType(Single) OrElse t Is GetType(Double) Then
                kinds(i) = Col.Flt : B(&H6D) : B(8)
            ElseIf t Is GetType(Decimal) Then
                Dim sc = schema.Rows(i)("NumericScale")
                scales(i) = Math.Min(If(IsDBNull(sc), 0, CInt(sc)), 10)
                kinds(i) = Col.Dec : B(&H6A) : B(17) : B(38) : B(scales(i))
            ElseIf t Is GetType(Date) Then
                kinds(i) = Col.DateTime : B(&H6F) : B(8)
            ElseIf t Is GetType(Byte()) Then
                kinds(i) = Col.VarBinMax : B(&HA5) : U16(&HFFFF)
            ElseIf colSize > 0 AndAlso colSize <= 4000 Then
                kinds(i) = Col.NVarChar : B(&HE7) : U16(8000) : W(Collation)
            Else
                kinds(i) = Col.NVarMax : B(&HE7) : U16(&HFFFF) : W(Collation)
            End If
            Dim name = rd.GetName(i)
            If name.IndexOfAny("()*+-/,'".ToCharArray()) >= 0 Then name = "" ' an unnamed expression, as SQL Server names it
            BVarChar(name)
        Next
        Dim count As Long = 0
        While rd.Read()
            count += 1
            B(&HD1)
            For i = 0 To n - 1
                Dim v = rd.GetValue(i)
                Dim isNull = TypeOf v Is DBNull
                Select Case kinds(i)
                    Case Col.Bit
                        If isNull Then B(0) Else B(1) : B(If(CBool(v), 1, 0))
                    Case Col.Int
                        If isNull Then
                            B(0)
                        Else
                            B(sizes(i))
                            Dim x = Convert.ToInt64(v)
                            W(BitConverter.GetBytes(x).Take(sizes(i)).ToArray())
                        End If
                    Case Col.Flt
                        If isNull Then B(0) Else B(8) : W(BitConverter.GetBytes(Convert.ToDouble(v)))
                    Case Col.Dec
                        If isNull Then
                            B(0)
                        Else
                            Dim d = Math.Round(CDec(v), scales(i))
                            Dim big = Numerics.BigInteger.Abs(New Numerics.BigInteger(d * CDec(Math.Pow(10, scales(i)))))
                            Dim raw = big.ToByteArray()
                            Dim buf(15) As Byte
                            Array.Copy(raw, buf, Math.Min(raw.Length, 16))
                            B(17) : B(If(d < 0, 0, 1)) : W(buf)
                        End If
                    Case Col.DateTime
                        If isNull Then
                            B(0)
                        Else
                            Dim dt = CDate(v)
                            Dim days = CInt((dt.Date - #1/1/1900#).TotalDays)
                            Dim ticks = CLng(Math.Round(dt.TimeOfDay.Ticks / 33333.3333))
                            If ticks >= 25920000 Then days += 1 : ticks = 0
                            B(8) : W(BitConverter.GetBytes(days)) : W(BitConverter.GetBytes(CUInt(ticks)))
                        End If
                    Case Col.NVarChar
                        If isNull Then
                            U16(&HFFFF)
                        Else
                            Dim bytes = Encoding.Unicode.GetBytes(Text(v))
                            If bytes.Length > 8000 Then Array.Resize(bytes, 8000)
                            U16(bytes.Length) : W(bytes)
                        End If
                    Case Else
                        If isNull Then
                            W(BitConverter.GetBytes(-1L))
                        Else
                            Dim bytes = If(kinds(i) = Col.VarBinMax, CType(v, Byte()), Encoding.Unicode.GetBytes(Text(v)))
                            W(BitConverter.GetBytes(CLng(bytes.Length)))
                            If bytes.Length > 0 Then W(BitConverter.GetBytes(bytes.Length)) : W(bytes)
                            W(BitConverter.GetBytes(0))
                        End If
                End Select
            Next
        End While
        Return count
    End Function

    Private Shared Function Text(v As Object) As String
        If TypeOf v Is Byte() Then Return Encoding.UTF8.GetString(CType(v, Byte()))
        Return Convert.ToString(v, Globalization.CultureInfo.InvariantCulture)
    End Function
End Class

''' <summary>Reads the parameters of an RPC request (TYPE_INFO + value).</summary>
Public Class ParamReader
    Private ReadOnly M As Byte()
    Private P As Integer

    Public Sub New(m As Byte(), at As Integer)
        Me.M = m
        P = at
    End Sub

    Public Function More() As Boolean
        Return P < M.Length AndAlso M(P) <> &H80 AndAlso M(P) <> &HFF
    End Function

    Public Function Byte1() As Integer
        P += 1
        Return M(P - 1)
    End Function

    Public Function U16() As Integer
        P += 2
        Return BitConverter.ToUInt16(M, P - 2)
    End Function

    Private Function I32() As Integer
        P += 4
        Return BitConverter.ToInt32(M, P - 4)
    End Function

    Private Function Bytes(n As Integer) As Byte()
        Dim b(n - 1) As Byte
        Array.Copy(M, P, b, 0, n)
        P += n
        Return b
    End Function

    Public Function Chars(n As Integer) As String
        Return Encoding.Unicode.GetString(Bytes(n * 2))
    End Function

    Private Function Plp() As Byte()
        Dim total = BitConverter.ToUInt64(M, P)
        P += 8
        If total = UInt64.MaxValue Then Return Nothing
        Dim ms As New MemoryStream
        Do
            Dim n = I32()
            If n = 0 Then Exit Do
            ms.Write(Bytes(n), 0, n)
        Loop
        Return ms.ToArray()
    End Function

    Private Shared Function Ansi() As Encoding
        Try
            Return Encoding.GetEncoding(1252)
        Catch ex As Exception
            Return Encoding.GetEncoding(28591)
        End Try
    End Function

    Public Function Value() As Object
        Dim type = Byte1()
        Select Case type
            Case &H26, &H68, &H6D, &H6E, &H6F, &H24 ' INTN BITN FLTN MONEYN DATETIMN GUID
                Byte1()
                Dim n = Byte1()
                If n = 0 Then Return DBNull.Value
                Dim b = Bytes(n)
                Select Case type
                    Case &H26 : Return If(n = 1, CLng(b(0)), If(n = 2, CLng(BitConverter.ToInt16(b, 0)), If(n = 4, CLng(BitConverter.ToInt32(b, 0)), BitConverter.ToInt64(b, 0))))
                    Case &H68 : Return b(0) <> 0
                    Case &H6D : Return If(n = 4, CDbl(BitConverter.ToSingle(b, 0)), BitConverter.ToDouble(b, 0))
                    Case &H6E : Return If(n = 4, BitConverter.ToInt32(b, 0) / 10000D, ((CLng(BitConverter.ToInt32(b, 0)) << 32) Or BitConverter.ToUInt32(b, 4)) / 10000D)
                    Case &H24 : Return New Guid(b)
                    Case Else
                        If n = 4 Then Return #1/1/1900#.AddDays(BitConverter.ToUInt16(b, 0)).AddMinutes(BitConverter.ToUInt16(b, 2))
                        Return #1/1/1900#.AddDays(BitConverter.ToInt32(b, 0)).AddTicks(CLng(BitConverter.ToUInt32(b, 4)) * 100000L \ 3L)
                End Select
            Case &H6A, &H6C ' DECIMALN NUMERICN
                Byte1()
                Byte1()
                Dim scale = Byte1()
                Dim n = Byte1()
                If n = 0 Then Return DBNull.Value
                Dim sign = Byte1()
                Dim raw = Bytes(n - 1)
                Dim big As New Numerics.BigInteger(raw.Concat({CByte(0)}).ToArray())
                Dim d = CDec(big) / CDec(Math.Pow(10, scale))
                Return If(sign = 0, -d, d)
            Case &H28 ' DATEN
                Dim n = Byte1()
                If n = 0 Then Return DBNull.Value
                Dim b = Bytes(3)
                Return New Date(1, 1, 1).AddDays(b(0) Or (b(1) << 8) Or (b(2) << 16))
            Case &H2A ' DATETIME2N
                Byte1()
                Dim n = Byte1()
                If n = 0 Then Return DBNull.Value
                Dim b = Bytes(n)
                Dim tb(7) As Byte
                Array.Copy(b, tb, n - 3)
                Dim scale = 7 - (n - 6) * 2
                Dim days = b(n - 3) Or (b(n - 2) << 8) Or (b(n - 1) << 16)
                Return New Date(1, 1, 1).AddDays(days).AddTicks(CLng(BitConverter.ToInt64(tb, 0) * Math.Pow(10, Math.Max(0, 7 - scale))))
            Case &HE7, &HEF, &HA7, &HAF, &HA5, &HAD ' (N)VARCHAR (N)CHAR VARBINARY BINARY
                Dim max = U16()
                If type <> &HA5 AndAlso type <> &HAD Then Bytes(5)
                Dim data As Byte()
                If max = &HFFFF Then
                    data = Plp()
                Else
                    Dim n = U16()
                    data = If(n = &HFFFF, Nothing, Bytes(n))
                End If
                If data Is Nothing Then Return DBNull.Value
                If type = &HA5 OrElse type = &HAD Then Return data
                Return If(type = &HE7 OrElse type = &HEF, Encoding.Unicode.GetString(data), Ansi().GetString(data))
            Case &H63, &H23, &H22 ' NTEXT TEXT IMAGE
                I32()
                If type <> &H22 Then Bytes(5)
                Dim n = I32()
                If n = -1 Then Return DBNull.Value
                Dim data = Bytes(n)
                Return If(type = &H63, Encoding.Unicode.GetString(data), If(type = &H23, CObj(Ansi().GetString(data)), data))
            Case Else
                Throw New SqlError(8016, "The parameter type " & type & " is not supported.")
        End Select
    End Function
End Class
