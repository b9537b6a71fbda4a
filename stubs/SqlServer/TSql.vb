' SQL Server stand-in, T-SQL side: splits a batch into statements (IF/ELSE and BEGIN...END kept as a tree)
' and rewrites the T-SQL forms the project's code sends into MariaDB's dialect (run in sql_mode MSSQL).

Public Enum TokKind
    Space
    Word
    Quoted
    Str
    Num
    Param
    Temp
    Sym
End Enum

Public Class Tok
    Public Kind As TokKind
    Public Text As String
    Public IsDate As Boolean

    Public Sub New(k As TokKind, t As String)
        Kind = k : Text = t
    End Sub

    Public ReadOnly Property Up As String
        Get
            Return If(Kind = TokKind.Word, Text.ToUpperInvariant(), "")
        End Get
    End Property

    ''' <summary>The identifier text of a word or of a [quoted] / "quoted" name.</summary>
    Public ReadOnly Property Name As String
        Get
            If Kind = TokKind.Quoted Then
                Dim q = Text(0)
                Return Text.Substring(1, Text.Length - 2).Replace(If(q = "["c, "]]", """"""), If(q = "["c, "]", """"))
            End If
            Return Text
        End Get
    End Property

    Public Function IsW(ParamArray words() As String) As Boolean
        Return Kind = TokKind.Word AndAlso Array.IndexOf(words, Up) >= 0
    End Function

    Public Overrides Function ToString() As String
        Return Text
    End Function
End Class

Public MustInherit Class Stmt
End Class

Public Class SimpleStmt
    Inherits Stmt
    Public Kind As String
    Public Toks As New List(Of Tok)
End Class

Public Class BlockStmt
    Inherits Stmt
    Public Body As New List(Of Stmt)
End Class

Public Class IfStmt
    Inherits Stmt
    Public Cond As List(Of Tok)
    Public ThenS As Stmt
    Public ElseS As Stmt
End Class

Public Module TSql
    Private ReadOnly Starters As New HashSet(Of String)({"SELECT", "INSERT", "UPDATE", "DELETE", "CREATE", "DROP", "ALTER", "TRUNCATE", "SET",
        "DECLARE", "USE", "EXEC", "EXECUTE", "PRINT", "BEGIN", "END", "IF", "ELSE", "COMMIT", "ROLLBACK", "WHILE", "RETURN"})

    Public Function Tokenize(s As String) As List(Of Tok)
        Dim r As New List(Of Tok), i = 0, n = s.Length
        While i < n
            Dim c = s(i), j = i + 1, k As TokKind
            If Char.IsWhiteSpace(c) Then
                While j < n AndAlso Char.IsWhiteSpace(s(j)) : j += 1 : End While
                k = TokKind.Space
            ElseIf c = "-"c AndAlso j < n AndAlso s(j) = "-"c Then
                While j < n AndAlso s(j) <> ControlChars.Lf : j += 1 : End While
                k = TokKind.Space
            ElseIf c = "/"c AndAlso j < n AndAlso s(j) = "*"c Then
                Dim e = s.IndexOf("*/", j + 1)
                j = If(e < 0, n, e + 2)
                k = TokKind.Space
            ElseIf c = "'"c OrElse ((c = "N"c OrElse c = "n"c) AndAlso j < n AndAlso s(j) = "'"c) Then
                j = Closing(s, If(c = "'"c, i, i + 1), "'"c)
                k = TokKind.Str
            ElseIf c = "["c Then
                j = Closing(s, i, "]"c)
                k = TokKind.Quoted
            ElseIf c = """"c Then
                j = Closing(s, i, """"c)
                k = TokKind.Quoted
            ElseIf Char.IsLetter(c) OrElse c = "_"c Then
                While j < n AndAlso (Char.IsLetterOrDigit(s(j)) OrElse s(j) = "_"c OrElse s(j) = "$"c) : j += 1 : End While
                k = TokKind.Word
            ElseIf Char.IsDigit(c) OrElse (c = "."c AndAlso j < n AndAlso Char.IsDigit(s(j))) Then
                ' A number ends at the first letter ("TOP 0convert(" is 0 then convert), but for 0x hex and 1e5.
                Dim hex As Boolean = c = "0"c AndAlso j < n AndAlso (s(j) = "x"c OrElse s(j) = "X"c)
                If hex Then j += 1
                While j < n AndAlso (Char.IsDigit(s(j)) OrElse s(j) = "."c OrElse (hex AndAlso Uri.IsHexDigit(s(j))) OrElse
                                     ((s(j) = "e"c OrElse s(j) = "E"c) AndAlso j + 1 < n AndAlso Char.IsDigit(s(j + 1))))
                    j += 1
                End While
                k = TokKind.Num
            ElseIf c = "@"c OrElse c = "#"c Then
                While j < n AndAlso (Char.IsLetterOrDigit(s(j)) OrElse "_@#$".IndexOf(s(j)) >= 0) : j += 1 : End While
                k = If(c = "@"c, TokKind.Param, TokKind.Temp)
            Else
                If j < n AndAlso "<>!=".IndexOf(c) >= 0 AndAlso "=<>".IndexOf(s(j)) >= 0 Then j += 1
                k = TokKind.Sym
            End If
            r.Add(New Tok(k, s.Substring(i, j - i)))
            i = j
        End While
        Return r
    End Function

    ''' <summary>End (exclusive) of a quoted run starting at the opening quote at i; a doubled closer stays inside.</summary>
    Private Function Closing(s As String, i As Integer, closer As Char) As Integer
        Dim j = i + 1
        While j < s.Length
            If s(j) = closer Then
                If j + 1 < s.Length AndAlso s(j + 1) = closer Then
                    j += 2
                    Continue While
                End If
                Return j + 1
            End If
            j += 1
        End While
        Return s.Length
    End Function

    ' ---------------- batch -> statements ----------------

    Public Function Parse(sql As String) As List(Of Stmt)
        Dim p As New StmtParser(Tokenize(sql))
        Return p.ParseList(False)
    End Function

    Private Class StmtParser
        Private ReadOnly Toks As List(Of Tok)
        Private P As Integer

        Public Sub New(tokens As List(Of Tok))
            Toks = tokens
        End Sub

        Private Sub Skip()
            While P < Toks.Count AndAlso (Toks(P).Kind = TokKind.Space OrElse Toks(P).Text = ";") : P += 1 : End While
        End Sub

        Private Function NextIs(ParamArray words() As String) As Boolean
            Dim q = P + 1
            While q < Toks.Count AndAlso Toks(q).Kind = TokKind.Space : q += 1 : End While
            Return q < Toks.Count AndAlso Toks(q).IsW(words)
        End Function

        Public Function ParseList(inBlock As Boolean) As List(Of Stmt)
            Dim l As New List(Of Stmt)
            Do
                Skip()
                If P >= Toks.Count Then Return l
                If inBlock AndAlso Toks(P).IsW("END") Then
                    P += 1
                    Return l
                End If
                l.Add(One())
            Loop
        End Function

        Private Function One() As Stmt
            Skip()
            If P >= Toks.Count Then Return New BlockStmt
            Dim t0 = Toks(P)
            If t0.IsW("BEGIN") AndAlso Not NextIs("TRAN", "TRANSACTION") Then
                P += 1
                Return New BlockStmt With {.Body = ParseList(True)}
            End If
            If t0.IsW("IF") Then
                P += 1
                Dim st As New IfStmt With {.Cond = Collect("IF")}
                st.ThenS = One()
                Skip()
                If P < Toks.Count AndAlso Toks(P).IsW("ELSE") Then
                    P += 1
                    st.ElseS = One()
                End If
                Return st
            End If
            Dim s As New SimpleStmt With {.Kind = t0.Up}
            s.Toks.Add(t0)
            P += 1
            s.Toks.AddRange(Collect(s.Kind))
            Return s
        End Function

        ''' <summary>Tokens up to the start of the next statement (T-SQL needs no semicolons).</summary>
        Private Function Collect(kind As String) As List(Of Tok)
            Dim l As New List(Of Tok), depth = 0, cases = 0, seen = False, prev As Tok = Nothing
            While P < Toks.Count
                Dim t As Tok = Toks(P)
                If t.Kind <> TokKind.Space Then
                    If depth = 0 AndAlso t.Text = ";" Then Exit While
                    If t.Text = "(" Then depth += 1
                    If t.Text = ")" Then depth -= 1
                    If depth = 0 AndAlso t.Kind = TokKind.Word Then
                        Dim u = t.Up
                        If u = "CASE" Then
                            cases += 1
                        ElseIf u = "END" AndAlso cases > 0 Then
                            cases -= 1
                        ElseIf kind = "INSERT" AndAlso u = "VALUES" Then
                            seen = True
                        ElseIf cases = 0 AndAlso Starters.Contains(u) Then
                            Dim goesOn = prev IsNot Nothing AndAlso ((u = "SELECT" AndAlso (prev.IsW("AS", "FOR", "UNION", "ALL", "EXCEPT", "INTERSECT") OrElse prev.Text = "(")) OrElse
                                ((u = "DELETE" OrElse u = "UPDATE") AndAlso prev.IsW("ON")) OrElse (u = "IF" AndAlso prev.IsW("TABLE", "DATABASE")))
                            If Not goesOn AndAlso Not seen AndAlso ((kind = "INSERT" AndAlso u = "SELECT") OrElse (kind = "UPDATE" AndAlso u = "SET")) Then
                                seen = True
                                goesOn = True
                            End If
                            If kind = "ALTER" AndAlso u = "DROP" Then goesOn = True
                            If Not goesOn Then Exit While
                        End If
                    End If
                    prev = t
                End If
                l.Add(t)
                P += 1
            End While
            Return l
        End Function
    End Class

    ' ---------------- T-SQL -> MariaDB ----------------

    Private ReadOnly DdlTypes As New HashSet(Of String)({"INT", "INTEGER", "SMALLINT", "TINYINT", "BIGINT", "BIT", "DECIMAL", "NUMERIC", "FLOAT", "REAL",
        "MONEY", "SMALLMONEY", "DATETIME", "SMALLDATETIME", "DATETIME2", "DATE", "TIME", "CHAR", "NCHAR", "VARCHAR", "NVARCHAR", "TEXT", "NTEXT",
        "IMAGE", "BINARY", "VARBINARY", "UNIQUEIDENTIFIER", "SYSNAME"})
    Private ReadOnly StringFuncs As New HashSet(Of String)({"LEFT", "RIGHT", "SUBSTRING", "UPPER", "LOWER", "LTRIM", "RTRIM", "REPLACE"})
    Private ReadOnly Clauses As New HashSet(Of String)({"WHERE", "ORDER", "GROUP", "JOIN", "INNER", "LEFT", "RIGHT", "ON", "UNION", "HAVING", "CROSS", "FULL", "OUTER"})

    ''' <summary>Rewrites one simple statement; @parameters are put in as literals (values already formatted by the caller).</summary>
    Public Function Rewrite(toks As List(Of Tok), params As Dictionary(Of String, Tok)) As String
        Dim L As New List(Of Tok)
        For Each t In toks
            If t.Kind = TokKind.Space Then Continue For
            If t.Kind = TokKind.Param AndAlso params IsNot Nothing AndAlso params.ContainsKey(t.Text.ToLowerInvariant()) Then
                L.Add(params(t.Text.ToLowerInvariant()))
            ElseIf t.Kind = TokKind.Temp Then
                L.Add(New Tok(TokKind.Quoted, "[_tmp_" & t.Text.TrimStart("#"c) & "]"))
            Else
                L.Add(t)
            End If
        Next
        ' dbo. and [dbo]. go: MariaDB has databases, not schemas.
        For i = L.Count - 2 To 0 Step -1
            If (L(i).Kind = TokKind.Word OrElse L(i).Kind = TokKind.Quoted) AndAlso L(i).Name.ToLowerInvariant() = "dbo" AndAlso L(i + 1).Text = "." Then
                L.RemoveRange(i, 2)
                If i > 0 AndAlso L(i - 1).Text = "." AndAlso L(i).Text = "." Then L.RemoveAt(i)
            End If
        Next
        If L.Count = 0 Then Return ""
        Dim kind = L(0).Up
        Dim temp = toks.Exists(Function(t) t.Kind = TokKind.Temp)
        If temp AndAlso L.Count > 2 AndAlso (kind = "CREATE" OrElse kind = "DROP") AndAlso L(1).IsW("TABLE") Then L.Insert(1, New Tok(TokKind.Word, "TEMPORARY"))
        If kind = "CREATE" AndAlso L.Count > 2 AndAlso L(1).IsW("DATABASE") Then Return "CREATE DATABASE " & Emit(L, 2, 3)
        Dim r As New Rewriter With {.L = L, .Ddl = kind = "CREATE" OrElse kind = "ALTER"}
        r.MarkConcat()
        Return r.Scope(0, L.Count)
    End Function

    Private Function Emit(L As List(Of Tok), a As Integer, b As Integer) As String
        Dim sb As New StringBuilder
        For i = a To b - 1
            sb.Append(If(L(i).Kind = TokKind.Quoted, "`" & L(i).Name.Replace("`", "``") & "`", L(i).Text))
            sb.Append(" "c)
        Next
        Return sb.ToString()
    End Function

    Private Class Rewriter
        Public L As List(Of Tok)
        Public Ddl As Boolean
        Private Aliases As Integer

        Private Function Match(i As Integer) As Integer
            Dim d = 0
            For j = i To L.Count - 1
                If L(j).Text = "(" Then d += 1
                If L(j).Text = ")" Then
                    d -= 1
                    If d = 0 Then Return j
                End If
            Next
            Return L.Count - 1
        End Function

        Private Function Args(a As Integer, b As Integer) As List(Of Integer())
            Dim r As New List(Of Integer()), d = 0, s = a
            For j = a To b - 1
                If L(j).Text = "(" Then d += 1
                If L(j).Text = ")" Then d -= 1
                If d = 0 AndAlso L(j).Text = "," Then
                    r.Add({s, j})
                    s = j + 1
                End If
            Next
            If b > a Then r.Add({s, b})
            Return r
        End Function

        Private Function IsFunc(i As Integer) As Boolean
            Return L(i).Kind = TokKind.Word AndAlso i + 1 < L.Count AndAlso L(i + 1).Text = "(" AndAlso
                Not L(i).IsW("IN", "EXISTS", "AS", "AND", "OR", "NOT", "FROM", "JOIN", "ON", "WHERE", "VALUES", "SELECT", "INTO", "TABLE", "KEY", "UNIQUE", "DEFAULT", "CHECK", "WITH", "THEN", "ELSE", "WHEN", "IS")
        End Function

        ''' <summary>A + next to a string operand (literal, CONVERT/CAST to characters, string function) concatenates: ||.</summary>
        Public Sub MarkConcat()
            For k = 1 To L.Count - 2
                If L(k).Text <> "+" Then Continue For
                Dim p = L(k - 1), n = L(k + 1)
                If p.Kind = TokKind.Num OrElse n.Kind = TokKind.Num Then Continue For ' '12' + 1 adds, as in T-SQL
                Dim stringy = p.Kind = TokKind.Str OrElse n.Kind = TokKind.Str OrElse (IsFunc(k + 1) AndAlso CharCall(k + 1))
                If Not stringy AndAlso p.Text = ")" Then
                    Dim d = 0
                    For j = k - 1 To 0 Step -1
                        If L(j).Text = ")" Then d += 1
                        If L(j).Text = "(" Then d -= 1
                        If d = 0 Then
                            stringy = j > 0 AndAlso IsFunc(j - 1) AndAlso CharCall(j - 1)
                            Exit For
                        End If
                    Next
                End If
                If stringy Then L(k) = New Tok(TokKind.Sym, "||")
            Next
        End Sub

        Private Function CharCall(i As Integer) As Boolean
            Dim u = L(i).Up
            If StringFuncs.Contains(u) Then Return True
            Dim e = Match(i + 1)
            If u = "CONVERT" Then Return IsCharType(L(i + 2).Name)
            If u = "CAST" Then Return IsCharType(L(e - 1).Text) OrElse (L(e - 1).Text = ")" AndAlso e >= 4 AndAlso IsCharType(L(Match2(e - 1) - 1).Name))
            Return False
        End Function

        Private Function Match2(close As Integer) As Integer
            Dim d = 0
            For j = close To 0 Step -1
                If L(j).Text = ")" Then d += 1
                If L(j).Text = "(" Then
                    d -= 1
                    If d = 0 Then Return j
                End If
            Next
            Return 0
        End Function

        Private Shared Function IsCharType(n As String) As Boolean
            Return {"varchar", "nvarchar", "char", "nchar", "text", "ntext"}.Contains(n.ToLowerInvariant())
        End Function

        ''' <summary>A SELECT's scope (statement or parenthesis): TOP n moves to LIMIT n at its end.</summary>
        Public Function Scope(a As Integer, b As Integer, Optional ByRef top As String = Nothing) As String
            Dim sb As New StringBuilder, i = a
            While i < b
                Dim t = L(i)
                If t.IsW("SELECT") Then
                    sb.Append("SELECT ")
                    i += 1
                    If i < b AndAlso L(i).IsW("DISTINCT", "ALL") Then
                        sb.Append(L(i).Text & " ")
                        i += 1
                    End If
                    If i < b AndAlso L(i).IsW("TOP") Then
                        If L(i + 1).Text = "(" Then
                            top = L(i + 2).Text
                            i += 4
                        Else
                            top = L(i + 1).Text
                            i += 2
                        End If
                        If i < b AndAlso L(i).IsW("PERCENT") Then i += 1
                    End If
                    Continue While
                End If
                i = One(i, b, sb)
            End While
            If top IsNot Nothing Then sb.Append(" LIMIT " & top)
            Return sb.ToString()
        End Function

        ''' <summary>Emits the item at i (a token, a call or a parenthesis) and returns the index after it.</summary>
        Private Function One(i As Integer, b As Integer, sb As StringBuilder) As Integer
            Dim t = L(i)
            Dim prev = If(i > 0, L(i - 1), Nothing)
            If IsFunc(i) Then
                Dim j = Match(i + 1)
                Dim isDate As Boolean
                sb.Append(Func(i, j, isDate))
                Return DateTail(j + 1, b, isDate, sb)
            End If
            If t.Text = "(" Then
                Dim j = Match(i)
                Dim top As String = Nothing
                Dim inner = Scope(i + 1, j, top)
                If top IsNot Nothing AndAlso prev IsNot Nothing AndAlso prev.IsW("IN") Then
                    Aliases += 1
                    sb.Append("(SELECT * FROM (" & inner & ") AS _top" & Aliases & ") ")
                ElseIf Ddl AndAlso prev IsNot Nothing AndAlso prev.IsW("WITH") Then
                    ' index options: dropped
                Else
                    sb.Append("(" & inner & ") ")
                End If
                Return j + 1
            End If
            If t.Kind = TokKind.Word Then
                Dim u = t.Up
                Dim nxt = If(i + 1 < L.Count, L(i + 1), Nothing)
                If Ddl Then
                    If u = "CLUSTERED" OrElse u = "NONCLUSTERED" OrElse u = "WITH" Then Return i + 1
                    If (u = "ON" OrElse u = "TEXTIMAGE_ON") AndAlso nxt IsNot Nothing AndAlso nxt.Name.ToUpperInvariant() = "PRIMARY" AndAlso
                        Not (i + 2 < L.Count AndAlso L(i + 2).IsW("KEY")) Then Return i + 2
                    If u = "FILLFACTOR" Then Return i + 3
                    If DdlTypes.Contains(u) AndAlso prev IsNot Nothing AndAlso (prev.Kind = TokKind.Word OrElse prev.Kind = TokKind.Quoted) Then
                        sb.Append(DdlType(u, Nothing) & " ")
                        Return i + 1
                    End If
                End If
                If u = "SYSOBJECTS" AndAlso prev IsNot Nothing AndAlso (prev.IsW("FROM", "JOIN") OrElse prev.Text = ",") Then
                    sb.Append("(SELECT TABLE_NAME AS name, TABLE_NAME AS id, CASE TABLE_TYPE WHEN 'VIEW' THEN 'V' ELSE 'U' END AS type, " &
                              "CASE TABLE_TYPE WHEN 'VIEW' THEN 'V' ELSE 'U' END AS xtype FROM information_schema.TABLES WHERE TABLE_SCHEMA = DATABASE()) ")
                    If nxt Is Nothing OrElse Not (nxt.Kind = TokKind.Word OrElse nxt.Kind = TokKind.Quoted) OrElse Clauses.Contains(nxt.Up) Then sb.Append("AS sysobjects ")
                    Return i + 1
                End If
            End If
            If Ddl AndAlso t.Kind = TokKind.Quoted AndAlso DdlTypes.Contains(t.Name.ToUpperInvariant()) AndAlso prev IsNot Nothing AndAlso
                (prev.Kind = TokKind.Word OrElse prev.Kind = TokKind.Quoted) AndAlso Not prev.IsW("TABLE", "ON", "REFERENCES", "CONSTRAINT", "KEY") Then
                If i + 1 < L.Count AndAlso L(i + 1).Text = "(" Then
                    Dim j = Match(i + 1)
                    sb.Append(DdlType(t.Name.ToUpperInvariant(), Emit(L, i + 2, j)) & " ")
                    Return j + 1
                End If
                sb.Append(DdlType(t.Name.ToUpperInvariant(), Nothing) & " ")
                Return i + 1
            End If
            If Ddl AndAlso t.Text = "," AndAlso i + 1 < L.Count AndAlso L(i + 1).Text = ")" Then Return i + 1
            sb.Append(Emit(L, i, i + 1))
            Return DateTail(i + 1, b, t.IsDate, sb)
        End Function

        ''' <summary>date +/- n (days, as T-SQL's datetime arithmetic) becomes +/- INTERVAL n DAY.</summary>
        Private Function DateTail(i As Integer, b As Integer, isDate As Boolean, sb As StringBuilder) As Integer
            If isDate AndAlso i + 1 < b AndAlso (L(i).Text = "-" OrElse L(i).Text = "+") AndAlso L(i + 1).Kind = TokKind.Num Then
                sb.Append(L(i).Text & " INTERVAL " & L(i + 1).Text & " DAY ")
                Return i + 2
            End If
            Return i
        End Function

        Private Function Arg(r As Integer()) As String
            Return Scope(r(0), r(1))
        End Function

        Private Function Func(i As Integer, j As Integer, ByRef isDate As Boolean) As String
            Dim u = L(i).Up
            Dim a = Args(i + 2, j)
            Select Case u
                Case "GETDATE"
                    isDate = True
                    Return "NOW(3) "
                Case "ISNULL"
                    Return "IFNULL(" & Arg(a(0)) & "," & Arg(a(1)) & ") "
                Case "DATEDIFF"
                    Dim unit = DateUnit(L(a(0)(0)).Text)
                    If unit = "DAY" Then Return "DATEDIFF(" & Arg(a(2)) & "," & Arg(a(1)) & ") "
                    Return "TIMESTAMPDIFF(" & unit & "," & Arg(a(1)) & "," & Arg(a(2)) & ") "
                Case "DATEPART"
                    Dim unit = L(a(0)(0)).Text.ToLowerInvariant()
                    If unit = "dw" OrElse unit = "weekday" Then Return "DAYOFWEEK(" & Arg(a(1)) & ") "
                    If unit = "dy" OrElse unit = "dayofyear" Then Return "DAYOFYEAR(" & Arg(a(1)) & ") "
                    Return "EXTRACT(" & DateUnit(unit) & " FROM " & Arg(a(1)) & ") "
                Case "CONVERT"
                    Dim ty = CastType(a(0)(0), a(0)(1))
                    Dim x = Arg(a(1))
                    If a.Count > 2 Then
                        Dim fmt = DateStyle(CInt(L(a(2)(0)).Text), x)
                        If fmt IsNot Nothing Then
                            Dim n = If(a(0)(1) - a(0)(0) >= 4, L(a(0)(0) + 2).Text, Nothing)
                            Return If(n IsNot Nothing AndAlso IsNumeric(n), "LEFT(" & fmt & "," & n & ") ", fmt & " ")
                        End If
                    End If
                    Return "CAST(" & x & " AS " & ty & ") "
                Case "CAST"
                    Dim k = j - 1
                    Dim d = 0
                    For k = j - 1 To i + 2 Step -1
                        If L(k).Text = ")" Then d += 1
                        If L(k).Text = "(" Then d -= 1
                        If d = 0 AndAlso L(k).IsW("AS") Then Exit For
                    Next
                    Dim ty = CastType(k + 1, j)
                    ' CAST(FLOOR(CAST(d AS FLOAT)) AS DATETIME): the date part of d.
                    If ty = "DATETIME" AndAlso L(i + 2).IsW("FLOOR") AndAlso L(i + 4).IsW("CAST") Then
                        Dim e = i + 6, q = e, dd = 0
                        For q = e To k
                            If L(q).Text = "(" Then dd += 1
                            If L(q).Text = ")" Then dd -= 1
                            If dd = 0 AndAlso L(q).IsW("AS") Then Exit For
                        Next
                        Dim x As String
                        If q - e >= 3 AndAlso (L(q - 2).Text = "-" OrElse L(q - 2).Text = "+") AndAlso L(q - 1).Kind = TokKind.Num Then
                            x = "(" & Scope(e, q - 2) & L(q - 2).Text & " INTERVAL " & L(q - 1).Text & " DAY)"
                        Else
                            x = Scope(e, q)
                        End If
                        Return "CAST(DATE(" & x & ") AS DATETIME) "
                    End If
                    Return "CAST(" & Scope(i + 2, k) & " AS " & ty & ") "
                Case "IDENTITY"
                    If Ddl Then Return "AUTO_INCREMENT UNIQUE "
            End Select
            If Ddl AndAlso DdlTypes.Contains(u) AndAlso i > 0 AndAlso (L(i - 1).Kind = TokKind.Word OrElse L(i - 1).Kind = TokKind.Quoted) Then
                Return DdlType(u, Emit(L, i + 2, j)) & " "
            End If
            Dim sb As New StringBuilder(L(i).Text & "(")
            For n = 0 To a.Count - 1
                If n > 0 Then sb.Append(",")
                sb.Append(Arg(a(n)))
            Next
            Return sb.Append(") ").ToString()
        End Function

        Private Shared Function DateUnit(u As String) As String
            Select Case u.ToLowerInvariant()
                Case "yy", "yyyy", "year" : Return "YEAR"
                Case "qq", "q", "quarter" : Return "QUARTER"
                Case "mm", "m", "month" : Return "MONTH"
                Case "wk", "ww", "week" : Return "WEEK"
                Case "dd", "d", "day", "dy", "y" : Return "DAY"
                Case "hh", "hour" : Return "HOUR"
                Case "mi", "n", "minute" : Return "MINUTE"
                Case "ss", "s", "second" : Return "SECOND"
                Case Else : Return "MICROSECOND"
            End Select
        End Function

        ''' <summary>A CAST/CONVERT target type in MariaDB's CAST vocabulary.</summary>
        Private Function CastType(a As Integer, b As Integer) As String
            Dim n = L(a).Name.ToUpperInvariant()
            Dim size = If(b - a >= 4, Emit(L, a + 2, b - 1).Trim(), Nothing)
            Select Case n
                Case "VARCHAR", "NVARCHAR", "CHAR", "NCHAR", "TEXT", "NTEXT", "SYSNAME"
                    Return If(size Is Nothing OrElse Not IsNumeric(size), "CHAR", "CHAR(" & size & ")")
                Case "INT", "INTEGER", "SMALLINT", "TINYINT", "BIGINT", "BIT" : Return "SIGNED"
                Case "NUMERIC", "DECIMAL" : Return If(size Is Nothing, "DECIMAL(18,0)", "DECIMAL(" & size & ")")
                Case "MONEY", "SMALLMONEY" : Return "DECIMAL(19,4)"
                Case "FLOAT", "REAL" : Return "DOUBLE"
                Case "DATETIME", "SMALLDATETIME", "DATETIME2" : Return "DATETIME"
                Case "UNIQUEIDENTIFIER" : Return "CHAR(36)"
                Case Else : Return Emit(L, a, b)
            End Select
        End Function

        ''' <summary>A column type in CREATE/ALTER TABLE.</summary>
        Private Shared Function DdlType(u As String, size As String) As String
            Dim sz = If(size, "").Trim()
            Select Case u
                Case "NVARCHAR", "VARCHAR"
                    If sz = "" Then Return "VARCHAR(1)"
                    If Not IsNumeric(sz) OrElse CInt(sz) > 1024 Then Return "LONGTEXT"
                    Return "VARCHAR(" & sz & ")"
                Case "NCHAR", "CHAR" : Return "CHAR(" & If(sz = "", "1", sz) & ")"
                Case "NTEXT", "TEXT" : Return "LONGTEXT"
                Case "BIT" : Return "TINYINT(1)"
                Case "DATETIME", "DATETIME2" : Return "DATETIME(3)"
                Case "SMALLDATETIME" : Return "DATETIME"
                Case "MONEY" : Return "DECIMAL(19,4)"
                Case "SMALLMONEY" : Return "DECIMAL(10,4)"
                Case "UNIQUEIDENTIFIER" : Return "CHAR(36)"
                Case "IMAGE" : Return "LONGBLOB"
                Case "VARBINARY", "BINARY" : Return If(IsNumeric(sz), "VARBINARY(" & sz & ")", "LONGBLOB")
                Case "FLOAT" : Return "DOUBLE"
                Case "DECIMAL", "NUMERIC" : Return "DECIMAL(" & If(sz = "", "18,0", sz) & ")"
                Case "SYSNAME" : Return "VARCHAR(128)"
                Case Else : Return u & If(sz = "", "", "(" & sz & ")")
            End Select
        End Function

        ''' <summary>CONVERT(varchar, date, style) as DATE_FORMAT; Nothing for a style it does not know.</summary>
        Private Shared Function DateStyle(style As Integer, x As String) As String
            Dim monDd = "CONCAT(DATE_FORMAT(" & x & ",'%b '),LPAD(DAY(" & x & "),2,' '),DATE_FORMAT(" & x & ",' %Y '),"
            Select Case style
                Case 0, 100 : Return monDd & "LPAD(DATE_FORMAT(" & x & ",'%l:%i%p'),7,' '))"
                Case 9, 109 : Return monDd & "LPAD(CONCAT(DATE_FORMAT(" & x & ",'%l:%i:%s:'),LEFT(DATE_FORMAT(" & x & ",'%f'),3),DATE_FORMAT(" & x & ",'%p')),14,' '))"
            End Select
            Dim f As String
            Select Case style
                Case 1 : f = "%m/%d/%y"
                Case 101 : f = "%m/%d/%Y"
                Case 3 : f = "%d/%m/%y"
                Case 103 : f = "%d/%m/%Y"
                Case 104 : f = "%d.%m.%Y"
                Case 108, 8 : f = "%H:%i:%s"
                Case 111 : f = "%Y/%m/%d"
                Case 112 : f = "%Y%m%d"
                Case 120, 20 : f = "%Y-%m-%d %H:%i:%s"
                Case 121, 21 : f = "%Y-%m-%d %H:%i:%s.%f"
                Case 126 : f = "%Y-%m-%dT%H:%i:%s"
                Case Else : Return Nothing
            End Select
            Return "DATE_FORMAT(" & x & ",'" & f & "')"
        End Function
    End Class
End Module
