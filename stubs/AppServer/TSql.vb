' Part of the application server stand-in: turns the T-SQL that the client sends into SQL that
' SQLite runs, and answers SQL Server's catalogue queries from SQLite's own catalogue. It covers
' only what the client sends.
Imports System.Globalization

Public Module TSql

    Private Const Quoted As String = "'(?:[^']|'')*'"

    ' The statements of a batch, split at the ";" that stand outside quotes; empty ones dropped.
    Public Function Split(ByVal batch As String) As List(Of String)
        Dim statements As New List(Of String)
        Dim current As New StringBuilder()
        Dim inQuote As Boolean = False
        For Each c As Char In batch
            If c = "'"c Then inQuote = Not inQuote
            If c = ";"c AndAlso Not inQuote Then
                statements.Add(current.ToString())
                current.Length = 0
            Else
                current.Append(c)
            End If
        Next
        statements.Add(current.ToString())
        statements = statements.ConvertAll(Function(s) s.Trim())
        statements.RemoveAll(Function(s) s.Length = 0)
        Return statements
    End Function

    Public Function Rewrite(ByVal statement As String) As String
        Dim s As String = statement.Trim()
        Const I As RegexOptions = RegexOptions.IgnoreCase

        ' Catalogue: the databases of the long-term server, and the tables ("Table") and the
        ' indexes ("Table.Index") of a database, [db].. in front of them for another database.
        If Regex.IsMatch(s, "\bsysdatabases\b", I) Then
            Return "SELECT name FROM pragma_database_list WHERE name NOT IN ('main', 'temp') ORDER BY name"
        End If
        Dim db As String = Regex.Match(s, "\[(\w+)\]\.\.\[?sys(?:objects|indexes)", I).Groups(1).Value
        Dim prefix As String = If(db.Length > 0, "'[" & db & "]..' || ", "")
        Dim catalogue As String = If(db.Length > 0, "[" & db & "].sqlite_master", "sqlite_master")
        If Regex.IsMatch(s, "\bsysindexes\b", I) Then
            Return If(db.Length > 0, "SELECT " & prefix & "tbl_name AS table_name, name AS index_name", "SELECT tbl_name || '.' || name AS index_name") &
                " FROM " & catalogue & " WHERE type = 'index' AND name NOT LIKE 'sqlite%' ORDER BY " & If(db.Length > 0, "1, 2", "1")
        End If
        If Regex.IsMatch(s, "\bsysobjects\b", I) Then
            Return "SELECT " & prefix & "name AS name FROM " & catalogue & " WHERE type = 'table' ORDER BY name"
        End If

        ' [db]..[table] is the table of an attached database.
        s = s.Replace("]..", "].")

        ' Table hints: WITH (NOLOCK INDEX([completed])) and the old form (nolock,index=x).
        s = Regex.Replace(s, "\s+WITH\s*\((?:[^()]|\([^()]*\))*\)", "", I)
        s = Regex.Replace(s, "\s*\(\s*nolock\s*,\s*index\s*=\s*\w+\s*\)", "", I)

        ' SELECT TOP n ... becomes SELECT ... LIMIT n (the outer query of the statement).
        Dim top As Match = Regex.Match(s, "^SELECT\s+TOP\s+(\d+)\s+", I)
        If top.Success Then s = "SELECT " & s.Substring(top.Length) & " LIMIT " & top.Groups(1).Value

        ' The client's date literals, in its culture with a 12-hour clock, become ISO text.
        s = Regex.Replace(s, "'(\d{4}-\d{2}-\d{2} \d{1,2}:\d{2}:\d{2} ?[AP]M|\d{1,2}/\d{1,2}/\d{2,4} \d{1,2}:\d{2}(?::\d{2})? ?[AP]M)'",
                          Function(m) "'" & DateTime.Parse(m.Groups(1).Value, CultureInfo.CurrentCulture).ToString("yyyy-MM-dd HH:mm:ss") & "'", I)

        s = Regex.Replace(s, "CONVERT\s*\(\s*varchar\s*\(\s*10\s*\)\s*,\s*(.+?)\s*,\s*121\s*\)", "substr($1, 1, 10)", I)
        s = Regex.Replace(s, "\bDATALENGTH\s*\(", "length(", I)
        s = Regex.Replace(s, "\bgetdate\s*\(\s*\)", "datetime('now', 'localtime')", I)

        ' + joining a string literal.
        s = Regex.Replace(s, "(" & Quoted & ")\s*\+\s*", "$1 || ")
        s = Regex.Replace(s, "\s*\+\s*(" & Quoted & ")", " || $1")

        ' LIKE with a [..] class: GLOB has the classes, with * and ? for % and _.
        s = Regex.Replace(s, "\bLIKE\s+'([^']*\[[^']*)'", Function(m) "GLOB '" & m.Groups(1).Value.Replace("%", "*").Replace("_", "?") & "'", I)

        Return SelectListAliases(s)
    End Function

    ' alias=expr in the select list becomes expr AS alias.
    Private Function SelectListAliases(ByVal s As String) As String
        Dim head As Match = Regex.Match(s, "^SELECT\s+(DISTINCT\s+)?", RegexOptions.IgnoreCase)
        If Not head.Success Then Return s
        Dim items As New List(Of String)
        Dim depth As Integer = 0, inQuote As Boolean = False, start As Integer = head.Length, i As Integer
        For i = head.Length To s.Length - 1
            Dim c As Char = s(i)
            If c = "'"c Then inQuote = Not inQuote
            If inQuote Then Continue For
            If c = "("c Then depth += 1
            If c = ")"c Then depth -= 1
            If depth = 0 AndAlso c = ","c Then
                items.Add(s.Substring(start, i - start))
                start = i + 1
            ElseIf depth = 0 AndAlso Regex.IsMatch(s.Substring(i), "^\s+FROM\s", RegexOptions.IgnoreCase) Then
                Exit For
            End If
        Next
        items.Add(s.Substring(start, i - start))
        For n As Integer = 0 To items.Count - 1
            items(n) = Regex.Replace(items(n), "^\s*(\w+)\s*=\s*(.+?)\s*$", "$2 AS $1", RegexOptions.Singleline)
        Next
        Return s.Substring(0, head.Length) & String.Join(",", items.ToArray()) & s.Substring(i)
    End Function

End Module
