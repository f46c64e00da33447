' Stand-in for Microsoft SQL Server: translation of the T-SQL forms the program sends into SQLite.
' Handled: [db].dbo.T and [server].[db].[dbo].T names (linked server -> attached SQLite file),
' ##temporary tables (SQLite TEMP tables), SELECT ... INTO, UPDATE ... SET ... FROM ... JOIN,
' ALTER TABLE ... ADD c bigint identity(n, k), SET ... (ignored, so SET IDENTITY_INSERT too),
' sys.columns / tempdb.sys.columns / tempdb.sys.types / sys.databases with object_id('...'),
' CAST(x AS DATETIME) from a float, number column <> '' (SQL Server turns '' into 0), and numbers
' glued to a keyword (8FROM). Nothing else: no planner.
Imports System.Text

''' <summary>
''' Translate splits the batch into statements, and TranslateOne rewrites each token list in turn.
''' It handles the SELECT INTO and UPDATE shapes first, then expressions, then dotted names. Along
''' the way it collects setup statements for the temporary sys tables, which go ahead of the final
''' statement. Tokens that no rewrite matches reach SQLite as written.
''' </summary>
Module Translator
    Class Tok
        Public K As Char, T As String ' K: W word, Q quoted name, S string, N number, P punctuation, R raw SQLite text
        Sub New(k As Char, t As String)
            Me.K = k : Me.T = t
        End Sub
        Function Iz(w As String) As Boolean
            Return K = "W"c AndAlso String.Equals(T, w, StringComparison.OrdinalIgnoreCase)
        End Function
        ReadOnly Property IsName As Boolean
            Get
                Return K = "Q"c OrElse (K = "W"c AndAlso Not T.StartsWith("@"))
            End Get
        End Property
    End Class

    ''' <summary>
    ''' system_type_id comes from the declared type name only, so a column with no declared type
    ''' reads as 165, not the real type SQL Server would give.
    ''' </summary>
    Const TypeCase = "CASE WHEN type LIKE '%BIGINT%' THEN 127 WHEN type LIKE '%INT%' THEN 56 WHEN type LIKE '%BIT%' OR type LIKE '%BOOL%' THEN 104 " &
        "WHEN type LIKE '%DATE%' OR type LIKE '%TIME%' THEN 61 WHEN type LIKE '%CHAR%' OR type LIKE '%TEXT%' OR type LIKE '%CLOB%' THEN 231 " &
        "WHEN type LIKE '%REAL%' OR type LIKE '%FLOA%' OR type LIKE '%DOUB%' OR type LIKE '%NUM%' OR type LIKE '%DEC%' THEN 62 ELSE 165 END"

    ' One list of SQLite statements per T-SQL statement; the last one of each gives its result.
    Function Translate(text As String, s As Session) As List(Of List(Of String))
        Dim res As New List(Of List(Of String)), cur As New List(Of Tok)
        ' Statements end only at semicolons. SQL Server also ends a statement without one, so two
        ' statements with no semicolon between them reach SQLite as one.
        For Each t In Tokenize(text).Concat({New Tok("P"c, ";")})
            If t.K = "P"c AndAlso t.T = ";" Then
                If cur.Count > 0 Then res.Add(TranslateOne(cur, s))
                cur = New List(Of Tok)
            Else
                cur.Add(t)
            End If
        Next
        Return res
    End Function

    Function Tokenize(s As String) As List(Of Tok)
        Dim res As New List(Of Tok), i = 0, n = s.Length
        While i < n
            Dim c = s(i)
            If Char.IsWhiteSpace(c) Then
                i += 1
            ElseIf c = "-"c AndAlso i + 1 < n AndAlso s(i + 1) = "-"c Then
                While i < n AndAlso s(i) <> vbLf : i += 1 : End While
            ElseIf c = "/"c AndAlso i + 1 < n AndAlso s(i + 1) = "*"c Then
                Dim e = s.IndexOf("*/", i + 2)
                i = If(e < 0, n, e + 2)
            ElseIf c = "'"c OrElse (Char.ToUpper(c) = "N"c AndAlso i + 1 < n AndAlso s(i + 1) = "'"c) Then
                If c <> "'"c Then i += 1
                res.Add(New Tok("S"c, Delimited(s, i, "'"c)))
            ElseIf c = "["c OrElse c = """"c Then
                res.Add(New Tok("Q"c, Delimited(s, i, If(c = "["c, "]"c, """"c))))
            ElseIf Char.IsDigit(c) OrElse (c = "."c AndAlso i + 1 < n AndAlso Char.IsDigit(s(i + 1))) Then
                Dim j = i
                While j < n AndAlso (Char.IsDigit(s(j)) OrElse s(j) = "."c) : j += 1 : End While
                If j < n AndAlso Char.ToUpper(s(j)) = "E"c Then
                    Dim k = j + 1
                    If k < n AndAlso (s(k) = "+"c OrElse s(k) = "-"c) Then k += 1
                    If k < n AndAlso Char.IsDigit(s(k)) Then
                        j = k
                        While j < n AndAlso Char.IsDigit(s(j)) : j += 1 : End While
                    End If
                End If
                res.Add(New Tok("N"c, s.Substring(i, j - i))) : i = j
            ElseIf Char.IsLetter(c) OrElse c = "_"c OrElse c = "#"c OrElse c = "@"c Then
                Dim j = i
                While j < n AndAlso (Char.IsLetterOrDigit(s(j)) OrElse "_#@$".IndexOf(s(j)) >= 0) : j += 1 : End While
                res.Add(New Tok("W"c, s.Substring(i, j - i))) : i = j
            Else
                Dim two = If(i + 1 < n, s.Substring(i, 2), "")
                If two = "<>" OrElse two = "!=" OrElse two = "<=" OrElse two = ">=" OrElse two = "||" Then
                    res.Add(New Tok("P"c, two)) : i += 2
                Else
                    res.Add(New Tok("P"c, c)) : i += 1
                End If
            End If
        End While
        Return res
    End Function

    ' Reads a '...', [...] or "..." item starting at i (the opening character); a doubled closing character stands for itself.
    Function Delimited(s As String, ByRef i As Integer, close As Char) As String
        Dim sb As New StringBuilder
        i += 1
        Do
            If i >= s.Length Then Throw New SqlErr(105, "Guillemets manquants après la chaîne de caractères.")
            If s(i) = close Then
                If i + 1 < s.Length AndAlso s(i + 1) = close Then
                    sb.Append(close) : i += 2 : Continue Do
                End If
                i += 1
                Return sb.ToString
            End If
            sb.Append(s(i)) : i += 1
        Loop
    End Function

    Function Render(ts As IEnumerable(Of Tok)) As String
        Dim sb As New StringBuilder
        For Each t In ts
            If sb.Length > 0 Then sb.Append(" "c)
            Select Case t.K
                Case "S"c : sb.Append("'" & t.T.Replace("'", "''") & "'")
                Case "Q"c : sb.Append(Quote(t.T))
                Case "W"c : sb.Append(If(t.T.StartsWith("#"), Quote(t.T), t.T))
                Case Else : sb.Append(t.T)
            End Select
        Next
        Return sb.ToString
    End Function

    Function Quote(name As String) As String
        Return """" & name.Replace("""", """""") & """"
    End Function

    Function Raw(t As String) As Tok
        Return New Tok("R"c, t)
    End Function

    ' Index of word w at parenthesis depth 0 from position start, or -1.
    Function TopIndex(ts As List(Of Tok), w As String, start As Integer) As Integer
        Dim depth = 0
        For i = Math.Max(start, 0) To ts.Count - 1
            If ts(i).K = "P"c AndAlso ts(i).T = "(" Then depth += 1
            If ts(i).K = "P"c AndAlso ts(i).T = ")" Then depth -= 1
            If depth = 0 AndAlso ts(i).Iz(w) Then Return i
        Next
        Return -1
    End Function

    ' Splits at depth-0 commas.
    Function SplitTop(ts As List(Of Tok)) As List(Of List(Of Tok))
        Dim res As New List(Of List(Of Tok)) From {New List(Of Tok)}, depth = 0
        For Each t In ts
            If t.K = "P"c AndAlso t.T = "(" Then depth += 1
            If t.K = "P"c AndAlso t.T = ")" Then depth -= 1
            If depth = 0 AndAlso t.K = "P"c AndAlso t.T = "," Then
                res.Add(New List(Of Tok))
            Else
                res.Last.Add(t)
            End If
        Next
        Return res
    End Function

    Function Join(parts As IEnumerable(Of List(Of Tok)), sep As String) As List(Of Tok)
        Dim res As New List(Of Tok)
        For Each p In parts
            If res.Count > 0 Then res.Add(Raw(sep))
            res.AddRange(p)
        Next
        Return res
    End Function

    Function TranslateOne(ts As List(Of Tok), s As Session) As List(Of String)
        Dim pre As New List(Of String)
        If ts(0).Iz("SET") Then Return pre
        If ts(0).Iz("SELECT") Then
            Dim i = TopIndex(ts, "INTO", 0), f = TopIndex(ts, "FROM", 0)
            If i > 0 AndAlso f > i Then
                Dim target = ts.GetRange(i + 1, f - i - 1)
                ts.RemoveRange(i, f - i)
                ts.InsertRange(0, {Raw(If(target(0).T.StartsWith("#"), "CREATE TEMP TABLE", "CREATE TABLE"))}.Concat(target).Concat({Raw("AS")}))
            End If
        End If
        If ts(0).Iz("ALTER") AndAlso TopIndex(ts, "IDENTITY", 0) > 0 Then
            Dim a = TopIndex(ts, "ADD", 0), k = TopIndex(ts, "IDENTITY", 0)
            Dim name = Render(Names(ts.GetRange(2, a - 2), s, pre)), col = Render({ts(a + 1)})
            Dim seed = Render(ts.GetRange(k + 2, ts.Count - k - 3).TakeWhile(Function(t) t.T <> ","))
            Dim inc = If(ts(ts.Count - 2).T = ",", "1", ts(ts.Count - 2).T)
            ' Existing rows are numbered in rowid order. The new column is a plain INTEGER, so
            ' rows inserted later get no identity value, unlike SQL Server.
            pre.Add("ALTER TABLE " & name & " ADD COLUMN " & col & " INTEGER")
            pre.Add("UPDATE " & name & " SET " & col & " = (r.rn - 1) * " & inc & " + " & seed & " FROM (SELECT oid AS o, row_number() OVER (ORDER BY oid) AS rn FROM " &
                    name & ") AS r WHERE " & name & ".oid = r.o")
            Return pre
        End If
        If ts(0).Iz("UPDATE") Then ts = Update(ts)
        ts = Expressions(ts, s, pre)
        pre.Add(Render(Names(ts, s, pre)))
        Return pre
    End Function

    ' UPDATE T SET a.x = e, ... FROM A AS a INNER JOIN T AS t ON c WHERE w
    '   -> UPDATE T AS t SET x = e, ... FROM A AS a WHERE c AND (w)
    Function Update(ts As List(Of Tok)) As List(Of Tok)
        Dim iSet = TopIndex(ts, "SET", 0), iFrom = TopIndex(ts, "FROM", iSet), iWhere = TopIndex(ts, "WHERE", iSet)
        Dim target = ts.GetRange(1, iSet - 1)
        Dim setEnd = If(iFrom > 0, iFrom, If(iWhere > 0, iWhere, ts.Count))
        Dim sets As New List(Of List(Of Tok))
        For Each a In SplitTop(ts.GetRange(iSet + 1, setEnd - iSet - 1))
            Dim eq = a.FindIndex(Function(t) t.K = "P"c AndAlso t.T = "=")
            sets.Add({a(eq - 1)}.Concat(a.Skip(eq)).ToList)
        Next
        Dim where As List(Of Tok) = If(iWhere > 0, ts.Skip(iWhere + 1).ToList, Nothing)
        Dim from As List(Of Tok) = Nothing
        If iFrom > 0 Then
            ' items of the FROM clause: table reference and ON condition
            Dim items As New List(Of List(Of Tok)) From {New List(Of Tok)}, conds As New List(Of List(Of Tok)) From {Nothing}
            Dim fts = ts.GetRange(iFrom + 1, If(iWhere > 0, iWhere, ts.Count) - iFrom - 1), inOn = False
            For j = 0 To fts.Count - 1
                If fts(j).Iz("INNER") AndAlso j + 1 < fts.Count AndAlso fts(j + 1).Iz("JOIN") Then Continue For
                If fts(j).Iz("JOIN") Then
                    items.Add(New List(Of Tok)) : conds.Add(Nothing) : inOn = False
                ElseIf fts(j).Iz("ON") Then
                    conds(conds.Count - 1) = New List(Of Tok) : inOn = True
                ElseIf inOn Then
                    conds.Last.Add(fts(j))
                Else
                    items.Last.Add(fts(j))
                End If
            Next
            Dim k = items.FindIndex(Function(it) String.Equals(it(0).T, target.Last.T, StringComparison.OrdinalIgnoreCase))
            If k >= 0 Then
                Dim aliasToks = items(k).Where(Function(t) Not t.Iz("AS")).Skip(1).ToList
                If aliasToks.Count > 0 Then target = target.Concat({Raw("AS")}).Concat(aliasToks).ToList
                Dim c = If(k = 0 AndAlso items.Count > 1, conds(1), conds(k))
                If k = 0 AndAlso items.Count > 1 Then conds(1) = Nothing
                items.RemoveAt(k) : conds.RemoveAt(k)
                If c IsNot Nothing Then
                    where = If(where Is Nothing, c, {Raw("(")}.Concat(c).Concat({Raw(") AND (")}).Concat(where).Concat({Raw(")")}).ToList)
                End If
            End If
            from = New List(Of Tok)
            For j = 0 To items.Count - 1
                If j > 0 Then from.Add(Raw(If(conds(j) Is Nothing, ",", "INNER JOIN")))
                from.AddRange(items(j))
                If j > 0 AndAlso conds(j) IsNot Nothing Then from.Add(Raw("ON")) : from.AddRange(conds(j))
            Next
        End If
        Dim res = {Raw("UPDATE")}.Concat(target).Concat({Raw("SET")}).Concat(Join(sets, ",")).ToList
        If from IsNot Nothing AndAlso from.Count > 0 Then res.Add(Raw("FROM")) : res.AddRange(from)
        If where IsNot Nothing Then res.Add(Raw("WHERE")) : res.AddRange(where)
        Return res
    End Function

    ' CAST(x AS DATETIME), object_id('...'), col <> ''.
    Function Expressions(ts As List(Of Tok), s As Session, pre As List(Of String)) As List(Of Tok)
        Dim res As New List(Of Tok), objects = 0
        Dim i = 0
        While i < ts.Count
            Dim t = ts(i)
            Dim nxt = If(i + 1 < ts.Count, ts(i + 1).T, "")
            If t.Iz("CAST") AndAlso nxt = "(" Then
                Dim depth = 0, j = i + 1, asAt = -1
                Do
                    If ts(j).T = "(" AndAlso ts(j).K = "P"c Then depth += 1
                    If ts(j).T = ")" AndAlso ts(j).K = "P"c Then depth -= 1
                    If depth = 1 AndAlso ts(j).Iz("AS") Then asAt = j
                    j += 1
                Loop Until depth = 0
                If asAt > 0 AndAlso ts(asAt + 1).Iz("DATETIME") Then
                    Dim inner = Expressions(ts.GetRange(i + 2, asAt - i - 2), s, pre)
                    ' Only a literal number gets the offset. A numeric column or expression goes
                    ' to datetime() unchanged, and SQLite reads it as a Julian day, while SQL
                    ' Server counts float days from its base date.
                    Dim numeric = inner.All(Function(x) x.K = "N"c OrElse x.T = "-" OrElse x.T = "+")
                    res.Add(Raw("datetime(")) : res.AddRange(inner) : res.Add(Raw(If(numeric, "+ 2415020.5)", ")")))
                    i = j : Continue While
                End If
            End If
            ' Each object_id gets a number counting from 1 within the statement instead of a real
            ' object id. A name with no table still gets a number, which matches no rows of
            ' sys_columns, where SQL Server returns NULL.
            If t.Iz("object_id") AndAlso nxt = "(" AndAlso i + 3 < ts.Count AndAlso ts(i + 2).K = "S"c Then
                objects += 1
                If objects = 1 Then
                    pre.Add("CREATE TEMP TABLE IF NOT EXISTS sys_columns (object_id INT, name TEXT, column_id INT, system_type_id INT)")
                    pre.Add("DELETE FROM temp.sys_columns")
                End If
                Dim parts = ts(i + 2).T.Split("."c).Select(Function(p) p.Trim("["c, "]"c)).ToArray
                Dim schema = If(parts.Length >= 3, If(parts(0).ToLower = "tempdb", "temp", DbSchema(parts(0), s)), "main")
                If parts.Last.StartsWith("#") Then schema = "temp"
                pre.Add("INSERT INTO temp.sys_columns SELECT " & objects & ", name, cid + 1, " & TypeCase & " FROM pragma_table_info('" &
                        parts.Last.Replace("'", "''") & "', '" & schema.Trim(""""c) & "')")
                res.Add(New Tok("N"c, CStr(objects)))
                i += 4 : Continue While
            End If
            If t.T = "<>" AndAlso t.K = "P"c AndAlso i > 0 AndAlso ts(i - 1).IsName AndAlso i + 1 < ts.Count AndAlso ts(i + 1).K = "S"c AndAlso ts(i + 1).T = "" Then
                ' SQL Server compares a number with '' as with 0: the column is the name chain just before
                Dim j = i - 1
                While j >= 2 AndAlso ts(j - 1).T = "." AndAlso ts(j - 2).IsName : j -= 2 : End While
                Dim col = res.Skip(res.Count - (i - j)).ToList
                res.RemoveRange(res.Count - (i - j), i - j)
                res.Add(Raw("(CASE WHEN typeof(")) : res.AddRange(col) : res.Add(Raw(") IN ('integer', 'real') THEN"))
                res.AddRange(col) : res.Add(Raw("<> 0 ELSE")) : res.AddRange(col) : res.Add(Raw("<> '' END)"))
                i += 2 : Continue While
            End If
            res.Add(t)
            i += 1
        End While
        Return res
    End Function

    ' SQLite schema of database db: main for the login database, else its attached name.
    Function DbSchema(db As String, s As Session) As String
        If String.Equals(db, s.DbName, StringComparison.OrdinalIgnoreCase) Then Return "main"
        If String.Equals(db, "tempdb", StringComparison.OrdinalIgnoreCase) Then Return "temp"
        If Not s.Attached.Contains(db) Then
            ' A database not yet attached cannot be reached inside a transaction here, even when
            ' its file exists, whereas SQL Server allows it.
            If DbPath(db) Is Nothing OrElse s.InTran Then
                Throw New SqlErr(911, "La base de données '" & db & "' n'existe pas. Vérifiez que le nom est correctement entré.")
            End If
            s.Attach(db)
        End If
        Return Quote(db)
    End Function

    ' Resolves dotted names: [server].[db].[dbo].T, [db].dbo.T, db..T, dbo.T, sys.x and tempdb.sys.x.
    Function Names(ts As List(Of Tok), s As Session, pre As List(Of String)) As List(Of Tok)
        Dim res As New List(Of Tok), i = 0
        While i < ts.Count
            If Not ts(i).IsName OrElse (i > 0 AndAlso ts(i - 1).T = ".") Then res.Add(ts(i)) : i += 1 : Continue While
            Dim parts As New List(Of String) From {ts(i).T}, j = i + 1
            While j < ts.Count AndAlso ts(j).T = "." AndAlso ts(j).K = "P"c
                If j + 1 < ts.Count AndAlso ts(j + 1).IsName Then
                    parts.Add(ts(j + 1).T) : j += 2
                ElseIf j + 1 < ts.Count AndAlso ts(j + 1).T = "." Then
                    parts.Add("") : j += 1
                Else
                    Exit While
                End If
            End While
            Dim name = New Tok(If(ts(j - 1).K = "W"c AndAlso Not ts(j - 1).T.StartsWith("#"), "W"c, "Q"c), parts.Last)
            Dim schema As String = Nothing
            If parts.Count = 4 Then
                If Not LinkedServers.Contains(parts(0)) Then
                    Throw New SqlErr(7202, "Impossible de trouver le serveur '" & parts(0) & "' dans sys.servers.")
                End If
                schema = DbSchema(parts(1), s)
            ElseIf parts.Count = 3 AndAlso parts(1).ToLower = "sys" Then
                schema = "sys"
            ElseIf parts.Count = 3 Then
                schema = DbSchema(parts(0), s)
            ElseIf parts.Count = 2 AndAlso parts(0).ToLower = "dbo" Then
                schema = ""
            ElseIf parts.Count = 2 AndAlso parts(0).ToLower = "sys" Then
                schema = "sys"
            End If
            If schema Is Nothing Then
                res.AddRange(ts.GetRange(i, j - i))
            ElseIf schema = "sys" Then
                res.Add(Raw("temp.sys_" & parts.Last.ToLower))
                SysView(parts.Last.ToLower, pre)
            Else
                If schema <> "" Then res.Add(Raw(schema & "."))
                res.Add(name)
            End If
            i = j
        End While
        ' "schema." is glued to the name that follows
        For k = res.Count - 2 To 0 Step -1
            If res(k).K = "R"c AndAlso res(k).T.EndsWith(".") AndAlso Not res(k).T.EndsWith("..") Then
                res(k) = Raw(res(k).T & Render({res(k + 1)})) : res.RemoveAt(k + 1)
            End If
        Next
        Return res
    End Function

    Sub SysView(view As String, pre As List(Of String))
        Select Case view
            Case "types"
                pre.Add("CREATE TEMP TABLE IF NOT EXISTS sys_types (system_type_id INT, user_type_id INT, name TEXT)")
                pre.Add("DELETE FROM temp.sys_types")
                ' Only these ten types are listed; SQL Server has more.
                pre.Add("INSERT INTO temp.sys_types VALUES (56, 56, 'int'), (127, 127, 'bigint'), (62, 62, 'float'), (231, 231, 'nvarchar'), (231, 256, 'sysname'), " &
                        "(165, 165, 'varbinary'), (61, 61, 'datetime'), (104, 104, 'bit'), (48, 48, 'tinyint'), (167, 167, 'varchar')")
            Case "databases"
                pre.Add("CREATE TEMP TABLE IF NOT EXISTS sys_databases (name TEXT COLLATE NOCASE, database_id INT, collation_name TEXT)")
                pre.Add("DELETE FROM temp.sys_databases")
                ' Ids start at 5, and only databases with a file in the folder are listed. The
                ' system databases SQL Server lists as 1 to 4 are therefore absent unless such
                ' files exist.
                Dim id = 4
                For Each f In IO.Directory.GetFiles(DataFolder, "*.db")
                    id += 1
                    pre.Add("INSERT INTO temp.sys_databases VALUES ('" & IO.Path.GetFileNameWithoutExtension(f).Replace("'", "''") & "', " & id & ", '" &
                            Collation(f).Replace("'", "''") & "')")
                Next
            Case "columns"
                pre.Add("CREATE TEMP TABLE IF NOT EXISTS sys_columns (object_id INT, name TEXT, column_id INT, system_type_id INT)")
            Case Else
                Throw New SqlErr(208, "Nom d'objet 'sys." & view & "' non valide.")
        End Select
    End Sub
End Module
