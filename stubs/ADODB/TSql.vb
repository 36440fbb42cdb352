' Part of the SQL Server stand-in: rewrites the T-SQL constructs that the project's files use into
' PostgreSQL, and nothing else. The functions and views it leans on (getutcdate, newid, object_id,
' sysobjects, sysindexes, ...) come from schema.sql.
Imports System.Text.RegularExpressions

Friend Module TSql
    Private Const Opts As RegexOptions = RegexOptions.IgnoreCase Or RegexOptions.Singleline

    Friend Function Rewrite(ByVal sql As String, ByRef createsDatabase As Boolean) As String
        ' String literals are set aside first, so that only code is rewritten. T-SQL also takes
        ' "..." as a string (exec sp_password NULL, "pw", "lfsa").
        Dim literals As New List(Of String)
        Dim code As String = Regex.Replace(sql, "'(?:[^']|'')*'|""(?:[^""]|"""")*""",
            Function(m)
                Dim text As String = m.Value
                If text.StartsWith("""") Then text = "'" & text.Substring(1, text.Length - 2).Replace("""""", """").Replace("'", "''") & "'"
                literals.Add(text)
                Return ChrW(1) & (literals.Count - 1) & ChrW(2)
            End Function)

        Dim database As Match = Regex.Match(code, "^\s*(create|drop)\s+database\s+\[?(\w+)\]?", Opts)
        If database.Success Then
            If database.Groups(1).Value.ToLowerInvariant() = "drop" Then Return "DROP SCHEMA " & database.Groups(2).Value & " CASCADE"
            createsDatabase = True
            Return SchemaScript.ForDatabase(database.Groups(2).Value)
        End If

        code = Regex.Replace(code, "\[(\w+)\]", "$1")
        code = code.Replace("..", ".")
        code = Top(code)
        Dim maintenance As String = Global.ADODB.Maintenance.Rewrite(code)
        If maintenance IsNot Nothing Then Return maintenance
        ' exec proc a, b  ->  select * from proc(a, b)
        code = Regex.Replace(code, "^\s*exec(?:ute)?\s+([\w.]+)\s*(.*?)\s*$", "select * from $1($2)", Opts)
        ' ALTER COLUMN c int NOT NULL  ->  ALTER COLUMN c TYPE int, ALTER COLUMN c SET NOT NULL
        code = Regex.Replace(code, "alter\s+column\s+(\w+)\s+(\w+(?:\s*\([\d,\s]+\))?)\s+not\s+null", "ALTER COLUMN $1 TYPE $2, ALTER COLUMN $1 SET NOT NULL", Opts)
        ' if <test> select a else select b  ->  select case when <test> then a else b end
        code = Regex.Replace(code, "^\s*if\s+(.+?)\s+select\s+(.+?)\s+else\s+select\s+(.+)$", "select case when $1 then $2 else $3 end", Opts)
        ' if <test> <statement>  ->  a DO block
        code = Regex.Replace(code, "^\s*if\s+(.+?)\s+((?:create|insert|update|delete|drop|alter)\s.*)$", "DO $$$$BEGIN IF $1 THEN $2; END IF; END$$$$", Opts)

        Return Regex.Replace(code, ChrW(1) & "(\d+)" & ChrW(2), Function(m) literals(CInt(m.Groups(1).Value)))
    End Function

    ''' <summary>select top n ... becomes select ... limit n, at the end of the query or of its parentheses.</summary>
    Private Function Top(ByVal code As String) As String
        Dim m As Match = Regex.Match(code, "\bselect\s+top\s+(\d+)\s+", Opts)
        While m.Success
            Dim depth As Integer = 0, i As Integer = m.Index + m.Length
            While i < code.Length AndAlso Not (code(i) = ")"c AndAlso depth = 0)
                If code(i) = "("c Then depth += 1
                If code(i) = ")"c Then depth -= 1
                i += 1
            End While
            Dim tail As String = code.Substring(m.Index + m.Length, i - m.Index - m.Length).TrimEnd()
            Dim ends As Boolean = tail.EndsWith(";")
            If ends Then tail = tail.Substring(0, tail.Length - 1)
            code = code.Substring(0, m.Index) & "select " & tail & " limit " & m.Groups(1).Value & If(ends, ";", "") & code.Substring(i)
            m = Regex.Match(code, "\bselect\s+top\s+(\d+)\s+", Opts)
        End While
        Return code
    End Function
End Module
