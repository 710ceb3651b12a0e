' Stand-in: System.Data.OleDb (Jet OLE DB 4.0, "Microsoft.Jet.OLEDB.4.0") for builds off Windows.
' Mono's System.Data.OleDb throws NotImplementedException, so these classes take the place of the ones the program uses
' (only the members it calls). The .mdb files are SQLite database files: OleDbConnection opens the Data Source of the Jet
' connection string through Mono.Data.Sqlite, and OleDbCommand translates the Jet SQL it is given into SQLite SQL when it
' runs (JetSql below), so the SQL in the program and in the data stays as written. Jet's functions that SQLite lacks are
' registered SQLite functions (JetFn below). Yes/No is stored as 1/0, Date/Time as text 'yyyy-MM-dd[ HH:mm:ss]'. Result
' columns get the .NET types Jet gives, from the declared column types (YESNO, LONG, SHORT, DOUBLE, CURRENCY, DATETIME,
' TEXT, MEMO, COUNTER), or, for expressions, from their values.
Option Strict Off
Option Explicit On
Option Infer On

Imports System.Collections.Generic
Imports System.Globalization
Imports System.Text
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    ''' <summary>Jet OLE DB connection: an open SQLite connection to the Data Source file.</summary>
    Public Class OleDbConnection
        Implements IDisposable

        Friend Db As SqliteConnection
        Friend Schema As JetSchema

        Public Property ConnectionString As String = ""

        Public ReadOnly Property State As ConnectionState
            Get
                If Db Is Nothing Then Return ConnectionState.Closed
                Return Db.State
            End Get
        End Property

        Public Sub Open()
            JetFn.RegisterAll()
            Dim path As String = Nothing
            ' Only the Data Source key is read; Provider and every other key are ignored. The real
            ' OleDbConnection needs a Provider and hands the other keys to that provider.
            For Each part In ConnectionString.Split(";"c)
                Dim eq = part.IndexOf("="c)
                If eq > 0 AndAlso String.Equals(part.Substring(0, eq).Trim(), "Data Source", StringComparison.OrdinalIgnoreCase) Then
                    path = part.Substring(eq + 1).Trim()
                End If
            Next
            If String.IsNullOrEmpty(path) Then Throw New InvalidOperationException("No Data Source in the connection string.")
            path = IO.Path.GetFullPath(path.Replace("\"c, "/"c))
            ' Jet opens an existing file only (SQLite would make a new, empty one).
            If Not IO.File.Exists(path) Then Throw New IO.FileNotFoundException("Could not find file '" & path & "'.", path)
            ' Calling Open again while the connection is open replaces Db with a second SQLite
            ' connection and leaves the first one open, whereas the real OleDbConnection throws
            ' InvalidOperationException when Open is called on an open connection.
            Dim cn As New SqliteConnection("Data Source=" & path & ";Version=3")
            cn.Open()
            Db = cn
            Schema = JetSchema.Of(path, cn)
        End Sub

        Public Sub Close()
            If Db IsNot Nothing Then
                Db.Close()
                Db.Dispose()
                Db = Nothing
            End If
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub
    End Class

    ''' <summary>Named by UpdateData's signature only (it is always given Nothing).</summary>
    Public Class OleDbTransaction
    End Class

    ''' <summary>A command: Jet SQL run on the connection's SQLite file.</summary>
    Public Class OleDbCommand
        Implements IDisposable

        Private ReadOnly _text As String
        Private ReadOnly _cn As OleDbConnection

        Public Sub New(cmdText As String, connection As OleDbConnection)
            _text = cmdText
            _cn = connection
        End Sub

        Public Sub New(cmdText As String, connection As OleDbConnection, transaction As OleDbTransaction)
            ' The transaction argument is ignored, so the command runs on the connection outside
            ' any transaction, unlike the real OleDbCommand, which runs inside the transaction it
            ' is given.
            Me.New(cmdText, connection)
        End Sub

        Public Function ExecuteReader() As OleDbDataReader
            Dim dt As New DataTable
            FillTable(dt)
            Return New OleDbDataReader(dt)
        End Function

        Public Function ExecuteNonQuery() As Integer
            Dim tr = Prepare()
            Using cmd As New SqliteCommand(tr.Sql, _cn.Db)
                ' SQLite errors come out as InvalidOperationException with SQLite's message and
                ' the translated SQL appended. Translation errors from Prepare are
                ' InvalidOperationException too. The real provider throws OleDbException with
                ' Jet's message.
                Try
                    Return cmd.ExecuteNonQuery()
                Catch ex As SqliteException
                    Throw New InvalidOperationException(ex.Message & " SQL: " & tr.Sql, ex)
                End Try
            End Using
        End Function

        Private Function Prepare() As JetSql
            If _cn Is Nothing OrElse _cn.Db Is Nothing Then
                Throw New InvalidOperationException("The command needs an open connection; the connection's current state is closed.")
            End If
            Return JetSql.Translate(_text, _cn.Schema)
        End Function

        ''' <summary>Runs the SELECT and adds its rows to dt as Fill does (columns by name, rows unchanged).</summary>
        Friend Function FillTable(dt As DataTable) As Integer
            Dim tr = Prepare()
            Dim names As New List(Of String)
            Dim decls As New List(Of String)
            Dim rows As New List(Of Object())
            Using cmd As New SqliteCommand(tr.Sql, _cn.Db)
                ' As in ExecuteNonQuery, failures surface as InvalidOperationException with the
                ' SQLite text rather than as OleDbException.
                Try
                    Using r = cmd.ExecuteReader()
                        For i = 0 To r.FieldCount - 1
                            names.Add(r.GetName(i))
                            decls.Add(JetSchema.BaseDecl(r.GetDataTypeName(i)))
                        Next
                        While r.Read()
                            Dim vals(names.Count - 1) As Object
                            For i = 0 To names.Count - 1
                                vals(i) = RawValue(r, i, decls(i))
                            Next
                            rows.Add(vals)
                        End While
                    End Using
                Catch ex As SqliteException
                    Throw New InvalidOperationException(ex.Message & " SQL: " & tr.Sql, ex)
                End Try
            End Using

            ' Column types: Jet's for a declared type, otherwise what the values of the whole result are.
            Dim types(names.Count - 1) As Type
            For i = 0 To names.Count - 1
                types(i) = JetSchema.TypeOfDecl(decls(i))
                ' A column typed from its values depends on the rows returned. With no rows, an
                ' expression column comes out as String unless its kind is D, and integer values
                ' beyond Int32 give Long. The real provider takes the type from the expression
                ' itself, whatever rows come back.
                If types(i) Is Nothing Then types(i) = InferType(rows, i, tr.OutKind(names(i)))
            Next

            ' Duplicate names get 1, 2, ... as DbDataAdapter gives them.
            Dim cols(names.Count - 1) As DataColumn
            Dim used As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
            For i = 0 To names.Count - 1
                Dim nm = names(i)
                If used.Contains(nm) Then
                    Dim k = 1
                    While used.Contains(names(i) & k)
                        k += 1
                    End While
                    nm = names(i) & k
                End If
                used.Add(nm)
                If dt.Columns.Contains(nm) Then
                    cols(i) = dt.Columns(nm)
                Else
                    cols(i) = dt.Columns.Add(nm, types(i))
                End If
            Next

            dt.BeginLoadData()
            For Each vals In rows
                Dim dr = dt.NewRow()
                For i = 0 To cols.Length - 1
                    dr(cols(i)) = ToType(vals(i), cols(i).DataType)
                Next
                dt.Rows.Add(dr)
                dr.AcceptChanges()
            Next
            dt.EndLoadData()
            Return rows.Count
        End Function

        Private Shared Function RawValue(r As SqliteDataReader, i As Integer, decl As String) As Object
            If r.IsDBNull(i) Then Return DBNull.Value
            If decl = "DATETIME" Then
                ' Read as stored (Mono.Data.Sqlite's own date parsing knows only its formats).
                Try
                    Return r.GetString(i)
                Catch ex As InvalidCastException
                    Return r.GetDouble(i)
                End Try
            End If
            Return r.GetValue(i)
        End Function

        Private Shared Function InferType(rows As List(Of Object()), i As Integer, kind As Char) As Type
            Dim anyText = False, anyReal = False, anyInt = False, big = False, anyBlob = False
            For Each vals In rows
                Dim v = vals(i)
                If TypeOf v Is String Then
                    anyText = True
                ElseIf TypeOf v Is Double Then
                    anyReal = True
                ElseIf TypeOf v Is Long Then
                    anyInt = True
                    If CLng(v) > Integer.MaxValue OrElse CLng(v) < Integer.MinValue Then big = True
                ElseIf TypeOf v Is Byte() Then
                    anyBlob = True
                End If
            Next
            If kind = "D"c AndAlso Not anyBlob Then Return GetType(DateTime)
            If anyBlob Then Return GetType(Byte())
            If anyText Then Return GetType(String)
            If anyReal Then Return GetType(Double)
            If anyInt Then Return If(big, GetType(Long), GetType(Integer))
            Return GetType(String)
        End Function

        Private Shared Function ToType(v As Object, t As Type) As Object
            If v Is Nothing OrElse TypeOf v Is DBNull Then Return DBNull.Value
            If v.GetType() Is t Then Return v
            Dim inv = CultureInfo.InvariantCulture
            Select Case Type.GetTypeCode(t)
                Case TypeCode.Boolean
                    If TypeOf v Is String Then
                        Dim d As Double
                        If Double.TryParse(CStr(v), NumberStyles.Float, inv, d) Then Return d <> 0
                        Return String.Equals(CStr(v), "True", StringComparison.OrdinalIgnoreCase)
                    End If
                    Return Convert.ToDouble(v, inv) <> 0
                Case TypeCode.DateTime
                    Dim d As DateTime
                    If TypeOf v Is String Then
                        If JetFn.TryParseDate(CStr(v), False, d) Then Return d
                        Return DBNull.Value
                    End If
                    Return DateTime.FromOADate(Convert.ToDouble(v, inv))
                Case TypeCode.String
                    If TypeOf v Is Double Then Return CStr(CDbl(v))
                    If TypeOf v Is Boolean Then Return If(CBool(v), "True", "False")
                    Return Convert.ToString(v, inv)
                Case TypeCode.Object
                    Return v
                Case Else
                    If TypeOf v Is Boolean Then v = If(CBool(v), 1, 0)
                    Return Convert.ChangeType(v, t, inv)
            End Select
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    ''' <summary>Fills a DataTable from a SELECT command.</summary>
    Public Class OleDbDataAdapter
        Implements IDisposable

        Private ReadOnly _cmd As OleDbCommand

        Public Sub New(selectCommand As OleDbCommand)
            _cmd = selectCommand
        End Sub

        Public Function Fill(dataTable As DataTable) As Integer
            ' A closed connection makes Fill throw from Prepare, whereas DbDataAdapter.Fill opens
            ' a closed connection itself and closes it again afterwards.
            Return _cmd.FillTable(dataTable)
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    ''' <summary>Forward-only reader over a command's result (read in full when the command runs, so any number may be open).</summary>
    Public Class OleDbDataReader
        Implements IDisposable

        Private _table As DataTable
        Private _pos As Integer = -1

        Friend Sub New(table As DataTable)
            _table = table
        End Sub

        Public Function Read() As Boolean
            If _table Is Nothing Then Throw New InvalidOperationException("Invalid attempt to call Read when reader is closed.")
            If _pos < _table.Rows.Count Then _pos += 1
            Return _pos < _table.Rows.Count
        End Function

        Public ReadOnly Property HasRows As Boolean
            Get
                If _table Is Nothing Then Throw New InvalidOperationException("Invalid attempt to call HasRows when reader is closed.")
                Return _table.Rows.Count > 0
            End Get
        End Property

        Default Public ReadOnly Property Item(name As String) As Object
            Get
                Dim i = If(_table Is Nothing, -1, _table.Columns.IndexOf(name))
                If i < 0 Then Throw New IndexOutOfRangeException(name)
                Return Item(i)
            End Get
        End Property

        Default Public ReadOnly Property Item(ordinal As Integer) As Object
            Get
                If _table Is Nothing OrElse _pos < 0 OrElse _pos >= _table.Rows.Count Then
                    Throw New InvalidOperationException("No data exists for the row/column.")
                End If
                Return _table.Rows(_pos)(ordinal)
            End Get
        End Property

        Public Sub Close()
            _table = Nothing
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub
    End Class

    ''' <summary>Declared column types of a database file's tables and views (read once per file).</summary>
    Friend Class JetSchema
        Private Shared ReadOnly Cache As New Dictionary(Of String, JetSchema)
        ' column name -> declared type, and table.column -> declared type
        Private ReadOnly _byName As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Private ReadOnly _byTable As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

        Friend Shared Function [Of](path As String, cn As SqliteConnection) As JetSchema
            SyncLock Cache
                Dim s As JetSchema = Nothing
                ' The schema is cached per path for the life of the process. A table or column
                ' created after the first Open of that file stays unknown to translation (kind ?),
                ' so its dates are compared as stored text. Jet always works from the current
                ' design.
                If Cache.TryGetValue(path, s) Then Return s
                s = New JetSchema
                Dim objs As New List(Of String)
                Using cmd As New SqliteCommand("SELECT name FROM sqlite_master WHERE type IN ('table','view')", cn)
                    Using r = cmd.ExecuteReader()
                        While r.Read()
                            objs.Add(r.GetString(0))
                        End While
                    End Using
                End Using
                For Each o In objs
                    Try
                        Using cmd As New SqliteCommand("PRAGMA table_info(""" & o.Replace("""", """""") & """)", cn)
                            Using r = cmd.ExecuteReader()
                                While r.Read()
                                    Dim col = Convert.ToString(r.GetValue(1))
                                    Dim decl = BaseDecl(Convert.ToString(r.GetValue(2)))
                                    s._byTable(o & "." & col) = decl
                                    Dim had As String = Nothing
                                    If Not s._byName.TryGetValue(col, had) Then
                                        s._byName(col) = decl
                                    ElseIf KindOfDecl(had) <> KindOfDecl(decl) Then
                                        s._byName(col) = ""
                                    End If
                                End While
                            End Using
                        End Using
                    Catch ex As SqliteException
                        ' A view that does not compile has no columns to know.
                    End Try
                Next
                Cache(path) = s
                Return s
            End SyncLock
        End Function

        ''' <summary>N number, S text, D date/time, B yes/no, ? unknown.</summary>
        Friend Function KindOf(parts As List(Of String)) As Char
            Dim decl As String = Nothing
            If parts.Count >= 2 AndAlso _byTable.TryGetValue(parts(parts.Count - 2) & "." & parts(parts.Count - 1), decl) Then Return KindOfDecl(decl)
            If _byName.TryGetValue(parts(parts.Count - 1), decl) Then Return KindOfDecl(decl)
            Return "?"c
        End Function

        Friend Shared Function BaseDecl(decl As String) As String
            If decl Is Nothing Then Return ""
            Dim p = decl.IndexOf("("c)
            If p >= 0 Then decl = decl.Substring(0, p)
            Return decl.Trim().ToUpperInvariant()
        End Function

        Friend Shared Function KindOfDecl(decl As String) As Char
            Select Case decl
                Case "YESNO", "BIT", "BOOLEAN" : Return "B"c
                Case "DATETIME", "DATE", "TIME" : Return "D"c
                Case "TEXT", "MEMO", "VARCHAR", "CHAR", "LONGTEXT" : Return "S"c
                Case "LONG", "SHORT", "DOUBLE", "CURRENCY", "COUNTER", "INTEGER", "INT", "BYTE", "SINGLE", "REAL", "FLOAT", "NUMERIC", "DECIMAL", "SMALLINT", "AUTOINCREMENT"
                    Return "N"c
            End Select
            Return "?"c
        End Function

        ''' <summary>The .NET type Jet gives a column of this declared type (Nothing: take it from the values).</summary>
        Friend Shared Function TypeOfDecl(decl As String) As Type
            Select Case decl
                Case "YESNO", "BIT", "BOOLEAN" : Return GetType(Boolean)
                Case "LONG", "COUNTER", "INTEGER", "INT", "AUTOINCREMENT" : Return GetType(Integer)
                Case "SHORT", "SMALLINT" : Return GetType(Short)
                Case "BYTE" : Return GetType(Byte)
                Case "DOUBLE", "FLOAT", "REAL" : Return GetType(Double)
                Case "SINGLE" : Return GetType(Single)
                Case "CURRENCY", "DECIMAL", "NUMERIC" : Return GetType(Decimal)
                Case "DATETIME", "DATE", "TIME" : Return GetType(DateTime)
                Case "TEXT", "MEMO", "VARCHAR", "CHAR", "LONGTEXT" : Return GetType(String)
            End Select
            Return Nothing
        End Function
    End Class

    ''' <summary>
    ''' Translates one Jet SQL statement into SQLite SQL. A tokenizer (string, [name], #date#, number, operator) and a
    ''' parser with Jet's operator precedence; what SQLite writes differently is rewritten, the rest is written back.
    ''' </summary>
    Friend Class JetSql
        Private Enum TK
            EOF
            Ident
            Str
            Num
            DateLit
            Op
        End Enum

        Private Class Tok
            Public Kind As TK
            Public Text As String
            Public Bracketed As Boolean
            Public Sub New(k As TK, s As String)
                Kind = k
                Text = s
            End Sub
        End Class

        ''' <summary>A translated expression and what Jet would make of it.</summary>
        Private Class JExpr
            Public Sql As String
            Public Kind As Char = "?"c      ' N number, S text, D date/time, B yes/no, ? unknown
            Public IsColumn As Boolean
            Public IsStar As Boolean
            Public StrLit As String         ' the value, when a plain string literal
            Public NumLit As String         ' the text, when a plain number (possibly negative)
            Public Sub New(sql As String, Optional kind As Char = "?"c)
                Me.Sql = sql
                Me.Kind = kind
            End Sub
        End Class

        ' Words that end an expression (unless bracketed, or LEFT/RIGHT before "(").
        Private Shared ReadOnly Reserved As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {
            "SELECT", "FROM", "WHERE", "GROUP", "BY", "HAVING", "ORDER", "UNION", "ALL", "ON", "JOIN", "INNER", "LEFT",
            "RIGHT", "OUTER", "FULL", "CROSS", "AS", "ASC", "DESC", "INTO", "VALUES", "SET", "INSERT", "UPDATE", "DELETE",
            "DISTINCT", "DISTINCTROW", "TOP", "PERCENT", "AND", "OR", "XOR", "NOT", "LIKE", "IN", "IS", "BETWEEN", "MOD"}

        Private _t As List(Of Tok)
        Private _p As Integer
        Private _schema As JetSchema
        Private ReadOnly _outKinds As New Dictionary(Of String, Char)(StringComparer.OrdinalIgnoreCase)

        ''' <summary>The SQLite text.</summary>
        Friend Sql As String

        Friend Shared Function Translate(jet As String, schema As JetSchema) As JetSql
            Dim j As New JetSql
            j._schema = schema
            j._t = Tokenize(jet)
            j._p = 0
            Dim s = j.WalkSeq(False)
            If j.Peek().Kind <> TK.EOF Then Throw New InvalidOperationException("Syntax error in SQL statement near '" & j.Peek().Text & "'.")
            j.Sql = s
            Return j
        End Function

        ''' <summary>What kind of value an expression column of the first SELECT holds (by its name).</summary>
        Friend Function OutKind(name As String) As Char
            Dim k As Char
            If _outKinds.TryGetValue(name, k) Then Return k
            Return "?"c
        End Function

        ' ---- tokens ----

        Private Shared Function IsIdentChar(c As Char) As Boolean
            Return Char.IsLetterOrDigit(c) OrElse c = "_"c OrElse c = "$"c OrElse (AscW(c) > 127 AndAlso Not Char.IsWhiteSpace(c))
        End Function

        Private Shared Function Tokenize(s As String) As List(Of Tok)
            Dim r As New List(Of Tok)
            Dim i = 0
            While i < s.Length
                Dim c = s(i)
                If Char.IsWhiteSpace(c) Then
                    i += 1
                ElseIf c = "'"c OrElse c = """"c Then
                    ' Jet takes both quotes for text; a doubled quote stands for one.
                    Dim sb As New StringBuilder
                    Dim j = i + 1
                    Do
                        If j >= s.Length Then Throw New InvalidOperationException("Syntax error in string in query expression.")
                        If s(j) = c Then
                            If j + 1 < s.Length AndAlso s(j + 1) = c Then
                                sb.Append(c)
                                j += 2
                                Continue Do
                            End If
                            Exit Do
                        End If
                        sb.Append(s(j))
                        j += 1
                    Loop
                    r.Add(New Tok(TK.Str, sb.ToString()))
                    i = j + 1
                ElseIf c = "["c Then
                    Dim j = s.IndexOf("]"c, i + 1)
                    If j < 0 Then Throw New InvalidOperationException("Invalid bracketing of name.")
                    r.Add(New Tok(TK.Ident, s.Substring(i + 1, j - i - 1)) With {.Bracketed = True})
                    i = j + 1
                ElseIf c = "#"c Then
                    Dim j = s.IndexOf("#"c, i + 1)
                    If j < 0 Then Throw New InvalidOperationException("Syntax error in date in query expression.")
                    r.Add(New Tok(TK.DateLit, s.Substring(i + 1, j - i - 1)))
                    i = j + 1
                ElseIf Char.IsDigit(c) OrElse (c = "."c AndAlso i + 1 < s.Length AndAlso Char.IsDigit(s(i + 1)) AndAlso
                                                 Not (r.Count > 0 AndAlso r(r.Count - 1).Kind = TK.Ident)) Then
                    Dim j = i
                    While j < s.Length AndAlso Char.IsDigit(s(j))
                        j += 1
                    End While
                    If j < s.Length AndAlso s(j) = "."c Then
                        j += 1
                        While j < s.Length AndAlso Char.IsDigit(s(j))
                            j += 1
                        End While
                    End If
                    If j < s.Length AndAlso (s(j) = "E"c OrElse s(j) = "e"c) Then
                        Dim k = j + 1
                        If k < s.Length AndAlso (s(k) = "+"c OrElse s(k) = "-"c) Then k += 1
                        If k < s.Length AndAlso Char.IsDigit(s(k)) Then
                            j = k
                            While j < s.Length AndAlso Char.IsDigit(s(j))
                                j += 1
                            End While
                        End If
                    End If
                    r.Add(New Tok(TK.Num, s.Substring(i, j - i)))
                    i = j
                ElseIf IsIdentChar(c) Then
                    Dim j = i
                    While j < s.Length AndAlso IsIdentChar(s(j))
                        j += 1
                    End While
                    r.Add(New Tok(TK.Ident, s.Substring(i, j - i)))
                    i = j
                Else
                    Dim two = If(i + 1 < s.Length, s.Substring(i, 2), "")
                    If two = "<>" OrElse two = "<=" OrElse two = ">=" Then
                        r.Add(New Tok(TK.Op, two))
                        i += 2
                    ElseIf c = "!"c Then
                        r.Add(New Tok(TK.Op, "."))   ' Jet's table!field
                        i += 1
                    Else
                        r.Add(New Tok(TK.Op, c.ToString()))
                        i += 1
                    End If
                End If
            End While
            Return r
        End Function

        Private Function Peek(Optional ahead As Integer = 0) As Tok
            If _p + ahead < _t.Count Then Return _t(_p + ahead)
            Return New Tok(TK.EOF, "")
        End Function

        Private Function Advance() As Tok
            Dim t = Peek()
            If _p < _t.Count Then _p += 1
            Return t
        End Function

        Private Shared Function IsKw(t As Tok, kw As String) As Boolean
            Return t.Kind = TK.Ident AndAlso Not t.Bracketed AndAlso String.Equals(t.Text, kw, StringComparison.OrdinalIgnoreCase)
        End Function

        Private Shared Function IsOp(t As Tok, op As String) As Boolean
            Return t.Kind = TK.Op AndAlso t.Text = op
        End Function

        Private Sub Expect(op As String)
            If Not IsOp(Peek(), op) Then Throw New InvalidOperationException("Syntax error in SQL statement: '" & op & "' expected near '" & Peek().Text & "'.")
            Advance()
        End Sub

        Private Shared Function Q(name As String) As String
            Return "[" & name & "]"
        End Function

        Private Shared Function SqlStr(s As String) As String
            Return "'" & s.Replace("'", "''") & "'"
        End Function

        ' ---- statements ----

        ''' <summary>A statement, or the part of one inside parentheses (a subquery or a group of joins), up to ")" or the end.</summary>
        Private Function WalkSeq(fromCtx As Boolean) As String
            Dim parts As New List(Of String)
            Dim orderAt = -1
            Dim inOrder = False
            Dim limit As String = Nothing
            Dim inFrom = fromCtx
            Dim firstSelect = True
            Do
                Dim t = Peek()
                If t.Kind = TK.EOF OrElse IsOp(t, ")") Then Exit Do
                If IsOp(t, ";") Then
                    Advance()
                    Continue Do
                End If
                If IsOp(t, ",") Then
                    Advance()
                    parts.Add(",")
                    Continue Do
                End If
                If IsOp(t, "(") AndAlso (inFrom OrElse IsKw(Peek(1), "SELECT")) Then
                    ' A subquery, or joins grouped in parentheses: FROM ((A LEFT JOIN B ON ..) LEFT JOIN C ON ..)
                    Advance()
                    Dim inner = WalkSeq(Not IsKw(Peek(), "SELECT"))
                    Expect(")")
                    parts.Add("(" & inner & ")")
                    Continue Do
                End If
                If t.Kind = TK.Ident AndAlso Not t.Bracketed AndAlso Not (IsOp(Peek(1), "(") AndAlso (IsKw(t, "LEFT") OrElse IsKw(t, "RIGHT"))) Then
                    Dim kw = t.Text.ToUpperInvariant()
                    Select Case kw
                        Case "SELECT"
                            Advance()
                            parts.Add("SELECT")
                            Do
                                If IsKw(Peek(), "DISTINCT") Then
                                    Advance()
                                    parts.Add("DISTINCT")
                                ElseIf IsKw(Peek(), "DISTINCTROW") OrElse IsKw(Peek(), "ALL") Then
                                    Advance()
                                ElseIf IsKw(Peek(), "TOP") Then
                                    Advance()
                                    Dim n = Advance()
                                    If n.Kind <> TK.Num Then Throw New InvalidOperationException("The SELECT statement includes a reserved word or an argument name that is misspelled or missing, or the punctuation is incorrect.")
                                    ' Jet accepts TOP n PERCENT; here it throws
                                    ' NotSupportedException.
                                    If IsKw(Peek(), "PERCENT") Then Throw New NotSupportedException("TOP n PERCENT")
                                    ' TOP becomes a SQLite LIMIT, which cuts off exactly n rows.
                                    ' Jet's TOP also returns every row that ties with the last one
                                    ' in the ORDER BY.
                                    If limit Is Nothing Then limit = n.Text
                                Else
                                    Exit Do
                                End If
                            Loop
                            parts.Add(SelectList(firstSelect))
                            firstSelect = False
                            inFrom = False
                            inOrder = False
                            Continue Do
                        Case "FROM", "JOIN"
                            Advance()
                            parts.Add(kw)
                            inFrom = True
                            inOrder = False
                            Continue Do
                        Case "INNER", "LEFT", "RIGHT", "OUTER", "FULL", "CROSS", "AS", "ASC", "DESC", "ALL", "INTO", "INSERT", "UPDATE", "BY"
                            Advance()
                            parts.Add(kw)
                            Continue Do
                        Case "SET"
                            ' UPDATE t SET a = x, b = y
                            Advance()
                            Dim sets As New List(Of String)
                            Do
                                Dim col = ParsePrimary()
                                Dim target = col.Sql
                                Expect("=")
                                Dim v = ParseExpr()
                                FixPair(col, v)     ' True as 1, a date given as text in the stored form
                                sets.Add(target & " = " & v.Sql)
                                If Not IsOp(Peek(), ",") Then Exit Do
                                Advance()
                            Loop
                            parts.Add("SET " & String.Join(", ", sets))
                            inFrom = False
                            inOrder = False
                            Continue Do
                        Case "ON", "WHERE", "HAVING", "VALUES", "GROUP"
                            Advance()
                            parts.Add(kw)
                            inFrom = False
                            inOrder = False
                            Continue Do
                        Case "ORDER"
                            Advance()
                            orderAt = parts.Count
                            parts.Add(kw)
                            inFrom = False
                            inOrder = True
                            Continue Do
                        Case "UNION"
                            ' Jet lets a member before UNION carry its own ORDER BY; the result is sorted by the last one only.
                            Advance()
                            If orderAt >= 0 Then parts.RemoveRange(orderAt, parts.Count - orderAt)
                            orderAt = -1
                            inOrder = False
                            parts.Add(kw)
                            Continue Do
                        Case "DELETE"
                            ' DELETE * FROM t, DELETE t.* FROM t
                            Advance()
                            parts.Add(kw)
                            While Not IsKw(Peek(), "FROM") AndAlso Peek().Kind <> TK.EOF
                                Advance()
                            End While
                            Continue Do
                    End Select
                End If
                Dim e = ParseExpr()
                ' Jet sorts text as it compares it (JETTEXT below).
                parts.Add(If(inOrder AndAlso e.Kind = "S"c, e.Sql & " COLLATE JETTEXT", e.Sql))
            Loop
            If limit IsNot Nothing Then parts.Add("LIMIT " & limit)
            Return String.Join(" ", parts)
        End Function

        ''' <summary>The select list; an expression without a name is named Expr1000, Expr1001, ... by position, as Jet names it.</summary>
        Private Function SelectList(record As Boolean) As String
            Dim items As New List(Of String)
            Dim idx = 0
            Do
                Dim e = ParseExpr()
                Dim asName As String = Nothing
                If IsKw(Peek(), "AS") Then
                    Advance()
                    asName = Advance().Text
                ElseIf Not e.IsColumn AndAlso Not e.IsStar Then
                    asName = "Expr" & (1000 + idx).ToString(CultureInfo.InvariantCulture)
                End If
                If asName Is Nothing Then
                    items.Add(e.Sql)
                Else
                    items.Add(e.Sql & " AS " & Q(asName))
                    If record AndAlso Not _outKinds.ContainsKey(asName) Then _outKinds(asName) = e.Kind
                End If
                idx += 1
                If Not IsOp(Peek(), ",") Then Exit Do
                Advance()
            Loop
            Return String.Join(", ", items)
        End Function

        ' ---- expressions (Jet's precedence: ^, unary -, * /, \, Mod, + -, &, comparisons, Not, And, Or) ----

        Private Function ParseExpr() As JExpr
            Dim l = ParseAnd()
            While IsKw(Peek(), "OR") OrElse IsKw(Peek(), "XOR")
                Dim op = Advance().Text.ToUpperInvariant()
                Dim r = ParseAnd()
                If op = "OR" Then
                    l = New JExpr("(" & l.Sql & " OR " & r.Sql & ")", "B"c)
                Else
                    l = New JExpr("((" & l.Sql & ") <> (" & r.Sql & "))", "B"c)
                End If
            End While
            Return l
        End Function

        Private Function ParseAnd() As JExpr
            Dim l = ParseNot()
            While IsKw(Peek(), "AND")
                Advance()
                Dim r = ParseNot()
                l = New JExpr("(" & l.Sql & " AND " & r.Sql & ")", "B"c)
            End While
            Return l
        End Function

        Private Function ParseNot() As JExpr
            If IsKw(Peek(), "NOT") Then
                Advance()
                Dim e = ParseNot()
                Return New JExpr("(NOT " & e.Sql & ")", "B"c)
            End If
            Return ParseCompare()
        End Function

        ''' <summary>A Date/Time column compared with text: Jet compares dates, so the text becomes a date and the column is read as one.</summary>
        Private Shared Sub FixPair(a As JExpr, b As JExpr)
            If a.Kind = "D"c OrElse b.Kind = "D"c Then
                For Each e In {a, b}
                    If e.IsColumn Then e.Sql = "JETD(" & e.Sql & ")"
                    If e.StrLit IsNot Nothing Then
                        Dim d As DateTime
                        If JetFn.TryParseDate(e.StrLit, False, d) Then e.Sql = SqlStr(JetFn.Canon(d))
                    End If
                Next
            ElseIf a.Kind = "B"c AndAlso b.NumLit = "-1" Then
                b.Sql = "1"      ' Jet's True is -1; Yes/No is stored as 1
            ElseIf b.Kind = "B"c AndAlso a.NumLit = "-1" Then
                a.Sql = "1"
            End If
        End Sub

        Private Function ParseCompare() As JExpr
            Dim l = ParseConcat()
            Do
                Dim t = Peek()
                If t.Kind = TK.Op AndAlso (t.Text = "=" OrElse t.Text = "<>" OrElse t.Text = "<" OrElse t.Text = ">" OrElse t.Text = "<=" OrElse t.Text = ">=") Then
                    Advance()
                    Dim r = ParseConcat()
                    FixPair(l, r)
                    Dim coll = If(l.Kind = "S"c AndAlso r.Kind = "S"c, " COLLATE JETTEXT", "")
                    l = New JExpr("(" & l.Sql & " " & t.Text & " " & r.Sql & coll & ")", "B"c)
                ElseIf IsKw(t, "IS") Then
                    Advance()
                    Dim neg = IsKw(Peek(), "NOT")
                    If neg Then Advance()
                    If Not IsKw(Peek(), "NULL") Then Throw New InvalidOperationException("Syntax error (missing operator) in query expression.")
                    Advance()
                    l = New JExpr("(" & l.Sql & If(neg, " IS NOT NULL)", " IS NULL)"), "B"c)
                ElseIf IsKw(t, "LIKE") OrElse IsKw(t, "BETWEEN") OrElse IsKw(t, "IN") OrElse
                       (IsKw(t, "NOT") AndAlso (IsKw(Peek(1), "LIKE") OrElse IsKw(Peek(1), "BETWEEN") OrElse IsKw(Peek(1), "IN"))) Then
                    Dim neg = IsKw(t, "NOT")
                    If neg Then Advance()
                    Dim op = Advance().Text.ToUpperInvariant()
                    Select Case op
                        Case "LIKE"
                            Dim r = ParseConcat()
                            l = New JExpr("(" & If(neg, "NOT ", "") & "JETLIKE(" & l.Sql & ", " & r.Sql & "))", "B"c)
                        Case "BETWEEN"
                            Dim a = ParseConcat()
                            If Not IsKw(Peek(), "AND") Then Throw New InvalidOperationException("Between operator without And in query expression.")
                            Advance()
                            Dim b = ParseConcat()
                            Dim l2 = New JExpr(l.Sql, l.Kind) With {.IsColumn = l.IsColumn}
                            FixPair(l, a)
                            FixPair(l2, b)
                            l = New JExpr("(" & l.Sql & If(neg, " NOT", "") & " BETWEEN " & a.Sql & " AND " & b.Sql & ")", "B"c)
                        Case "IN"
                            Expect("(")
                            Dim inner As String
                            If IsKw(Peek(), "SELECT") Then
                                inner = WalkSeq(False)
                            Else
                                Dim items As New List(Of String)
                                Dim lsql = l.Sql
                                Do
                                    Dim x = ParseExpr()
                                    Dim l2 = New JExpr(lsql, l.Kind) With {.IsColumn = l.IsColumn}
                                    FixPair(l2, x)
                                    l.Sql = l2.Sql
                                    items.Add(x.Sql)
                                    If Not IsOp(Peek(), ",") Then Exit Do
                                    Advance()
                                Loop
                                inner = String.Join(", ", items)
                            End If
                            Expect(")")
                            l = New JExpr("(" & l.Sql & If(neg, " NOT IN (", " IN (") & inner & "))", "B"c)
                    End Select
                Else
                    Exit Do
                End If
            Loop
            Return l
        End Function

        Private Function ParseConcat() As JExpr
            Dim l = ParseAdd()
            While IsOp(Peek(), "&")
                Advance()
                Dim r = ParseAdd()
                l = New JExpr("JETCAT(" & l.Sql & ", " & r.Sql & ")", "S"c)
            End While
            Return l
        End Function

        Private Function ParseAdd() As JExpr
            Dim l = ParseMod()
            While IsOp(Peek(), "+") OrElse IsOp(Peek(), "-")
                Dim op = Advance().Text
                Dim r = ParseMod()
                If l.Kind = "D"c OrElse r.Kind = "D"c Then
                    ' Date arithmetic in days, decided on the values as it runs.
                    Dim k = If(l.Kind = "D"c AndAlso r.Kind = "D"c AndAlso op = "-", "N"c, "D"c)
                    l = New JExpr("JETDATEOP('" & op & "', " & l.Sql & ", " & r.Sql & ")", k)
                ElseIf op = "+" AndAlso l.Kind = "S"c AndAlso r.Kind = "S"c Then
                    l = New JExpr("(" & l.Sql & " || " & r.Sql & ")", "S"c)   ' + on two texts joins them (Null gives Null)
                Else
                    l = New JExpr("(" & l.Sql & " " & op & " " & r.Sql & ")", "N"c)
                End If
            End While
            Return l
        End Function

        Private Function ParseMod() As JExpr
            Dim l = ParseIntDiv()
            While IsKw(Peek(), "MOD")
                Advance()
                Dim r = ParseIntDiv()
                l = New JExpr("JETMOD(" & l.Sql & ", " & r.Sql & ")", "N"c)
            End While
            Return l
        End Function

        Private Function ParseIntDiv() As JExpr
            Dim l = ParseMul()
            While IsOp(Peek(), "\")
                Advance()
                Dim r = ParseMul()
                l = New JExpr("JETIDIV(" & l.Sql & ", " & r.Sql & ")", "N"c)
            End While
            Return l
        End Function

        Private Function ParseMul() As JExpr
            Dim l = ParseUnary()
            While IsOp(Peek(), "*") OrElse IsOp(Peek(), "/")
                Dim op = Advance().Text
                Dim r = ParseUnary()
                If op = "*" Then
                    l = New JExpr("(" & l.Sql & " * " & r.Sql & ")", "N"c)
                Else
                    l = New JExpr("(CAST(" & l.Sql & " AS REAL) / " & r.Sql & ")", "N"c)   ' Jet's / is always floating
                End If
            End While
            Return l
        End Function

        Private Function ParseUnary() As JExpr
            If IsOp(Peek(), "-") Then
                Advance()
                Dim e = ParseUnary()
                Dim r = New JExpr("(-" & e.Sql & ")", If(e.Kind = "?"c, "N"c, e.Kind))
                If e.NumLit IsNot Nothing Then r.NumLit = "-" & e.NumLit
                Return r
            End If
            If IsOp(Peek(), "+") Then
                Advance()
                Return ParseUnary()
            End If
            Return ParsePow()
        End Function

        Private Function ParsePow() As JExpr
            Dim l = ParsePrimary()
            While IsOp(Peek(), "^")
                Advance()
                Dim r As JExpr
                If IsOp(Peek(), "-") Then
                    Advance()
                    r = New JExpr("(-" & ParsePrimary().Sql & ")")
                Else
                    r = ParsePrimary()
                End If
                l = New JExpr("JETPOW(" & l.Sql & ", " & r.Sql & ")", "N"c)
            End While
            Return l
        End Function

        Private Function ParsePrimary() As JExpr
            Dim t = Peek()
            Select Case t.Kind
                Case TK.Num
                    Advance()
                    Return New JExpr(t.Text, "N"c) With {.NumLit = t.Text}
                Case TK.Str
                    Advance()
                    Return New JExpr(SqlStr(t.Text), "S"c) With {.StrLit = t.Text}
                Case TK.DateLit
                    Advance()
                    Dim d As DateTime
                    If Not JetFn.TryParseDate(t.Text.Trim(), True, d) Then Throw New InvalidOperationException("Syntax error in date in query expression '#" & t.Text & "#'.")
                    Return New JExpr(SqlStr(JetFn.Canon(d)), "D"c)
                Case TK.Op
                    If t.Text = "(" Then
                        Advance()
                        If IsKw(Peek(), "SELECT") Then
                            Dim s = WalkSeq(False)
                            Expect(")")
                            Return New JExpr("(" & s & ")")
                        End If
                        Dim e = ParseExpr()
                        If IsOp(Peek(), ",") Then
                            Dim items As New List(Of String) From {e.Sql}
                            While IsOp(Peek(), ",")
                                Advance()
                                items.Add(ParseExpr().Sql)
                            End While
                            Expect(")")
                            Return New JExpr("(" & String.Join(", ", items) & ")")
                        End If
                        Expect(")")
                        Return New JExpr("(" & e.Sql & ")", e.Kind) With {.StrLit = e.StrLit, .NumLit = e.NumLit}
                    End If
                    If t.Text = "*" Then
                        Advance()
                        Return New JExpr("*") With {.IsStar = True}
                    End If
                Case TK.Ident
                    If Not t.Bracketed Then
                        If Reserved.Contains(t.Text) AndAlso Not ((IsKw(t, "LEFT") OrElse IsKw(t, "RIGHT")) AndAlso IsOp(Peek(1), "(")) Then
                            Throw New InvalidOperationException("Syntax error (missing operator) in query expression near '" & t.Text & "'.")
                        End If
                        Dim up = t.Text.ToUpperInvariant()
                        Select Case up
                            Case "TRUE"
                                Advance()
                                ' True is 1 here throughout: this literal, CBool, IsNumeric,
                                ' IsDate and the results of comparisons. Jet's True is -1, so
                                ' arithmetic on truth values, such as Sum over a Yes/No column,
                                ' comes out with the opposite sign here.
                                Return New JExpr("1", "B"c)
                            Case "FALSE"
                                Advance()
                                Return New JExpr("0", "B"c)
                            Case "NULL"
                                Advance()
                                Return New JExpr("NULL")
                            Case "EXISTS"
                                Advance()
                                Expect("(")
                                Dim s = WalkSeq(False)
                                Expect(")")
                                Return New JExpr("EXISTS (" & s & ")", "B"c)
                        End Select
                        If IsOp(Peek(1), "(") Then Return ParseCall()
                    End If
                    ' A column: name, table.name, table.*
                    Advance()
                    Dim parts As New List(Of String) From {t.Text}
                    While IsOp(Peek(), ".")
                        Advance()
                        If IsOp(Peek(), "*") Then
                            Advance()
                            Return New JExpr(String.Join(".", parts.ConvertAll(AddressOf Q)) & ".*") With {.IsStar = True}
                        End If
                        parts.Add(Advance().Text)
                    End While
                    Return New JExpr(String.Join(".", parts.ConvertAll(AddressOf Q)), _schema.KindOf(parts)) With {.IsColumn = True}
            End Select
            Throw New InvalidOperationException("Syntax error (missing operator) in query expression near '" & t.Text & "'.")
        End Function

        ''' <summary>A function call; Jet's functions go to their SQLite equivalent or to a registered JET... function.</summary>
        Private Function ParseCall() As JExpr
            Dim name = Advance().Text
            Expect("(")
            Dim args As New List(Of JExpr)
            If Not IsOp(Peek(), ")") Then
                Do
                    args.Add(ParseExpr())
                    If Not IsOp(Peek(), ",") Then Exit Do
                    Advance()
                Loop
            End If
            Expect(")")
            Dim a = String.Join(", ", args.ConvertAll(Function(x) x.Sql))
            Dim up = name.ToUpperInvariant().TrimEnd("$"c)
            Select Case up
                Case "IIF"
                    Dim k = "?"c
                    If args.Count = 3 Then
                        k = If(args(1).Sql = "NULL", args(2).Kind, args(1).Kind)
                        If args(2).Sql <> "NULL" AndAlso args(2).Kind <> k Then k = "?"c
                    End If
                    Return New JExpr("iif(" & a & ")", k)
                Case "ISNULL"
                    If args.Count <> 1 Then Throw New InvalidOperationException("Wrong number of arguments used with function in query expression 'IsNull'.")
                    Return New JExpr("(" & a & " IS NULL)", "B"c)
                Case "COUNT"
                    Return New JExpr("count(" & a & ")", "N"c)
                Case "SUM", "AVG"
                    Return New JExpr(up.ToLowerInvariant() & "(" & a & ")", "N"c)
                Case "MAX", "MIN"
                    Return New JExpr(up.ToLowerInvariant() & "(" & a & ")", If(args.Count = 1, args(0).Kind, "?"c))
                Case "ABS"
                    Return New JExpr("abs(" & a & ")", "N"c)
                Case "TRIM", "LTRIM", "RTRIM"
                    Return New JExpr(up.ToLowerInvariant() & "(" & a & ")", "S"c)
                Case "LEFT", "RIGHT", "MID", "UCASE", "LCASE", "FORMAT", "STR", "CSTR", "SPACE", "CHR", "STRING"
                    Return New JExpr("JET" & up & "(" & a & ")", "S"c)
                Case "LEN", "FIX", "INT", "VAL", "CLNG", "CINT", "CDBL", "CSNG", "CCUR", "CBYTE", "INSTR", "SGN", "SQR", "ROUND",
                     "DATEDIFF", "YEAR", "MONTH", "DAY", "HOUR", "MINUTE", "SECOND", "WEEKDAY", "ASC"
                    Return New JExpr("JET" & up & "(" & a & ")", "N"c)
                Case "ISNUMERIC", "ISDATE", "CBOOL"
                    Return New JExpr("JET" & up & "(" & a & ")", "B"c)
                Case "NOW", "DATE", "CDATE", "DATEVALUE", "DATEADD", "DATESERIAL"
                    Return New JExpr("JET" & up & "(" & a & ")", "D"c)
            End Select
            Return New JExpr(name & "(" & a & ")")
        End Function
    End Class

    ''' <summary>Jet's functions and operators that SQLite lacks, registered as SQLite functions (one class per name).</summary>
    Friend MustInherit Class JetFn
        Inherits SqliteFunction

        Private Shared _registered As Boolean
        Private Shared ReadOnly LikeCache As New Dictionary(Of String, Regex)
        Private Shared ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture

        Friend Shared Sub RegisterAll()
            SyncLock LikeCache
                If _registered Then Return
                For Each t In GetType(JetFn).Assembly.GetTypes()
                    If t.IsSubclassOf(GetType(JetFn)) AndAlso Not t.IsAbstract Then SqliteFunction.RegisterFunction(t)
                Next
                SqliteFunction.RegisterFunction(GetType(JetTextCollation))
                _registered = True
            End SyncLock
        End Sub

        Private _name As String

        Public Overrides Function Invoke(args() As Object) As Object
            If _name Is Nothing Then _name = DirectCast(Attribute.GetCustomAttribute(Me.GetType(), GetType(SqliteFunctionAttribute)), SqliteFunctionAttribute).Name
            Return Calc(_name, args)
        End Function

        Private Shared Function IsNull(v As Object) As Boolean
            Return v Is Nothing OrElse TypeOf v Is DBNull
        End Function

        ''' <summary>A value as Jet turns it into text.</summary>
        Private Shared Function Txt(v As Object) As String
            If TypeOf v Is Double Then Return CStr(CDbl(v))
            Return Convert.ToString(v, Inv)
        End Function

        Private Shared Function Num(v As Object) As Double
            If TypeOf v Is String Then Return CDbl(CStr(v))
            Return Convert.ToDouble(v, Inv)
        End Function

        ''' <summary>A stored or given value as a date (text in any of Jet's forms, or a serial number).</summary>
        Private Shared Function Dt(v As Object) As DateTime
            If TypeOf v Is String Then
                Dim d As DateTime
                If TryParseDate(CStr(v), False, d) Then Return d
                Throw New InvalidCastException("Data type mismatch in criteria expression.")
            End If
            Return DateTime.FromOADate(Convert.ToDouble(v, Inv))
        End Function

        ''' <summary>The text a date is stored and compared as: 'yyyy-MM-dd', with ' HH:mm:ss' when it has a time.</summary>
        Friend Shared Function Canon(d As DateTime) As String
            If d.TimeOfDay = TimeSpan.Zero Then Return d.ToString("yyyy-MM-dd", Inv)
            Return d.ToString("yyyy-MM-dd HH:mm:ss", Inv)
        End Function

        Private Shared ReadOnly YmdRx As New Regex("^(\d{1,4})[/-](\d{1,2})[/-](\d{1,2})(?:[ T]+(\d{1,2}):(\d{1,2})(?::(\d{1,2}))?)?$")
        Private Shared ReadOnly MdyRx As New Regex("^(\d{1,2})[/-](\d{1,2})[/-](\d{1,4})(?:[ T]+(\d{1,2}):(\d{1,2})(?::(\d{1,2}))?)?$")

        ''' <summary>
        ''' Text to a date: y/m/d first (also the stored form yyyy-MM-dd HH:mm:ss); #literals# then the US order m/d/y, as
        ''' Jet reads them. A two-digit year is 2000-2029 or 1930-1999.
        ''' </summary>
        Friend Shared Function TryParseDate(s As String, literal As Boolean, ByRef d As DateTime) As Boolean
            s = s.Trim()
            Dim y, mo, dd As Integer
            Dim m = YmdRx.Match(s)
            If m.Success AndAlso m.Groups(1).Length <> 3 Then
                y = CInt(m.Groups(1).Value)
                mo = CInt(m.Groups(2).Value)
                dd = CInt(m.Groups(3).Value)
                If m.Groups(1).Length <= 2 Then y += If(y < 30, 2000, 1900)
            ElseIf literal AndAlso MdyRx.IsMatch(s) Then
                m = MdyRx.Match(s)
                mo = CInt(m.Groups(1).Value)
                dd = CInt(m.Groups(2).Value)
                y = CInt(m.Groups(3).Value)
                If m.Groups(3).Length <= 2 Then y += If(y < 30, 2000, 1900)
            Else
                Return DateTime.TryParse(s, If(literal, Inv, New CultureInfo("ja-JP")), DateTimeStyles.None, d)
            End If
            Dim h = 0, mi = 0, se = 0
            If m.Groups(4).Success Then
                h = CInt(m.Groups(4).Value)
                mi = CInt(m.Groups(5).Value)
                If m.Groups(6).Success Then se = CInt(m.Groups(6).Value)
            End If
            If y < 1 OrElse mo < 1 OrElse mo > 12 OrElse dd < 1 OrElse dd > DateTime.DaysInMonth(y, mo) OrElse h > 23 OrElse mi > 59 OrElse se > 59 Then Return False
            d = New DateTime(y, mo, dd, h, mi, se)
            Return True
        End Function

        ''' <summary>Text as Jet compares it: compatibility forms (half-width kana, full-width letters) folded, hiragana as katakana, upper case.</summary>
        Friend Shared Function Fold(s As String) As String
            If s Is Nothing Then Return ""
            Dim cs = s.Normalize(NormalizationForm.FormKC).ToCharArray()
            For i = 0 To cs.Length - 1
                If cs(i) >= ChrW(&H3041) AndAlso cs(i) <= ChrW(&H3096) Then cs(i) = ChrW(AscW(cs(i)) + &H60)
            Next
            Return New String(cs).ToUpperInvariant()
        End Function

        Private Shared ReadOnly CanonRx As New Regex("^\d{4}-\d{2}-\d{2}( \d{2}:\d{2}:\d{2})?$")

        ''' <summary>A value in the form dates are stored in.</summary>
        Private Shared Function LooksDate(v As Object) As Boolean
            Return TypeOf v Is String AndAlso CanonRx.IsMatch(CStr(v))
        End Function

        ''' <summary>VBA's date format letters as .NET's (m after h is minutes, n is minutes, otherwise m is month).</summary>
        Private Shared Function DateFormat(f As String) As String
            Dim sb As New StringBuilder
            Dim afterH = False
            Dim i = 0
            While i < f.Length
                Dim c = Char.ToLowerInvariant(f(i))
                Dim j = i
                While j < f.Length AndAlso Char.ToLowerInvariant(f(j)) = c
                    j += 1
                End While
                Dim run = j - i
                Select Case c
                    Case "m"c
                        sb.Append(New String(If(afterH AndAlso run <= 2, "m"c, "M"c), run))
                        afterH = False
                    Case "n"c
                        sb.Append(New String("m"c, run))
                    Case "h"c
                        sb.Append(New String("H"c, run))
                        afterH = True
                    Case "y"c, "d"c, "s"c
                        sb.Append(New String(c, run))
                    Case Else
                        sb.Append(f.Substring(i, run))
                End Select
                i = j
            End While
            Return sb.ToString()
        End Function

        ''' <summary>Jet's LIKE pattern (as the OLE DB provider reads it: % _ [list] [!list]) as a regular expression.</summary>
        Private Shared Function LikeRegex(p As String) As Regex
            SyncLock LikeCache
                Dim re As Regex = Nothing
                If LikeCache.TryGetValue(p, re) Then Return re
                Dim sb As New StringBuilder("^")
                Dim i = 0
                While i < p.Length
                    Dim c = p(i)
                    If c = "%"c Then
                        sb.Append(".*")
                    ElseIf c = "_"c Then
                        sb.Append(".")
                    ElseIf c = "["c AndAlso p.IndexOf("]"c, i + 1) > i Then
                        Dim j = p.IndexOf("]"c, i + 1)
                        Dim body = p.Substring(i + 1, j - i - 1)
                        Dim neg = body.StartsWith("!")
                        If neg Then body = body.Substring(1)
                        sb.Append("[").Append(If(neg, "^", ""))
                        For Each ch In body
                            If ch = "\"c OrElse ch = "["c OrElse ch = "]"c OrElse ch = "^"c Then sb.Append("\"c)
                            sb.Append(ch)
                        Next
                        sb.Append("]")
                        If body = "" Then sb.Length -= If(neg, 3, 2)   ' [] matches nothing
                        i = j
                    Else
                        sb.Append(Regex.Escape(c.ToString()))
                    End If
                    i += 1
                End While
                sb.Append("$")
                re = New Regex(sb.ToString(), RegexOptions.IgnoreCase Or RegexOptions.Singleline Or RegexOptions.CultureInvariant)
                LikeCache(p) = re
                Return re
            End SyncLock
        End Function

        Private Shared Function Interval(v As Object) As Microsoft.VisualBasic.DateInterval
            Select Case Txt(v).ToLowerInvariant()
                Case "yyyy" : Return Microsoft.VisualBasic.DateInterval.Year
                Case "q" : Return Microsoft.VisualBasic.DateInterval.Quarter
                Case "m" : Return Microsoft.VisualBasic.DateInterval.Month
                Case "y" : Return Microsoft.VisualBasic.DateInterval.DayOfYear
                Case "d" : Return Microsoft.VisualBasic.DateInterval.Day
                Case "w" : Return Microsoft.VisualBasic.DateInterval.Weekday
                Case "ww" : Return Microsoft.VisualBasic.DateInterval.WeekOfYear
                Case "h" : Return Microsoft.VisualBasic.DateInterval.Hour
                Case "n" : Return Microsoft.VisualBasic.DateInterval.Minute
                Case "s" : Return Microsoft.VisualBasic.DateInterval.Second
            End Select
            Throw New ArgumentException("Invalid procedure call.")
        End Function

        Private Shared Function Calc(name As String, a() As Object) As Object
            Dim n = a.Length
            Select Case name
                Case "JETLIKE"
                    If IsNull(a(0)) OrElse IsNull(a(1)) Then Return DBNull.Value
                    Return If(LikeRegex(Fold(Txt(a(1)))).IsMatch(Fold(Txt(a(0)))), 1L, 0L)
                Case "JETCAT"
                    If IsNull(a(0)) AndAlso IsNull(a(1)) Then Return DBNull.Value
                    Return If(IsNull(a(0)), "", Txt(a(0))) & If(IsNull(a(1)), "", Txt(a(1)))
                Case "JETNOW"
                    Dim t = DateTime.Now
                    Return Canon(t.AddTicks(-(t.Ticks Mod TimeSpan.TicksPerSecond)))
                Case "JETDATE"
                    Return Canon(DateTime.Today)
                ' IsNumeric gives 1 for any non-text value, a Date/Time included, since dates
                ' arrive as text only when stored in that form and numbers pass as numeric.
                Case "JETISNUMERIC"
                    If IsNull(a(0)) Then Return 0L
                    If TypeOf a(0) Is String Then Return If(Microsoft.VisualBasic.IsNumeric(CStr(a(0))), 1L, 0L)
                    Return 1L
                Case "JETISDATE"
                    If IsNull(a(0)) Then Return 0L
                    Dim d As DateTime
                    Return If(TypeOf a(0) Is String AndAlso TryParseDate(CStr(a(0)), False, d), 1L, 0L)
            End Select
            ' The rest give Null for a Null first argument.
            If n > 0 AndAlso IsNull(a(0)) AndAlso name <> "JETINSTR" Then Return DBNull.Value
            Select Case name
                Case "JETD"
                    If TypeOf a(0) Is String Then
                        Dim d As DateTime
                        If TryParseDate(CStr(a(0)), False, d) Then Return Canon(d)
                        Return a(0)
                    End If
                    Return Canon(Dt(a(0)))
                Case "JETPOW"
                    If IsNull(a(1)) Then Return DBNull.Value
                    Return Math.Pow(Num(a(0)), Num(a(1)))
                Case "JETMOD", "JETIDIV"
                    If IsNull(a(1)) Then Return DBNull.Value
                    Dim x = CLng(Math.Round(Num(a(0)))), y = CLng(Math.Round(Num(a(1))))
                    If y = 0 Then Throw New DivideByZeroException("Division by zero.")
                    Return If(name = "JETMOD", x Mod y, x \ y)
                Case "JETDATEOP"
                    ' + or - with a Date/Time on one side: date + days, date - days, date - date (in days).
                    If IsNull(a(1)) OrElse IsNull(a(2)) Then Return DBNull.Value
                    Dim minus = Txt(a(0)) = "-"
                    If minus AndAlso LooksDate(a(1)) AndAlso LooksDate(a(2)) Then Return Dt(a(1)).ToOADate() - Dt(a(2)).ToOADate()
                    If LooksDate(a(1)) Then Return Canon(Dt(a(1)).AddDays(If(minus, -Num(a(2)), Num(a(2)))))
                    If LooksDate(a(2)) AndAlso Not minus Then Return Canon(Dt(a(2)).AddDays(Num(a(1))))
                    Return If(minus, Num(a(1)) - Num(a(2)), Num(a(1)) + Num(a(2)))
                Case "JETLEFT"
                    Return Microsoft.VisualBasic.Left(Txt(a(0)), CInt(Num(a(1))))
                Case "JETRIGHT"
                    Return Microsoft.VisualBasic.Right(Txt(a(0)), CInt(Num(a(1))))
                Case "JETMID"
                    If n = 2 Then Return Microsoft.VisualBasic.Mid(Txt(a(0)), CInt(Num(a(1))))
                    Return Microsoft.VisualBasic.Mid(Txt(a(0)), CInt(Num(a(1))), CInt(Num(a(2))))
                Case "JETLEN"
                    Return CLng(Txt(a(0)).Length)
                Case "JETUCASE"
                    Return Txt(a(0)).ToUpper()
                Case "JETLCASE"
                    Return Txt(a(0)).ToLower()
                Case "JETFIX", "JETINT"
                    If TypeOf a(0) Is Long Then Return a(0)
                    Dim x = Num(a(0))
                    Return If(name = "JETFIX", Math.Truncate(x), Math.Floor(x))
                Case "JETSGN"
                    Return CLng(Math.Sign(Num(a(0))))
                Case "JETSQR"
                    Return Math.Sqrt(Num(a(0)))
                Case "JETROUND"
                    Return Math.Round(Num(a(0)), If(n > 1, CInt(Num(a(1))), 0), MidpointRounding.ToEven)
                Case "JETVAL"
                    Return Microsoft.VisualBasic.Val(Txt(a(0)))
                Case "JETCLNG", "JETCINT", "JETCBYTE"
                    ' The value is rounded but never range-checked, and it is returned as a 64-bit
                    ' integer. For example, CInt(40000) and CByte(300) give 40000 and 300, where
                    ' Jet raises an overflow.
                    Return CLng(Math.Round(Num(a(0)), MidpointRounding.ToEven))
                Case "JETCDBL", "JETCSNG", "JETCCUR"
                    ' CCur is not rounded to four decimal places and CSng keeps double precision,
                    ' unlike Jet's CCur and CSng.
                    Return Num(a(0))
                Case "JETCBOOL"
                    Return If(Num(a(0)) <> 0, 1L, 0L)
                Case "JETCSTR"
                    Return Txt(a(0))
                Case "JETSTR"
                    Return Microsoft.VisualBasic.Str(Num(a(0)))
                Case "JETCDATE", "JETDATEVALUE"
                    Dim d = Dt(a(0))
                    Return Canon(If(name = "JETDATEVALUE", d.Date, d))
                Case "JETYEAR" : Return CLng(Dt(a(0)).Year)
                Case "JETMONTH" : Return CLng(Dt(a(0)).Month)
                Case "JETDAY" : Return CLng(Dt(a(0)).Day)
                Case "JETHOUR" : Return CLng(Dt(a(0)).Hour)
                Case "JETMINUTE" : Return CLng(Dt(a(0)).Minute)
                Case "JETSECOND" : Return CLng(Dt(a(0)).Second)
                ' Weekday is registered with exactly one argument, so Weekday(d, firstdayofweek)
                ' fails in SQLite. Jet accepts the optional first day of the week. With one
                ' argument, Sunday is 1, as in Jet.
                Case "JETWEEKDAY" : Return CLng(Dt(a(0)).DayOfWeek) + 1
                Case "JETDATEADD"
                    If IsNull(a(1)) OrElse IsNull(a(2)) Then Return DBNull.Value
                    Return Canon(Microsoft.VisualBasic.DateAdd(Interval(a(0)), Num(a(1)), Dt(a(2))))
                Case "JETDATEDIFF"
                    If IsNull(a(1)) OrElse IsNull(a(2)) Then Return DBNull.Value
                    ' Any firstdayofweek or firstweekofyear arguments after the second date are
                    ' ignored. Jet's DateDiff uses them for the "w" and "ww" intervals.
                    Return Microsoft.VisualBasic.DateDiff(Interval(a(0)), Dt(a(1)), Dt(a(2)))
                Case "JETDATESERIAL"
                    Return Canon(Microsoft.VisualBasic.DateSerial(CInt(Num(a(0))), CInt(Num(a(1))), CInt(Num(a(2)))))
                Case "JETINSTR"
                    ' InStr([start,] text, find): text comparison, as in Jet's queries.
                    Dim st = 1, i0 = 0
                    If n >= 3 Then
                        If IsNull(a(0)) Then Return DBNull.Value
                        st = CInt(Num(a(0)))
                        i0 = 1
                    End If
                    If IsNull(a(i0)) OrElse IsNull(a(i0 + 1)) Then Return DBNull.Value
                    ' With four arguments, the fourth (Jet's compare setting) is ignored and the
                    ' comparison is always by text.
                    Return CLng(Microsoft.VisualBasic.InStr(st, Txt(a(i0)), Txt(a(i0 + 1)), Microsoft.VisualBasic.CompareMethod.Text))
                Case "JETFORMAT"
                    Dim v = a(0)
                    Dim d As DateTime
                    Dim f = If(n > 1 AndAlso Not IsNull(a(1)), Txt(a(1)), "")
                    If LooksDate(v) AndAlso TryParseDate(CStr(v), False, d) Then
                        ' The format is mapped letter by letter, so a named format such as "Short
                        ' Date" is not recognised for dates and is turned into format letters.
                        ' Jet's Format knows the named formats.
                        Return If(f = "", CStr(d), d.ToString(DateFormat(f), New CultureInfo("ja-JP")))
                    End If
                    Return Microsoft.VisualBasic.Format(v, f)
                Case "JETSPACE"
                    Return New String(" "c, CInt(Num(a(0))))
                Case "JETSTRING"
                    ' The second argument is always taken as text and its first character is
                    ' repeated. For example, String(3, 65) gives "666", whereas Jet reads a number
                    ' there as a character code and gives "AAA".
                    Return New String(Txt(a(1))(0), CInt(Num(a(0))))
                Case "JETCHR"
                    Return Microsoft.VisualBasic.Chr(CInt(Num(a(0)))).ToString()
                Case "JETASC"
                    Return CLng(Microsoft.VisualBasic.Asc(Txt(a(0))))
            End Select
            Throw New InvalidOperationException("Undefined function '" & name & "' in expression.")
        End Function
    End Class

    ''' <summary>
    ''' Jet's text comparison (Japanese sort order): without regard to case, width (ｱ, ア; Ａ, A) or kana (あ, ア).
    ''' Used for =, <>, <, > on text and ORDER BY on text; LIKE folds the same way.
    ''' </summary>
    <SqliteFunction(Name:="JETTEXT", FuncType:=FunctionType.Collation)>
    Friend Class JetTextCollation
        Inherits SqliteFunction
        Public Overrides Function Compare(param1 As String, param2 As String) As Integer
            Return String.CompareOrdinal(JetFn.Fold(param1), JetFn.Fold(param2))
        End Function
    End Class

    <SqliteFunction(Name:="JETLIKE", Arguments:=2, FuncType:=FunctionType.Scalar)> Friend Class JetFnLike : Inherits JetFn : End Class
    <SqliteFunction(Name:="JETCAT", Arguments:=2, FuncType:=FunctionType.Scalar)> Friend Class JetFnCat : Inherits JetFn : End Class
    <SqliteFunction(Name:="JETD", Arguments:=1, FuncType:=FunctionType.Scalar)> Friend Class JetFnD : Inherits JetFn : End Class
    <SqliteFunction(Name:="JETPOW", Arguments:=2, FuncType:=FunctionType.Scalar)> Friend Class JetFnPow : Inherits JetFn : End Class
    <SqliteFunction(Name:="JETMOD", Arguments:=2, FuncType:=FunctionType.Scalar)> Friend Class JetFnMod : Inherits JetFn : End Class
    <SqliteFunction(Name:="JETIDIV", Arguments:=2, FuncType:=FunctionType.Scalar)> Friend Class JetFnIDiv : Inherits JetFn : End Class
    <SqliteFunction(Name:="JETDATEOP", Arguments:=3, FuncType:=FunctionType.Scalar)> Friend Class JetFnDateOp : Inherits JetFn : End Class
    <SqliteFunction(Name:="JETNOW", Arguments:=0, FuncType:=FunctionType.Scalar)> Friend Class JetFnNow : Inherits JetFn : End Class
    <SqliteFunction(Name:="JETDATE", Arguments:=0, FuncType:=FunctionType.Scalar)> Friend Class JetFnDate : Inherits JetFn : End Class
    <SqliteFunction(Name:="JETISNUMERIC", Arguments:=1, FuncType:=FunctionType.Scalar)> Friend Class JetFnIsNumeric : Inherits JetFn : End Class
    <SqliteFunction(Name:="JETISDATE", Arguments:=1, FuncType:=FunctionType.Scalar)> Friend Class JetFnIsDate : Inherits JetFn : End Class
    <SqliteFunction(Name:="JETLEFT", Arguments:=2, FuncType:=FunctionType.Scalar)> Friend Class JetFnLeft : Inherits JetFn : End Class
    <SqliteFunction(Name:="JETRIGHT", Arguments:=2, FuncType:=FunctionType.Scalar)> Friend Class JetFnRight : Inherits JetFn : End Class
    <SqliteFunction(Name:="JETMID", Arguments:=-1, FuncType:=FunctionType.Scalar)> Friend Class JetFnMid : Inherits JetFn : End Class
    <SqliteFunction(Name:="JETLEN", Arguments:=1, FuncType:=FunctionType.Scalar)> Friend Class JetFnLen : Inherits JetFn : End Class
    <SqliteFunction(Name:="JETUCASE", Arguments:=1, FuncType:=FunctionType.Scalar)> Friend Class JetFnUCase : Inherits JetFn : End Class
    <SqliteFunction(Name:="JETLCASE", Arguments:=1, FuncType:=FunctionType.Scalar)> Friend Class JetFnLCase : Inherits JetFn : End Class
    <SqliteFunction(Name:="JETFIX", Arguments:=1, FuncType:=FunctionType.Scalar)> Friend Class JetFnFix : Inherits JetFn : End Class
    <SqliteFunction(Name:="JETINT", Arguments:=1, FuncType:=FunctionType.Scalar)> Friend Class JetFnInt : Inherits JetFn : End Class
    <SqliteFunction(Name:="JETSGN", Arguments:=1, FuncType:=FunctionType.Scalar)> Friend Class JetFnSgn : Inherits JetFn : End Class
    <SqliteFunction(Name:="JETSQR", Arguments:=1, FuncType:=FunctionType.Scalar)> Friend Class JetFnSqr : Inherits JetFn : End Class
    <SqliteFunction(Name:="JETROUND", Arguments:=-1, FuncType:=FunctionType.Scalar)> Friend Class JetFnRound : Inherits JetFn : End Class
    <SqliteFunction(Name:="JETVAL", Arguments:=1, FuncType:=FunctionType.Scalar)> Friend Class JetFnVal : Inherits JetFn : End Class
    <SqliteFunction(Name:="JETCLNG", Arguments:=1, FuncType:=FunctionType.Scalar)> Friend Class JetFnCLng : Inherits JetFn : End Class
    <SqliteFunction(Name:="JETCINT", Arguments:=1, FuncType:=FunctionType.Scalar)> Friend Class JetFnCInt : Inherits JetFn : End Class
    <SqliteFunction(Name:="JETCBYTE", Arguments:=1, FuncType:=FunctionType.Scalar)> Friend Class JetFnCByte : Inherits JetFn : End Class
    <SqliteFunction(Name:="JETCDBL", Arguments:=1, FuncType:=FunctionType.Scalar)> Friend Class JetFnCDbl : Inherits JetFn : End Class
    <SqliteFunction(Name:="JETCSNG", Arguments:=1, FuncType:=FunctionType.Scalar)> Friend Class JetFnCSng : Inherits JetFn : End Class
    <SqliteFunction(Name:="JETCCUR", Arguments:=1, FuncType:=FunctionType.Scalar)> Friend Class JetFnCCur : Inherits JetFn : End Class
    <SqliteFunction(Name:="JETCBOOL", Arguments:=1, FuncType:=FunctionType.Scalar)> Friend Class JetFnCBool : Inherits JetFn : End Class
    <SqliteFunction(Name:="JETCSTR", Arguments:=1, FuncType:=FunctionType.Scalar)> Friend Class JetFnCStr : Inherits JetFn : End Class
    <SqliteFunction(Name:="JETSTR", Arguments:=1, FuncType:=FunctionType.Scalar)> Friend Class JetFnStr : Inherits JetFn : End Class
    <SqliteFunction(Name:="JETCDATE", Arguments:=1, FuncType:=FunctionType.Scalar)> Friend Class JetFnCDate : Inherits JetFn : End Class
    <SqliteFunction(Name:="JETDATEVALUE", Arguments:=1, FuncType:=FunctionType.Scalar)> Friend Class JetFnDateValue : Inherits JetFn : End Class
    <SqliteFunction(Name:="JETYEAR", Arguments:=1, FuncType:=FunctionType.Scalar)> Friend Class JetFnYear : Inherits JetFn : End Class
    <SqliteFunction(Name:="JETMONTH", Arguments:=1, FuncType:=FunctionType.Scalar)> Friend Class JetFnMonth : Inherits JetFn : End Class
    <SqliteFunction(Name:="JETDAY", Arguments:=1, FuncType:=FunctionType.Scalar)> Friend Class JetFnDay : Inherits JetFn : End Class
    <SqliteFunction(Name:="JETHOUR", Arguments:=1, FuncType:=FunctionType.Scalar)> Friend Class JetFnHour : Inherits JetFn : End Class
    <SqliteFunction(Name:="JETMINUTE", Arguments:=1, FuncType:=FunctionType.Scalar)> Friend Class JetFnMinute : Inherits JetFn : End Class
    <SqliteFunction(Name:="JETSECOND", Arguments:=1, FuncType:=FunctionType.Scalar)> Friend Class JetFnSecond : Inherits JetFn : End Class
    <SqliteFunction(Name:="JETWEEKDAY", Arguments:=1, FuncType:=FunctionType.Scalar)> Friend Class JetFnWeekday : Inherits JetFn : End Class
    <SqliteFunction(Name:="JETDATEADD", Arguments:=3, FuncType:=FunctionType.Scalar)> Friend Class JetFnDateAdd : Inherits JetFn : End Class
    <SqliteFunction(Name:="JETDATEDIFF", Arguments:=-1, FuncType:=FunctionType.Scalar)> Friend Class JetFnDateDiff : Inherits JetFn : End Class
    <SqliteFunction(Name:="JETDATESERIAL", Arguments:=3, FuncType:=FunctionType.Scalar)> Friend Class JetFnDateSerial : Inherits JetFn : End Class
    <SqliteFunction(Name:="JETINSTR", Arguments:=-1, FuncType:=FunctionType.Scalar)> Friend Class JetFnInStr : Inherits JetFn : End Class
    <SqliteFunction(Name:="JETFORMAT", Arguments:=-1, FuncType:=FunctionType.Scalar)> Friend Class JetFnFormat : Inherits JetFn : End Class
    <SqliteFunction(Name:="JETSPACE", Arguments:=1, FuncType:=FunctionType.Scalar)> Friend Class JetFnSpace : Inherits JetFn : End Class
    <SqliteFunction(Name:="JETSTRING", Arguments:=2, FuncType:=FunctionType.Scalar)> Friend Class JetFnString : Inherits JetFn : End Class
    <SqliteFunction(Name:="JETCHR", Arguments:=1, FuncType:=FunctionType.Scalar)> Friend Class JetFnChr : Inherits JetFn : End Class
    <SqliteFunction(Name:="JETASC", Arguments:=1, FuncType:=FunctionType.Scalar)> Friend Class JetFnAsc : Inherits JetFn : End Class

End Namespace
