' Helper lookups for the controller service, each opening its own ADODB connection from DSN and
' closing the recordset and connection before returning. The ID lookups read the first column of a
' single-row query and fall back to 0 when no row comes back. GetGUID runs three queries in turn
' on one connection and merges their GUID IDs into one comma-delimited string. CheckNextGetStats
' reads a pending restart time and then deletes it, so each request is consumed once. WriteAppLog
' writes messages to the local Windows Application event log.
Partial Public Class lfController
    Inherits System.ServiceProcess.ServiceBase

#Region " Finds last SQLID "
    Private Function GetLastSQLID()
        Dim conn
        conn = CreateObject("ADODB.Connection")
        ' When SQLDBCheck returns 1 for lfEventsSQL, the connection string is rewritten by
        ' replacing the text "DATABASE=lfEvents" with "DATABASE=lfEventsSQL"; otherwise DSN is
        ' used unchanged.
        If SQLDBCheck("lfEventsSQL") = 1 Then
            conn.Open(Replace(DSN, "DATABASE=lfEvents", "DATABASE=lfEventsSQL"))
        Else
            conn.Open(DSN)
        End If
        Dim rs
        rs = CreateObject("ADODB.Recordset")
        Dim sql
        sql = "select top 1 ID from lfLogs order by ID desc"
        rs.Open(sql, conn)
        ' Descending order with top 1 yields the highest ID; an empty table leaves EOF and BOF
        ' true, so the result is 0.
        If Not rs.EOF And Not rs.BOF Then
            GetLastSQLID = rs.Fields(0).Value
        Else
            GetLastSQLID = 0
        End If
        rs.Close()
        rs = Nothing
        conn.Close()
        conn = Nothing
    End Function
#End Region

#Region " Finds last LogonID "
    Private Function GetLastLogonID()
        Dim conn
        conn = CreateObject("ADODB.Connection")
        conn.Open(DSN)
        Dim rs
        rs = CreateObject("ADODB.Recordset")
        Dim sql
        sql = "select top 1 ID from lfLogins order by ID desc"
        rs.Open(sql, conn)
        ' As with the log lookup, an empty lfLogins table gives 0.
        If Not rs.EOF And Not rs.BOF Then
            GetLastLogonID = rs.Fields(0).Value
        Else
            GetLastLogonID = 0
        End If
        rs.Close()
        rs = Nothing
        conn.Close()
        conn = Nothing
    End Function
#End Region

#Region " Write to Application Log "
    Private Function WriteAppLog(ByVal sEvent As String)
        Dim sSource As String
        Dim sLog As String
        Dim sEventMessage As String
        Dim sEventSource As String
        Dim sEventLogName As String
        Dim sMachine As String
        sSource = "LogClarity Controller"
        sLog = "Application"
        sEventMessage = sEvent
        sEventSource = sSource
        sEventLogName = "Application"
        sMachine = "."
        ' The event source is registered under the Application log on the local machine (".") the
        ' first time it is missing.
        If Not EventLog.SourceExists(sEventSource, sMachine) Then
            EventLog.CreateEventSource(sEventSource, sEventLogName, sMachine)
        End If
        Using ELog As New EventLog(sLog, sMachine, sEventSource)
            ' Every message is written as an Error entry with event ID 5233 and category 3,
            ' whatever its content.
            ELog.WriteEntry(sEventMessage, EventLogEntryType.Error, 5233, CType(3, Short))
        End Using
    End Function
#End Region

#Region " Return GUID for AMAccountName "
    Private Function GetGUID(ByVal strsAMAccountName)
        ' An empty name exits at once without querying, leaving the return value unassigned.
        If strsAMAccountName = "" Then Exit Function
        ' Single quotes are doubled so the name can sit inside the SQL string literals below.
        Dim strSafeName As String = Replace(strsAMAccountName, "'", "''")
        Dim conn
        conn = CreateObject("ADODB.Connection")
        conn.Open(DSN)
        Try
        Dim rs
        rs = CreateObject("ADODB.Recordset")
        Dim strSQL, strGUID, i
        ' Matches rows where either the client name or the client GUID string equals the name;
        ' grouping returns each GUID ID and string pair once.
        strSQL = "select a.[ClientGUID], f.[String] from lfLogs a inner join lfString d on a.[Client] = d.[ID] inner join lfGUID f on a.[ClientGUID] = f.[ID] where d.[String] = '" & strSafeName & "' or f.[String] = '" & strSafeName & "' group by a.[ClientGUID], f.[String]"
        rs.Open(strSQL, conn)
        While Not rs.EOF And Not rs.BOF
            ' Rows whose GUID string equals this run of spaces are skipped.
            If Not rs.Fields(1).Value = "                                       " Then
                If strGUID = "" Then
                    ' The list opens and closes with commas so any ID can be searched as ",id,";
                    ' for example IDs 4 then 9 give ",4,9,".
                    strGUID = "," & rs.Fields(0).Value & ","
                Else
                    strGUID = strGUID & rs.Fields(0).Value & ","
                End If
            End If
            rs.MoveNext()
        End While
        rs.Close()
        strSQL = "select a.[TargetGUID], j.[String] from lfLogs a inner join lfString h on a.[Target] = h.[ID] inner join lfGUID j on a.[TargetGUID] = j.[ID] where h.[String] = '" & strSafeName & "' or j.[String] = '" & strSafeName & "' group by a.[TargetGUID], j.[String]"
        rs.Open(strSQL, conn)
        While Not rs.EOF And Not rs.BOF
            If Not rs.Fields(1).Value = "                                       " Then
                If strGUID = "" Then
                    strGUID = "," & rs.Fields(0).Value & ","
                Else
                    ' The target and param passes append an ID only if ",id," is not already in
                    ' the list; the client pass appends without this check.
                    If InStr(strGUID, "," & rs.Fields(0).Value & ",") = 0 Then strGUID = strGUID & rs.Fields(0).Value & ","
                End If
            End If
            rs.MoveNext()
        End While
        rs.Close()
        strSQL = "select a.[ParamGUID], o.[String] from lfLogs a inner join lfString n on a.[Param] = n.[ID] inner join lfGUID o on a.[ParamGUID] = o.[ID] where n.[String] = '" & strSafeName & "' or o.[String] = '" & strSafeName & "' group by a.[ParamGUID], o.[String]"
        rs.Open(strSQL, conn)
        While Not rs.EOF And Not rs.BOF
            If Not rs.Fields(1).Value = "                                       " Then
                If strGUID = "" Then
                    strGUID = "," & rs.Fields(0).Value & ","
                Else
                    If InStr(strGUID, "," & rs.Fields(0).Value & ",") = 0 Then strGUID = strGUID & rs.Fields(0).Value & ","
                End If
            End If
            rs.MoveNext()
        End While
        rs.Close()
        rs = Nothing
        GetGUID = strGUID
        Finally
            conn.Close()
            conn = Nothing
        End Try
    End Function
#End Region

#Region " Return DomainID for Domain "
    Private Function GetDomainID(ByVal strDomain)
        Dim conn
        conn = CreateObject("ADODB.Connection")
        conn.Open(DSN)
        Dim rs
        rs = CreateObject("ADODB.Recordset")
        Dim sql
        ' Quotes in the domain are doubled; a domain with no matching row returns 0.
        sql = "select top 1 ID from lfLimited where String = '" & Replace(strDomain, "'", "''") & "'"
        rs.Open(sql, conn)
        If Not rs.EOF And Not rs.BOF Then
            GetDomainID = rs.Fields(0).Value
        Else
            GetDomainID = 0
        End If
        rs.Close()
        rs = Nothing
        conn.Close()
        conn = Nothing
    End Function
#End Region

#Region " Returns next startup date and time "
    Private Function CheckNextGetStats(ByVal dtTime As Date)
        Dim conn
        conn = CreateObject("ADODB.Connection")
        conn.Open(DSN)
        Dim rs
        rs = CreateObject("ADODB.Recordset")
        Dim sql
        sql = "select top 1 TStamp from lfConfig where Name = 'RestartController' order by id desc"
        rs.Open(sql, conn)
        If Not rs.EOF And Not rs.BOF Then
            ' The newest RestartController row's TStamp is returned and then every
            ' RestartController row is deleted, so later calls return dtTime until a new row is
            ' added.
            CheckNextGetStats = rs.Fields(0).Value
            rs.Close()
            ' Opening a recordset with a DELETE statement executes the delete; no rows are read
            ' back.
            rs.Open("delete from lfConfig where Name = 'RestartController'", conn)
        Else
            CheckNextGetStats = dtTime
            rs.Close()
        End If
        rs = Nothing
        conn.Close()
        conn = Nothing
    End Function
#End Region

End Class
