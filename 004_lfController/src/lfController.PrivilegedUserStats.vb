' Builds per-name activity statistics for alert rows: each method counts matching log rows for a
' name over the last 7 days and the last 1 day, then writes both counts with database timestamps
' into the lfAlerts row given by ID. The owner's "Control" value decides whether the counts are
' limited to directory names ending in the owner's BaseDN. Each method opens its own ADODB
' connection from DSN and reuses one Recordset object for every query, closing it between opens.
' GeneratePrivUserStats13 may move the connection to another database for counting, and returns to
' DSN before the update.
Imports System.ServiceProcess
Imports System.Configuration.Install
Imports System.Net.Mail
Imports System.Runtime.InteropServices
Imports Microsoft.Win32

Partial Public Class lfController
    Inherits System.ServiceProcess.ServiceBase

    ''' <summary>
    ''' Sums three sources for each window: lfLogs rows where the name is the Client, Target or
    ''' Param string; lfLogins rows where it is the Client; and lfEventLogsNS usernames ending in a
    ''' backslash followed by the name. Of the parameters, only intID, strName and intOwnerID are
    ''' read.
    ''' </summary>
    Private Function GeneratePrivUserStats12(ByRef intID As Integer, ByRef strName As String, ByRef intSuppression As Integer, ByRef strEMail As String, _
        ByRef intLastProcessed As Long, ByRef intOwnerID As Integer, ByRef intSeverity As Short, ByRef strAlertCategory As String, _
        ByRef strColor As String, ByRef intLogCount As Integer, ByRef strCommand As String)

        Dim cnnAlert
        Dim rstDN
        Dim CurrentDateTime As DateTime
        Dim LastProcessedDateTime As DateTime

        Dim ENABLESERVERADMIN As Short
        Dim strSQL As String
        Dim intTotalLogMins As Integer
        Dim intTotal24Logs As Integer
        Dim strBaseDN As String
        Dim strSafeName As String

        ' Control values 0, 1 and 4 select the unfiltered queries. Any other value adds LIKE
        ' '%BaseDN' suffix filters on the DN columns.
        ENABLESERVERADMIN = GetAccountInfo(intOwnerID, "Control")
        ' Doubling apostrophes keeps them inside the SQL string literal, so O'Brien becomes
        ' O''Brien.
        strBaseDN = Replace(GetAccountInfo(intOwnerID, "BaseDN"), "'", "''")
        strSafeName = Replace(strName, "'", "''")

        cnnAlert = CreateObject("ADODB.Connection")
        Call cnnAlert.Open(DSN)
        rstDN = CreateObject("ADODB.Recordset")

        ' The time comes from the database server rather than the local clock, so it lines up with
        ' the GETUTCDATE() windows used in the queries.
        Call rstDN.Open("select GETUTCDATE()", cnnAlert)
        CurrentDateTime = rstDN.Fields(0).Value
        Call rstDN.Close()

        If ENABLESERVERADMIN = 0 Or ENABLESERVERADMIN = 1 Or ENABLESERVERADMIN = 4 Then
            ' In SQL Server, GETUTCDATE() - 7 subtracts seven days. The window is a rolling 168
            ' hours with a strict '>' comparison. The inner joins to all four lfDN columns mean a
            ' row is counted only when every DN ID resolves, even in this unfiltered branch.
            strSQL = "select count(*) from lfLogs a inner join lfString b on a.[Client] = b.[ID] inner join lfString g on a.[Target] = g.[ID] inner join lfString h on a.[Param] = h.[ID] inner join lfDN c on a.[ClientDN] = c.[ID] inner join lfDN d on a.[TargetDN] = d.[ID] inner join lfDN e on a.[TargetODN] = e.[ID] inner join lfDN f on a.[ParamDN] = f.[ID] where (b.[String] = '" & strSafeName & "' or g.[String] = '" & strSafeName & "' or h.[String] = '" & strSafeName & "') and a.[TimeGenerated] > GETUTCDATE() - 7"
        Else
            ' A row passes if any one of the four DN strings ends with the base DN. For example,
            ' base 'DC=x' matches 'CN=a,DC=x'.
            strSQL = "select count(*) from lfLogs a inner join lfString b on a.[Client] = b.[ID] inner join lfString g on a.[Target] = g.[ID] inner join lfString h on a.[Param] = h.[ID] inner join lfDN c on a.[ClientDN] = c.[ID] inner join lfDN d on a.[TargetDN] = d.[ID] inner join lfDN e on a.[TargetODN] = e.[ID] inner join lfDN f on a.[ParamDN] = f.[ID] where (b.[String] = '" & strSafeName & "' or g.[String] = '" & strSafeName & "' or h.[String] = '" & strSafeName & "') and (c.[String] like '%" & strBaseDN & "' or d.[String] like '%" & strBaseDN & "' or e.[String] like '%" & strBaseDN & "' or f.[String] like '%" & strBaseDN & "') and a.[TimeGenerated] > GETUTCDATE() - 7"
        End If
        Call rstDN.Open(strSQL, cnnAlert)
        intTotalLogMins = rstDN.Fields(0).Value
        Call rstDN.Close()

        If ENABLESERVERADMIN = 0 Or ENABLESERVERADMIN = 1 Or ENABLESERVERADMIN = 4 Then
            strSQL = "select count(*) from lfLogins a inner join lfString b on a.[Client] = b.[ID] inner join lfDN c on a.[ClientDN] = c.[ID] inner join lfDN d on a.[ComputerDN] = d.[ID] where b.[String] = '" & strSafeName & "' and a.[TimeGenerated] > GETUTCDATE() - 7"
        Else
            strSQL = "select count(*) from lfLogins a inner join lfString b on a.[Client] = b.[ID] inner join lfDN c on a.[ClientDN] = c.[ID] inner join lfDN d on a.[ComputerDN] = d.[ID] where b.[String] = '" & strSafeName & "' and (c.[String] like '%" & strBaseDN & "' or d.[String] like '%" & strBaseDN & "') and a.[TimeGenerated] > GETUTCDATE() - 7"
        End If

        Call rstDN.Open(strSQL, cnnAlert)
        ' Login counts are added to the lfLogs count, so intTotalLogMins holds a combined 7-day
        ' total.
        intTotalLogMins = intTotalLogMins + rstDN.Fields(0).Value
        Call rstDN.Close()

        ' This source is filtered only by name, whatever the Control value. '%\name' matches any
        ' prefix that ends in a backslash, such as a domain-qualified user name.
        strSQL = "select count(*) from lfEventLogsNS a inner join lfString b on a.[Username] = b.[ID] where b.[String] like '%\" & strSafeName & "' and a.[TimeGenerated] > GETUTCDATE() - 7"
        Call rstDN.Open(strSQL, cnnAlert)
        intTotalLogMins = intTotalLogMins + rstDN.Fields(0).Value
        Call rstDN.Close()

        ' A second server timestamp is taken after the 7-day counts, so it can be later than
        ' CurrentDateTime. It is stored with the 24-hour count.
        Call rstDN.Open("select GETUTCDATE()", cnnAlert)
        LastProcessedDateTime = rstDN.Fields(0).Value
        Call rstDN.Close()

        ' These are the same query shapes as above, with the window reduced to one day.
        If ENABLESERVERADMIN = 0 Or ENABLESERVERADMIN = 1 Or ENABLESERVERADMIN = 4 Then
            strSQL = "select count(*) from lfLogs a inner join lfString b on a.[Client] = b.[ID] inner join lfString g on a.[Target] = g.[ID] inner join lfString h on a.[Param] = h.[ID] inner join lfDN c on a.[ClientDN] = c.[ID] inner join lfDN d on a.[TargetDN] = d.[ID] inner join lfDN e on a.[TargetODN] = e.[ID] inner join lfDN f on a.[ParamDN] = f.[ID] where (b.[String] = '" & strSafeName & "' or g.[String] = '" & strSafeName & "' or h.[String] = '" & strSafeName & "') and a.[TimeGenerated] > GETUTCDATE() - 1"
        Else
            strSQL = "select count(*) from lfLogs a inner join lfString b on a.[Client] = b.[ID] inner join lfString g on a.[Target] = g.[ID] inner join lfString h on a.[Param] = h.[ID] inner join lfDN c on a.[ClientDN] = c.[ID] inner join lfDN d on a.[TargetDN] = d.[ID] inner join lfDN e on a.[TargetODN] = e.[ID] inner join lfDN f on a.[ParamDN] = f.[ID] where (b.[String] = '" & strSafeName & "' or g.[String] = '" & strSafeName & "' or h.[String] = '" & strSafeName & "') and (c.[String] like '%" & strBaseDN & "' or d.[String] like '%" & strBaseDN & "' or e.[String] like '%" & strBaseDN & "' or f.[String] like '%" & strBaseDN & "') and a.[TimeGenerated] > GETUTCDATE() - 1"
        End If

        Call rstDN.Open(strSQL, cnnAlert)
        intTotal24Logs = rstDN.Fields(0).Value
        Call rstDN.Close()

        If ENABLESERVERADMIN = 0 Or ENABLESERVERADMIN = 1 Or ENABLESERVERADMIN = 4 Then
            strSQL = "select count(*) from lfLogins a inner join lfString b on a.[Client] = b.[ID] inner join lfDN c on a.[ClientDN] = c.[ID] inner join lfDN d on a.[ComputerDN] = d.[ID] where b.[String] = '" & strSafeName & "' and a.[TimeGenerated] > GETUTCDATE() - 1"
        Else
            strSQL = "select count(*) from lfLogins a inner join lfString b on a.[Client] = b.[ID] inner join lfDN c on a.[ClientDN] = c.[ID] inner join lfDN d on a.[ComputerDN] = d.[ID] where b.[String] = '" & strSafeName & "' and (c.[String] like '%" & strBaseDN & "' or d.[String] like '%" & strBaseDN & "') and a.[TimeGenerated] > GETUTCDATE() - 1"
        End If

        Call rstDN.Open(strSQL, cnnAlert)
        intTotal24Logs = intTotal24Logs + rstDN.Fields(0).Value
        Call rstDN.Close()

        strSQL = "select count(*) from lfEventLogsNS a inner join lfString b on a.[Username] = b.[ID] where b.[String] like '%\" & strSafeName & "' and a.[TimeGenerated] > GETUTCDATE() - 1"
        Call rstDN.Open(strSQL, cnnAlert)
        intTotal24Logs = intTotal24Logs + rstDN.Fields(0).Value
        Call rstDN.Close()

        ' Each column receives 'count[LCBR]time'. For example, a 24-hour count of 5 and a 7-day
        ' count of 42 give AlertCategory '5[LCBR]…' and LastRun '42[LCBR]…'. The DateTime is
        ' concatenated with the default VB string conversion, so its text format follows the
        ' current culture. The update returns no rows, so the recordset is not closed.
        Call rstDN.Open("update lfAlerts set AlertCategory = '" & intTotal24Logs & "[LCBR]" & LastProcessedDateTime & "', LastRun = '" & intTotalLogMins & "[LCBR]" & CurrentDateTime & "' where ID = " & intID, cnnAlert)

        rstDN = Nothing

        ' Closing the connection ends the work. No value is assigned to the function result.
        Call cnnAlert.Close()

        cnnAlert = Nothing

    End Function

    ''' <summary>
    ''' This variant counts only lfLogs rows where the name is the Client, joined to ClientDN. It
    ''' has no Target, Param, login or lfEventLogsNS counts.
    ''' </summary>
    Private Function GeneratePrivUserStats13(ByRef intID As Integer, ByRef strName As String, ByRef intSuppression As Integer, ByRef strEMail As String, _
        ByRef intLastProcessed As Long, ByRef intOwnerID As Integer, ByRef intSeverity As Short, ByRef strAlertCategory As String, _
        ByRef strColor As String, ByRef intLogCount As Integer, ByRef strCommand As String)

        Dim cnnAlert
        Dim rstDN
        Dim CurrentDateTime As DateTime
        Dim LastProcessedDateTime As DateTime

        Dim ENABLESERVERADMIN As Short
        Dim strSQL As String
        Dim intTotalLogMins As Integer
        Dim intTotal24Logs As Integer
        Dim strBaseDN As String
        Dim strSafeName As String
        ' A result of 1 makes the counting queries run against the lfEventsSQL database.
        Dim intSQLDB As Short = SQLDBCheck("lfEventsSQL")

        ENABLESERVERADMIN = GetAccountInfo(intOwnerID, "Control")
        strBaseDN = Replace(GetAccountInfo(intOwnerID, "BaseDN"), "'", "''")
        strSafeName = Replace(strName, "'", "''")

        cnnAlert = CreateObject("ADODB.Connection")
        Call cnnAlert.Open(DSN)
        rstDN = CreateObject("ADODB.Recordset")

        If intSQLDB = 1 Then
            Call cnnAlert.Close()
            ' The switch works by text replacement in DSN. If DSN does not contain
            ' "DATABASE=lfEvents", the connection simply reopens the same database.
            Call cnnAlert.Open(Replace(DSN, "DATABASE=lfEvents", "DATABASE=lfEventsSQL"))
        End If

        Call rstDN.Open("select GETUTCDATE()", cnnAlert)
        CurrentDateTime = rstDN.Fields(0).Value
        Call rstDN.Close()

        If ENABLESERVERADMIN = 0 Or ENABLESERVERADMIN = 1 Or ENABLESERVERADMIN = 4 Then
            strSQL = "select count(*) from lfLogs a inner join lfString b on a.[Client] = b.[ID] inner join lfDN c on a.[ClientDN] = c.[ID] where b.[String] = '" & strSafeName & "' and a.[TimeGenerated] > GETUTCDATE() - 7"
        Else
            ' When filtering, only the client's DN must end with the base DN.
            strSQL = "select count(*) from lfLogs a inner join lfString b on a.[Client] = b.[ID] inner join lfDN c on a.[ClientDN] = c.[ID] where b.[String] = '" & strSafeName & "' and c.[String] like '%" & strBaseDN & "' and a.[TimeGenerated] > GETUTCDATE() - 7"
        End If
        Call rstDN.Open(strSQL, cnnAlert)
        intTotalLogMins = rstDN.Fields(0).Value
        Call rstDN.Close()

        ' As in the other method, this later timestamp goes with the 24-hour count.
        Call rstDN.Open("select GETUTCDATE()", cnnAlert)
        LastProcessedDateTime = rstDN.Fields(0).Value
        Call rstDN.Close()

        If ENABLESERVERADMIN = 0 Or ENABLESERVERADMIN = 1 Or ENABLESERVERADMIN = 4 Then
            strSQL = "select count(*) from lfLogs a inner join lfString b on a.[Client] = b.[ID] inner join lfDN c on a.[ClientDN] = c.[ID] where b.[String] = '" & strSafeName & "' and a.[TimeGenerated] > GETUTCDATE() - 1"
        Else
            strSQL = "select count(*) from lfLogs a inner join lfString b on a.[Client] = b.[ID] inner join lfDN c on a.[ClientDN] = c.[ID] where b.[String] = '" & strSafeName & "' and c.[String] like '%" & strBaseDN & "' and a.[TimeGenerated] > GETUTCDATE() - 1"
        End If
        Call rstDN.Open(strSQL, cnnAlert)
        intTotal24Logs = rstDN.Fields(0).Value
        Call rstDN.Close()

        ' Reopening DSN makes the update below target lfAlerts in the main database instead of
        ' lfEventsSQL.
        If intSQLDB = 1 Then
            Call cnnAlert.Close()
            Call cnnAlert.Open(DSN)
        End If

        ' The storage layout matches GeneratePrivUserStats12: the 24-hour count and time go in
        ' AlertCategory, and the 7-day count and time go in LastRun.
        Call rstDN.Open("update lfAlerts set AlertCategory = '" & intTotal24Logs & "[LCBR]" & LastProcessedDateTime & "', LastRun = '" & intTotalLogMins & "[LCBR]" & CurrentDateTime & "' where ID = " & intID, cnnAlert)

        rstDN = Nothing

        Call cnnAlert.Close()

        cnnAlert = Nothing

    End Function

End Class
