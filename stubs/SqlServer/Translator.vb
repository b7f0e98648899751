' Stand-in for SQL Server, which cannot be had on these machines.
' Turns the T-SQL that the site and its schema script send into SQLite SQL. It translates only
' what those callers use and SQLite lacks: [schema].[table] names, [quoted] names, N'' literals,
' IDENTITY columns, bit columns written and compared as 'True'/'False', TOP n, ISNULL/LEN/GETDATE,
' SCOPE_IDENTITY/@@IDENTITY, numbers glued to keywords ("5WHERE"), statements without semicolons.
Imports System.Globalization
Imports System.Text

Namespace SqlServer

    Friend Enum TokKind
        Str       ' string literal (Text is the unescaped content)
        Ident     ' name; Quoted when it was written [x] or "x"
        Word      ' bare word: keyword or name
        Number
        Var       ' @name or @@name
        Punct
        Raw       ' emitted as is
    End Enum

    Friend Class Tok
        Public Kind As TokKind
        Public Text As String
        Public Quoted As Boolean

        Public Sub New(kind As TokKind, text As String, Optional quoted As Boolean = False)
            Me.Kind = kind
            Me.Text = text
            Me.Quoted = quoted
        End Sub

        ''' <summary>True for a bare word equal (case-insensitively) to one of the given keywords.</summary>
        Public Function IsWord(ParamArray words As String()) As Boolean
            If Kind <> TokKind.Word Then Return False
            For Each w In words
                If String.Equals(Text, w, StringComparison.OrdinalIgnoreCase) Then Return True
            Next
            Return False
        End Function

        Public Function IsPunct(p As String) As Boolean
            Return Kind = TokKind.Punct AndAlso Text = p
        End Function

        Public ReadOnly Property IsName As Boolean
            Get
                Return Kind = TokKind.Ident OrElse Kind = TokKind.Word
            End Get
        End Property

        Public Function Render() As String
            Select Case Kind
                Case TokKind.Str
                    Return "'" & Text.Replace("'", "''") & "'"
                Case TokKind.Ident
                    Return """" & Text.Replace("""", """""") & """"
                Case Else
                    Return Text
            End Select
        End Function

        Public Overrides Function ToString() As String
            Return Render()
        End Function
    End Class

    ''' <summary>What a translated statement is.</summary>
    Friend Enum StmtKind
        Query        ' runs on SQLite
        NoOp         ' CREATE SCHEMA, SET ..., USE, PRINT: answered with DONE only
        NoCountOn
        NoCountOff
    End Enum

    Friend Class Statement
        Public Kind As StmtKind = StmtKind.Query
        Public Verb As String = ""            ' first keyword, upper case
        Public Sql As String = ""             ' SQLite text
        Public After As New List(Of String)() ' extra SQLite statements run after it (bit triggers)
        Public CreatedTable As String         ' CREATE TABLE: the table name
        Public CreatedTypes As List(Of KeyValuePair(Of String, String)) ' CREATE TABLE: column -> SQL Server type
        Public IsDdl As Boolean
        Public DroppedTable As String
    End Class

    Friend Module Translator

        '------------------------------------------------------------------ tokenizer

        Public Function Tokenize(sql As String) As List(Of Tok)
            Dim toks As New List(Of Tok)()
            Dim i As Integer = 0
            Dim n As Integer = sql.Length
            While i < n
                Dim c As Char = sql(i)
                If Char.IsWhiteSpace(c) Then
                    i += 1
                ElseIf c = "-"c AndAlso i + 1 < n AndAlso sql(i + 1) = "-"c Then
                    While i < n AndAlso sql(i) <> vbLf
                        i += 1
                    End While
                ElseIf c = "/"c AndAlso i + 1 < n AndAlso sql(i + 1) = "*"c Then
                    Dim depth As Integer = 0
                    Do
                        If i + 1 < n AndAlso sql(i) = "/"c AndAlso sql(i + 1) = "*"c Then
                            depth += 1 : i += 2
                        ElseIf i + 1 < n AndAlso sql(i) = "*"c AndAlso sql(i + 1) = "/"c Then
                            depth -= 1 : i += 2
                        Else
                            i += 1
                        End If
                    Loop While depth > 0 AndAlso i < n
                ElseIf (c = "N"c OrElse c = "n"c) AndAlso i + 1 < n AndAlso sql(i + 1) = "'"c Then
                    i += 1
                    toks.Add(New Tok(TokKind.Str, ReadQuoted(sql, i, "'"c, "'"c)))
                ElseIf c = "'"c Then
                    toks.Add(New Tok(TokKind.Str, ReadQuoted(sql, i, "'"c, "'"c)))
                ElseIf c = "["c Then
                    toks.Add(New Tok(TokKind.Ident, ReadQuoted(sql, i, "["c, "]"c), True))
                ElseIf c = """"c Then
                    toks.Add(New Tok(TokKind.Ident, ReadQuoted(sql, i, """"c, """"c), True))
                ElseIf c = "@"c Then
                    Dim start As Integer = i
                    i += 1
                    While i < n AndAlso (IsWordChar(sql(i)) OrElse sql(i) = "@"c)
                        i += 1
                    End While
                    toks.Add(New Tok(TokKind.Var, sql.Substring(start, i - start).ToLowerInvariant()))
                ElseIf c = "0"c AndAlso i + 1 < n AndAlso (sql(i + 1) = "x"c OrElse sql(i + 1) = "X"c) Then
                    Dim start As Integer = i + 2
                    i += 2
                    While i < n AndAlso Uri.IsHexDigit(sql(i))
                        i += 1
                    End While
                    Dim hex As String = sql.Substring(start, i - start)
                    If hex.Length Mod 2 = 1 Then hex = "0" & hex
                    toks.Add(New Tok(TokKind.Raw, "X'" & hex & "'"))
                ElseIf Char.IsDigit(c) OrElse (c = "."c AndAlso i + 1 < n AndAlso Char.IsDigit(sql(i + 1))) Then
                    Dim start As Integer = i
                    While i < n AndAlso Char.IsDigit(sql(i))
                        i += 1
                    End While
                    If i < n AndAlso sql(i) = "."c Then
                        i += 1
                        While i < n AndAlso Char.IsDigit(sql(i))
                            i += 1
                        End While
                    End If
                    If i + 1 < n AndAlso (sql(i) = "e"c OrElse sql(i) = "E"c) AndAlso
                       (Char.IsDigit(sql(i + 1)) OrElse ((sql(i + 1) = "+"c OrElse sql(i + 1) = "-"c) AndAlso i + 2 < n AndAlso Char.IsDigit(sql(i + 2)))) Then
                        i += 2
                        While i < n AndAlso Char.IsDigit(sql(i))
                            i += 1
                        End While
                    End If
                    ' T-SQL reads "5WHERE" as the number 5 and the keyword WHERE; the word
                    ' that follows becomes a token of its own.
                    toks.Add(New Tok(TokKind.Number, sql.Substring(start, i - start)))
                ElseIf IsWordChar(c) Then
                    Dim start As Integer = i
                    While i < n AndAlso IsWordChar(sql(i))
                        i += 1
                    End While
                    toks.Add(New Tok(TokKind.Word, sql.Substring(start, i - start)))
                Else
                    Dim two As String = If(i + 1 < n, sql.Substring(i, 2), "")
                    If two = "<>" OrElse two = "!=" OrElse two = "<=" OrElse two = ">=" OrElse two = "!<" OrElse two = "!>" OrElse two = "||" Then
                        toks.Add(New Tok(TokKind.Punct, If(two = "!<", ">=", If(two = "!>", "<=", two))))
                        i += 2
                    Else
                        toks.Add(New Tok(TokKind.Punct, c.ToString()))
                        i += 1
                    End If
                End If
            End While
            Return toks
        End Function

        Private Function IsWordChar(c As Char) As Boolean
            Return Char.IsLetterOrDigit(c) OrElse c = "_"c OrElse c = "#"c OrElse c = "$"c
        End Function

        ''' <summary>Reads a quoted run starting at the opening quote; a doubled closing quote is one character.</summary>
        Private Function ReadQuoted(sql As String, ByRef i As Integer, open As Char, close As Char) As String
            Dim sb As New StringBuilder()
            i += 1
            While i < sql.Length
                If sql(i) = close Then
                    If i + 1 < sql.Length AndAlso sql(i + 1) = close Then
                        sb.Append(close)
                        i += 2
                    Else
                        i += 1
                        Return sb.ToString()
                    End If
                Else
                    sb.Append(sql(i))
                    i += 1
                End If
            End While
            Throw New TSqlException(105, "Unclosed quotation mark after the character string '" & sb.ToString() & "'.")
        End Function

        Public Function Render(toks As IEnumerable(Of Tok)) As String
            Dim sb As New StringBuilder()
            For Each t In toks
                If sb.Length > 0 Then sb.Append(" "c)
                sb.Append(t.Render())
            Next
            Return sb.ToString()
        End Function

        '------------------------------------------------------------------ statement splitting

        Private ReadOnly StartWords As String() = {"INSERT", "DELETE", "UPDATE", "CREATE", "DROP", "ALTER", "TRUNCATE",
                                                   "DECLARE", "USE", "PRINT", "EXEC", "EXECUTE", "COMMIT", "ROLLBACK"}

        ''' <summary>Splits a batch into statements: at semicolons, and where T-SQL lets a new
        ''' statement start without one (the seed lines of the schema script, for example).</summary>
        Public Function SplitStatements(toks As List(Of Tok)) As List(Of List(Of Tok))
            Dim result As New List(Of List(Of Tok))()
            Dim cur As New List(Of Tok)()
            Dim depth As Integer = 0
            Dim sawSet As Boolean = False
            Dim sawValuesOrSelect As Boolean = False
            For Each t In toks
                If t.IsPunct("(") Then depth += 1
                If t.IsPunct(")") Then depth -= 1
                If depth = 0 AndAlso t.IsPunct(";") Then
                    If cur.Count > 0 Then result.Add(cur)
                    cur = New List(Of Tok)()
                    sawSet = False : sawValuesOrSelect = False
                    Continue For
                End If
                If depth = 0 AndAlso cur.Count > 0 AndAlso t.Kind = TokKind.Word Then
                    Dim first As Tok = cur(0)
                    Dim prev As Tok = cur(cur.Count - 1)
                    Dim boundary As Boolean = False
                    If t.IsWord(StartWords) Then
                        ' ON DELETE / ON UPDATE of a foreign key, and the trigger forms, stay inside.
                        ' (SET IDENTITY_INSERT t ON is followed by a new statement.)
                        Dim inDdl As Boolean = first.IsWord("CREATE", "ALTER")
                        boundary = Not (inDdl AndAlso prev.IsWord("ON", "FOR", "AFTER", "OF", "INSTEAD")) _
                                   AndAlso Not prev.IsWord("TRAN", "TRANSACTION", "BEGIN") _
                                   AndAlso Not (inDdl AndAlso t.IsWord("UPDATE", "DELETE", "INSERT"))
                        If t.IsWord("COMMIT", "ROLLBACK") Then boundary = True
                    ElseIf t.IsWord("SET") Then
                        boundary = Not (first.IsWord("UPDATE") AndAlso Not sawSet) AndAlso
                                   Not prev.IsWord("UPDATE", "DELETE") AndAlso Not first.IsWord("ALTER")
                    ElseIf t.IsWord("SELECT") Then
                        boundary = Not prev.IsWord("UNION", "ALL", "EXCEPT", "INTERSECT", "AS", "DISTINCT") AndAlso
                                   Not (first.IsWord("INSERT") AndAlso Not sawValuesOrSelect) AndAlso
                                   Not first.IsWord("CREATE", "WITH")
                    End If
                    If boundary Then
                        result.Add(cur)
                        cur = New List(Of Tok)()
                        sawSet = False : sawValuesOrSelect = False
                    End If
                End If
                If depth = 0 AndAlso t.IsWord("SET") Then sawSet = True
                If t.IsWord("VALUES", "SELECT") Then sawValuesOrSelect = True
                cur.Add(t)
            Next
            If cur.Count > 0 Then result.Add(cur)
            Return result
        End Function

        '------------------------------------------------------------------ translation

        Public Function TranslateStatement(src As List(Of Tok), cat As Catalog) As Statement
            Dim st As New Statement()
            Dim t As New List(Of Tok)(src)
            st.Verb = If(t.Count > 0 AndAlso t(0).Kind = TokKind.Word, t(0).Text.ToUpperInvariant(), "")

            ' Statements SQLite has no use for.
            If t(0).IsWord("SET") Then
                If t.Count >= 3 AndAlso t(1).IsWord("NOCOUNT") Then
                    st.Kind = If(t(2).IsWord("ON"), StmtKind.NoCountOn, StmtKind.NoCountOff)
                Else
                    ' Every other SET is dropped, so SET IDENTITY_INSERT changes nothing: SQLite
                    ' takes explicit values for the key column either way, whereas SQL Server
                    ' refuses them while IDENTITY_INSERT is OFF.
                    st.Kind = StmtKind.NoOp     ' SET IDENTITY_INSERT, SET ANSI_NULLS, ...
                End If
                Return st
            End If
            ' USE selects no database and PRINT returns no message, whereas SQL Server switches
            ' databases and sends PRINT's text as an informational message. GO is skipped only
            ' where it starts a statement, whereas SQL Server rejects GO, which only client tools
            ' understand.
            If t(0).IsWord("USE", "PRINT", "GO") OrElse (t.Count > 1 AndAlso t(0).IsWord("CREATE") AndAlso t(1).IsWord("SCHEMA")) Then
                If t.Count > 2 AndAlso t(1).IsWord("SCHEMA") AndAlso t(2).IsName Then cat.AddSchema(t(2).Text)
                st.Kind = StmtKind.NoOp
                Return st
            End If
            If t(0).IsWord("BEGIN") AndAlso t.Count > 1 AndAlso t(1).IsWord("TRAN", "TRANSACTION") Then
                ' A plain SQLite BEGIN fails inside a transaction that is already open, whereas
                ' SQL Server nests BEGIN TRAN and raises @@TRANCOUNT.
                st.Sql = "BEGIN" : Return st
            End If
            If t(0).IsWord("COMMIT", "ROLLBACK") Then
                st.Sql = t(0).Text.ToUpperInvariant() : Return st
            End If

            Dim isCreateTable As Boolean = t.Count > 2 AndAlso t(0).IsWord("CREATE") AndAlso t(1).IsWord("TABLE")
            Dim isDropTable As Boolean = t.Count > 2 AndAlso t(0).IsWord("DROP") AndAlso t(1).IsWord("TABLE")
            st.IsDdl = t(0).IsWord("CREATE", "DROP", "ALTER")

            ' [schema].[table] -> one name "schema.table".
            Dim i As Integer = 0
            While i + 2 < t.Count
                If t(i).IsName AndAlso t(i + 1).IsPunct(".") AndAlso t(i + 2).IsName Then
                    Dim combined As String = t(i).Text & "." & t(i + 2).Text
                    Dim target As Boolean = (isCreateTable OrElse isDropTable) AndAlso i = FirstNameIndex(t)
                    If target OrElse cat.IsTable(combined) OrElse cat.IsSchema(t(i).Text) Then
                        t.RemoveRange(i, 3)
                        t.Insert(i, New Tok(TokKind.Ident, combined, True))
                    End If
                End If
                i += 1
            End While

            ' Functions SQLite names otherwise.
            i = 0
            While i < t.Count
                Dim nextOpen As Boolean = i + 1 < t.Count AndAlso t(i + 1).IsPunct("(")
                If t(i).Kind = TokKind.Word AndAlso nextOpen Then
                    If t(i).IsWord("ISNULL") Then t(i) = New Tok(TokKind.Word, "ifnull")
                    ' SQLite's length counts trailing spaces, whereas SQL Server's LEN leaves them
                    ' out.
                    If t(i).IsWord("LEN") Then t(i) = New Tok(TokKind.Word, "length")
                    ' Only the forms with empty parentheses are replaced. The usual T-SQL
                    ' spelling, CURRENT_TIMESTAMP without them, reaches SQLite unchanged and
                    ' yields UTC time to the second, whereas SQL Server yields local time. The
                    ' replacement is text to the millisecond, so SYSDATETIME loses the finer
                    ' digits SQL Server gives it.
                    If t(i).IsWord("GETDATE", "SYSDATETIME", "CURRENT_TIMESTAMP") AndAlso i + 2 < t.Count AndAlso t(i + 2).IsPunct(")") Then
                        t.RemoveRange(i, 3)
                        t.Insert(i, New Tok(TokKind.Raw, "strftime('%Y-%m-%d %H:%M:%f','now','localtime')"))
                    ElseIf t(i).IsWord("SCOPE_IDENTITY") AndAlso i + 2 < t.Count AndAlso t(i + 2).IsPunct(")") Then
                        t.RemoveRange(i, 3)
                        ' Before any insert on the connection, last_insert_rowid() gives 0 rather
                        ' than NULL. It also follows inserts into any table, with or without an
                        ' identity column, whereas SCOPE_IDENTITY only follows identity columns.
                        t.Insert(i, New Tok(TokKind.Raw, "last_insert_rowid()"))
                    End If
                ElseIf t(i).Kind = TokKind.Var AndAlso t(i).Text = "@@identity" Then
                    ' @@IDENTITY maps to the same function. SQLite restores its value when a
                    ' trigger ends, so rows that triggers insert are not reported, as SQL Server
                    ' reports them.
                    t(i) = New Tok(TokKind.Raw, "last_insert_rowid()")
                End If
                i += 1
            End While

            ' A bit column written or compared as 'True'/'False' (SQL Server converts them to 1/0).
            For i = 0 To t.Count - 1
                If t(i).Kind = TokKind.Str Then
                    Dim v As String = t(i).Text.Trim().ToLowerInvariant()
                    If v <> "true" AndAlso v <> "false" Then Continue For
                    Dim isBit As Boolean =
                        (i >= 2 AndAlso IsComparison(t(i - 1)) AndAlso t(i - 2).IsName AndAlso cat.IsBitColumn(t(i - 2).Text)) OrElse
                        (i + 2 < t.Count AndAlso IsComparison(t(i + 1)) AndAlso t(i + 2).IsName AndAlso cat.IsBitColumn(t(i + 2).Text))
                    If isBit Then t(i) = New Tok(TokKind.Number, If(v = "true", "1", "0"))
                End If
            Next

            ' SELECT TOP n ... -> SELECT ... LIMIT n
            If t(0).IsWord("SELECT") Then
                Dim p As Integer = If(t.Count > 1 AndAlso t(1).IsWord("DISTINCT", "ALL"), 2, 1)
                ' Only a TOP right after the statement's first SELECT is moved. A TOP in a
                ' subquery, in UPDATE or in DELETE gets no translation, and neither do the PERCENT
                ' and WITH TIES options.
                If p < t.Count AndAlso t(p).IsWord("TOP") Then
                    Dim limit As New List(Of Tok)()
                    Dim e As Integer = p + 1
                    If e < t.Count AndAlso t(e).IsPunct("(") Then
                        Dim depth As Integer = 0
                        Do
                            If t(e).IsPunct("(") Then depth += 1
                            If t(e).IsPunct(")") Then depth -= 1
                            limit.Add(t(e))
                            e += 1
                        Loop While depth > 0 AndAlso e < t.Count
                    ElseIf e < t.Count Then
                        limit.Add(t(e))
                        e += 1
                    End If
                    t.RemoveRange(p, e - p)
                    t.Add(New Tok(TokKind.Word, "LIMIT"))
                    t.AddRange(limit)
                End If
            End If

            If isCreateTable Then
                TranslateCreateTable(t, st)
            ElseIf isDropTable Then
                Dim k As Integer = FirstNameIndex(t)
                If k < t.Count Then st.DroppedTable = t(k).Text
                st.Sql = Render(t)
            Else
                st.Sql = Render(t)
            End If
            Return st
        End Function

        Private Function IsComparison(t As Tok) As Boolean
            Return t.IsPunct("=") OrElse t.IsPunct("<>") OrElse t.IsPunct("!=")
        End Function

        ''' <summary>Index of the table name in CREATE TABLE / DROP TABLE [IF [NOT] EXISTS] name.</summary>
        Private Function FirstNameIndex(t As List(Of Tok)) As Integer
            Dim k As Integer = 2
            If k < t.Count AndAlso t(k).IsWord("IF") Then
                k += 1
                If k < t.Count AndAlso t(k).IsWord("NOT") Then k += 1
                If k < t.Count AndAlso t(k).IsWord("EXISTS") Then k += 1
            End If
            Return k
        End Function

        Private ReadOnly StringTypes As String() = {"nvarchar", "nchar", "varchar", "char", "ntext", "text", "sysname", "uniqueidentifier", "xml"}
        Private ReadOnly ConstraintWords As String() = {"NOT", "NULL", "DEFAULT", "IDENTITY", "PRIMARY", "UNIQUE", "CHECK",
                                                        "CONSTRAINT", "COLLATE", "REFERENCES", "ROWGUIDCOL", "SPARSE", "FOREIGN"}

        ''' <summary>CREATE TABLE: IDENTITY -> INTEGER PRIMARY KEY AUTOINCREMENT, nvarchar(max) -> nvarchar,
        ''' text columns compare case-insensitively (COLLATE NOCASE), as SQL Server's _CI_ collations do;
        ''' CLUSTERED, WITH (...), ON [PRIMARY] dropped. Remembers each column's SQL Server type.</summary>
        Private Sub TranslateCreateTable(t As List(Of Tok), st As Statement)
            Dim nameIdx As Integer = FirstNameIndex(t)
            If nameIdx >= t.Count OrElse Not t(nameIdx).IsName Then Throw New TSqlException(102, "Incorrect syntax near 'TABLE'.")
            Dim tableName As String = t(nameIdx).Text
            Dim open As Integer = nameIdx + 1
            If open >= t.Count OrElse Not t(open).IsPunct("(") Then Throw New TSqlException(102, "Incorrect syntax near '" & tableName & "'.")

            ' Elements between the outer parentheses, split at commas.
            Dim elements As New List(Of List(Of Tok))()
            Dim cur As New List(Of Tok)()
            Dim depth As Integer = 0
            Dim k As Integer = open + 1
            While k < t.Count
                Dim tk As Tok = t(k)
                If tk.IsPunct("(") Then depth += 1
                If tk.IsPunct(")") Then
                    If depth = 0 Then Exit While
                    depth -= 1
                End If
                If depth = 0 AndAlso tk.IsPunct(",") Then
                    elements.Add(cur) : cur = New List(Of Tok)()
                Else
                    cur.Add(tk)
                End If
                k += 1
            End While
            If cur.Count > 0 Then elements.Add(cur)
            ' Anything after the closing parenthesis (ON [PRIMARY], TEXTIMAGE_ON ...) is dropped.

            Dim types As New List(Of KeyValuePair(Of String, String))()
            Dim outCols As New List(Of List(Of Tok))()
            Dim tableConstraints As New List(Of List(Of Tok))()
            Dim identityHasPk As Boolean = False
            Dim hasIdentity As Boolean = False

            For Each el In elements
                If el.Count = 0 Then Continue For
                If el(0).IsWord("CONSTRAINT", "PRIMARY", "UNIQUE", "CHECK", "FOREIGN", "INDEX") Then
                    ' An inline INDEX clause is discarded, so no index is built, whereas SQL
                    ' Server creates it with the table.
                    If el(0).IsWord("INDEX") Then Continue For
                    tableConstraints.Add(CleanConstraint(el))
                    Continue For
                End If
                Dim colName As String = el(0).Text
                Dim p As Integer = 1
                Dim typeWord As String = ""
                Dim typeArgs As New List(Of Tok)()
                If p < el.Count AndAlso el(p).IsName AndAlso Not el(p).IsWord(ConstraintWords) Then
                    typeWord = el(p).Text.ToLowerInvariant()
                    p += 1
                    If p < el.Count AndAlso el(p).IsPunct("(") Then
                        p += 1
                        While p < el.Count AndAlso Not el(p).IsPunct(")")
                            typeArgs.Add(el(p))
                            p += 1
                        End While
                        p += 1
                    End If
                End If
                Dim argText As String = String.Join("", typeArgs.Select(Function(a) a.Text)).ToLowerInvariant()
                Dim sqlType As String = If(argText = "", typeWord, typeWord & "(" & argText & ")")
                types.Add(New KeyValuePair(Of String, String)(colName, sqlType))

                Dim rest As List(Of Tok) = el.Skip(p).ToList()
                Dim isIdentity As Boolean = False
                Dim r As Integer = 0
                While r < rest.Count
                    If rest(r).IsWord("IDENTITY") Then
                        isIdentity = True
                        Dim e As Integer = r + 1
                        If e < rest.Count AndAlso rest(e).IsPunct("(") Then
                            While e < rest.Count AndAlso Not rest(e).IsPunct(")")
                                e += 1
                            End While
                            e += 1
                        End If
                        ' The seed and increment of IDENTITY(seed, increment) are dropped. SQLite
                        ' numbers the column from 1 in steps of 1, whereas SQL Server starts at
                        ' the seed and steps by the increment.
                        rest.RemoveRange(r, e - r)
                    ElseIf rest(r).IsWord("CLUSTERED", "NONCLUSTERED", "ROWGUIDCOL", "SPARSE") Then
                        rest.RemoveAt(r)
                    ElseIf rest(r).IsWord("COLLATE") AndAlso r + 1 < rest.Count Then
                        Dim ci As Boolean = rest(r + 1).Text.IndexOf("_CI", StringComparison.OrdinalIgnoreCase) >= 0
                        rest(r + 1) = New Tok(TokKind.Word, If(ci, "NOCASE", "BINARY"))
                        r += 2
                    Else
                        r += 1
                    End If
                End While

                Dim col As New List(Of Tok)()
                col.Add(New Tok(TokKind.Ident, colName, True))
                If isIdentity Then
                    hasIdentity = True
                    col.Add(New Tok(TokKind.Word, "INTEGER"))
                    Dim pk As Integer = -1
                    For q = 0 To rest.Count - 2
                        If rest(q).IsWord("PRIMARY") AndAlso rest(q + 1).IsWord("KEY") Then pk = q + 1
                    Next
                    If pk >= 0 Then
                        identityHasPk = True
                        Dim ins As Integer = pk + 1
                        If ins < rest.Count AndAlso rest(ins).IsWord("ASC", "DESC") Then ins += 1
                        rest.Insert(ins, New Tok(TokKind.Word, "AUTOINCREMENT"))
                    Else
                        ' An identity column always becomes the primary key here, whereas SQL
                        ' Server allows an identity column that is not a key.
                        rest.Add(New Tok(TokKind.Word, "PRIMARY"))
                        rest.Add(New Tok(TokKind.Word, "KEY"))
                        rest.Add(New Tok(TokKind.Word, "AUTOINCREMENT"))
                        identityHasPk = True
                    End If
                ElseIf typeWord <> "" Then
                    col.Add(New Tok(TokKind.Word, typeWord))
                    ' The length stays in the type, but SQLite does not enforce it. Longer values
                    ' are therefore stored, where SQL Server refuses them with a truncation error.
                    If argText <> "" AndAlso argText <> "max" Then
                        col.Add(New Tok(TokKind.Punct, "("))
                        col.AddRange(typeArgs)
                        col.Add(New Tok(TokKind.Punct, ")"))
                    End If
                    ' SQLite's NOCASE folds only ASCII letters, so accented and other non-ASCII
                    ' letters still compare by case, unlike SQL Server's _CI_ collations.
                    If StringTypes.Contains(typeWord) AndAlso Not rest.Any(Function(x) x.IsWord("COLLATE")) Then
                        col.Add(New Tok(TokKind.Word, "COLLATE"))
                        col.Add(New Tok(TokKind.Word, "NOCASE"))
                    End If
                End If
                col.AddRange(rest)
                outCols.Add(col)
            Next

            Dim parts As New List(Of String)()
            For Each c In outCols
                parts.Add(Render(c))
            Next
            For Each c In tableConstraints
                ' The identity column already is the key.
                If hasIdentity AndAlso identityHasPk AndAlso c.Any(Function(x) x.IsWord("PRIMARY")) Then Continue For
                parts.Add(Render(c))
            Next
            Dim head As List(Of Tok) = t.Take(nameIdx).ToList()
            st.Sql = Render(head) & " " & New Tok(TokKind.Ident, tableName, True).Render() & " (" & String.Join(", ", parts) & ")"
            st.CreatedTable = tableName
            st.CreatedTypes = types

            ' Bit columns written as 'True'/'False' (also through INSERT ... VALUES) are stored as 1/0.
            For Each kv In types
                If kv.Value = "bit" Then
                    Dim tq As String = New Tok(TokKind.Ident, tableName, True).Render()
                    Dim cq As String = New Tok(TokKind.Ident, kv.Key, True).Render()
                    Dim trig As String = New Tok(TokKind.Ident, tableName & "#" & kv.Key & "#bit", True).Render()
                    ' Only the texts 'true' and 'false' become 1 and 0. Other text stays as
                    ' written, and a number such as 2 stays 2, whereas SQL Server stores any
                    ' nonzero number as 1 and refuses text it cannot convert to bit.
                    Dim body As String = " FOR EACH ROW WHEN typeof(NEW." & cq & ") = 'text' BEGIN UPDATE " & tq & " SET " & cq &
                        " = CASE WHEN lower(trim(NEW." & cq & ")) = 'true' THEN 1 WHEN lower(trim(NEW." & cq & ")) = 'false' THEN 0 ELSE NEW." & cq &
                        " END WHERE rowid = NEW.rowid; END"
                    st.After.Add("CREATE TRIGGER " & trig.Insert(trig.Length - 1, "i") & " AFTER INSERT ON " & tq & body)
                    st.After.Add("CREATE TRIGGER " & trig.Insert(trig.Length - 1, "u") & " AFTER UPDATE OF " & cq & " ON " & tq & body)
                End If
            Next
        End Sub

        Private Function CleanConstraint(el As List(Of Tok)) As List(Of Tok)
            Dim r As New List(Of Tok)()
            Dim i As Integer = 0
            While i < el.Count
                If el(i).IsWord("CLUSTERED", "NONCLUSTERED") Then
                    i += 1
                ElseIf el(i).IsWord("WITH") AndAlso i + 1 < el.Count AndAlso el(i + 1).IsPunct("(") Then
                    Dim depth As Integer = 0
                    i += 1
                    Do
                        If el(i).IsPunct("(") Then depth += 1
                        If el(i).IsPunct(")") Then depth -= 1
                        i += 1
                    Loop While depth > 0 AndAlso i < el.Count
                ElseIf el(i).IsWord("ON") AndAlso i + 1 < el.Count AndAlso el(i + 1).IsName AndAlso
                       (el(i + 1).Quoted OrElse el(i + 1).IsWord("PRIMARY")) Then
                    i += 2        ' ON [PRIMARY] (a filegroup)
                Else
                    r.Add(el(i))
                    i += 1
                End If
            End While
            Return r
        End Function

    End Module

    ''' <summary>An error reported to the client as SQL Server would report it.</summary>
    Friend Class TSqlException
        Inherits Exception
        Public ReadOnly Number As Integer

        Public Sub New(number As Integer, message As String)
            MyBase.New(message)
            Me.Number = number
        End Sub
    End Class

End Namespace
