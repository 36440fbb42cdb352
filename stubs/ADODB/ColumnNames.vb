' Part of the SQL Server stand-in: SQL Server gives a column the name as its query spells it ("select x as
' Target" names it Target), where PostgreSQL folds it to lower case. Field names are taken back from the query.
Imports System.Text.RegularExpressions

Friend Module ColumnNames
    Friend Function Spelled(ByVal sql As String, ByVal name As String) As String
        Dim m As Match = Regex.Match(sql, "\bas\s+\[?(" & Regex.Escape(name) & ")\]?(?!\w)", RegexOptions.IgnoreCase)
        Return If(m.Success, m.Groups(1).Value, name)
    End Function
End Module
