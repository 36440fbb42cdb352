' Part of the SQL Server stand-in: the maintenance statements of 004 (lfController). PostgreSQL looks after its
' own logs, so ALTER DATABASE ... SET RECOVERY, CHECKPOINT and DBCC SHRINKFILE do nothing here; master..xp_fixeddrives
' lists this machine's fixed drives and their free megabytes, which only the client can see.
Imports System.IO
Imports System.Text.RegularExpressions

Friend Module Maintenance
    Friend Function Rewrite(ByVal code As String) As String
        If Regex.IsMatch(code, "^\s*(alter\s+database\s+\w+\s+set\s+recovery\b|checkpoint\s*$|dbcc\s+shrinkfile\b)", RegexOptions.IgnoreCase) Then Return "DO $$BEGIN END$$"
        If Not Regex.IsMatch(code, "^\s*exec(?:ute)?\s+master\.xp_fixeddrives\s*$", RegexOptions.IgnoreCase) Then Return Nothing
        Dim rows As New List(Of String)
        For Each drive As DriveInfo In DriveInfo.GetDrives()
            If drive.DriveType = DriveType.Fixed AndAlso drive.IsReady Then
                Dim name As String = drive.Name.TrimEnd("\"c, ":"c)
                rows.Add("('" & If(name = "", "/", name).Replace("'", "''") & "', " & drive.AvailableFreeSpace \ 1048576 & ")")
            End If
        Next
        If rows.Count = 0 Then Return "select ''::text as drive, 0::bigint as ""MB free"" where false"
        Return "select * from (values " & String.Join(", ", rows) & ") d(drive, ""MB free"")"
    End Function
End Module
