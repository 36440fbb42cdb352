Imports System
Imports System.ServiceProcess
Imports System.ComponentModel
Imports System.Configuration.Install
Imports System.Data
Imports System.Data.Odbc
Imports System.Data.ODBC.OdbcConnection
Imports System.Data.SqlClient
Imports System.Net.Mail
Imports System.Security.Cryptography
Imports System.Web.Mail

Partial Public Class lfController
    Inherits System.ServiceProcess.ServiceBase
    
#Region "Alert Type"
    ''' <summary>
    ''' Checks one syslog alert rule: it reads the rule's filters from lfAlerts, collects syslog
    ''' rows newer than intLastProcessed in time order, and formats each into text. When at least
    ''' intLogCount rows are formatted, it raises a message, sends e-mail and may run a script.
    ''' Every run that reaches the end moves LastProcessed and NextRun forward.
    ''' </summary>
    Private Function GenerateAlertType6(ByRef intID As Integer, ByRef strName As String, ByRef intSuppression As Integer, ByRef strEMail As String, ByRef intLastProcessed As Long, ByRef intOwnerID As Integer, ByRef intSeverity As Int16, ByRef strAlertCategory As String, ByRef strColor As String, ByRef intLogCount As Integer, ByRef strCommand As String)
        Dim rstLogs As Object
        Dim rstAlerts As Object
        Dim cnnEvents As Object
        Dim cnnSyslog As Object
        Dim intCount As Integer
        Dim intField As Int16
        Dim intOutputFields() As Int16 = {1, 1, 1, 0, 0, 0, 0, 0, 0, 0, 0, 0, 1, 1, 0, 0, 0, 1, 1}
        ' Indexes match the column order of the lfAlerts query below. Index 8 maps the rule's
        ' Target to the host string, and 17 and 18 map ClientDNCE and TargetDNCE to Facility and
        ' Priority.
        Dim strFields() As String = {"", "", "", "", "", "", "", "", "b.[String]", "", "", "", "", "", "", "", "", "a.[Facility]", "a.[Priority]"}
        Dim strSelect As String
        Dim strAlertData As String
        Dim intOwnerType As Int16 = GetAccountInfo(intOwnerID, "Control")
        ' The upper bound is fixed once, before querying. It serves both as the query limit and as
        ' the new LastProcessed, so rows above it are left for the next run.
        Dim lngHighestProcessed As Long = GetLastSyslogID(Now, 0, 0, intLastProcessed)
        Dim strFilters As String
        Dim strFiltersInclude As String

        Try
        cnnEvents = CreateObject("ADODB.Connection")
        cnnEvents.Open(DSN)
        rstAlerts = CreateObject("ADODB.Recordset")

        cnnSyslog = CreateObject("ADODB.Connection")
        ' The syslog database is reached by swapping the DATABASE part of the same DSN. Replace
        ' matches case exactly, so a DSN spelled differently keeps pointing at lfEvents.
        cnnSyslog.Open(Replace(DSN, "DATABASE=lfEvents", "DATABASE=lfEventsSyslog"))
        rstLogs = CreateObject("ADODB.Recordset")

        Dim strWebsite As String = GetSystem("WebServer")

        If InStr(1, strWebsite, "https://", CompareMethod.Text) = 0 And InStr(1, strWebsite, "http://", CompareMethod.Text) = 0 Then
            strWebsite = "http://" & strWebsite
        End If

        ' Blank placeholders keep each column at a fixed index: 3 is the time, 8 the host, 16 the
        ' row ID, 17 the facility, 18 the priority and 19 the message text.
        strSelect = "select a.[ID], 0, 0, a.[TimeGenerated], '', '', '', '', b.[String], '', '', '', '', '', '', '', a.[ID], a.[Facility], a.[Priority], c.[String] " & "from lfSyslog a " & "inner join lfString b on a.[Host] = b.[ID] " & "inner join lfMessageNS c on a.[Message] = c.[ID]"

        Dim strOrderBy As String = " order by a.[TimeGenerated] asc"
        Dim strSQL As String

        strSQL = "select a.[SorF], a.[EventID], a.[Agent], a.[Description], a.[Client], a.[ClientDomain], a.[ClientGUID], a.[ClientDN], a.[Target], a.[TargetDomain], a.[TargetGUID], a.[TargetDN], a.[TargetObjectType], a.[Attribute], a.[Param], a.[ParamGUID], a.[ParamDN], a.[ClientDNCE], a.[TargetDNCE] " & _
                 "from lfAlerts a where a.[ID] = " & intID
        rstAlerts.Open(strSQL, cnnEvents)

        ' With no rule row, only the ID range filters the syslog rows.
        If Not rstAlerts.BOF And Not rstAlerts.EOF Then
            intField = 8
            ' An empty Target adds no host condition. Quotes are doubled so the host stays one
            ' literal.
            If rstAlerts.Fields(intField).Value <> "" Then
                strFilters = strFilters & " and " & strFields(intField) & " = '" & Replace(rstAlerts.Fields(intField).Value, "'", "''") & "'"
            End If

            intField = 17
            ' Facility and priority conditions always apply when the rule row exists, as unquoted
            ' numbers.
            strFilters = strFilters & " and " & strFields(intField) & " = " & CLng(rstAlerts.Fields(intField).Value)

            intField = 18
            strFilters = strFilters & " and " & strFields(intField) & " = " & CLng(rstAlerts.Fields(intField).Value)
        End If

        rstAlerts.Close()

        ' Get every item after the last processed.
        strFilters = " where a.[ID] > " & intLastProcessed & " and a.[ID] <= " & lngHighestProcessed & strFilters

        strSQL = strSelect & strFiltersInclude & strFilters & GetContainsString(intID, "c.[String]") & strOrderBy

        rstLogs.Open(strSQL, cnnSyslog)

        ' Only owner types 0, 1, 4 and 10 produce text and raise intCount. For other owners
        ' strAlertData stays empty, so the run only advances the rule.
        Do While Not rstLogs.EOF And Not rstLogs.BOF
            If intOwnerType = 0 Or intOwnerType = 1 Or intOwnerType = 4 Or intOwnerType = 10 Then
                intCount = intCount + 1

                If strAlertData <> "" Then strAlertData = strAlertData & vbCrLf

                strAlertData = strAlertData & "Full Details: " & strWebsite & GetSystem("LogClarityLocation") & "detail3.asp?id=" & rstLogs.Fields(16).Value & vbCrLf
                ' The stored time is shifted by the owner's time zone plus the DST offset, in
                ' hours. For example, 14:00 with zone -5 and DST 1 shows 10:00.
                strAlertData = strAlertData & "Time: " & CDate(DateAdd("h", GetAccountInfo(intOwnerID, "TimeZone") + GetDSTOffset(intOwnerID), rstLogs.Fields(3).Value)) & vbCrLf
                strAlertData = strAlertData & "Computer: " & rstLogs.Fields(8).Value & vbCrLf
                strAlertData = strAlertData & "Facility: " & rstLogs.Fields(17).Value & vbCrLf
                strAlertData = strAlertData & "Priority: " & rstLogs.Fields(18).Value & vbCrLf
                strAlertData = strAlertData & "Message: " & vbCrLf & rstLogs.Fields(19).Value & vbCrLf


            End If

            rstLogs.MoveNext()
        Loop

        rstLogs.Close()

        ' NextRun is now plus intSuppression minutes, so 15 schedules the rule 15 minutes ahead.
        If strAlertData = "" Then
            rstAlerts.Open("update lfAlerts set LastRun = GETDATE()," & "NextRun = '" & DateAdd("n", intSuppression, Now) & "'," & "LastProcessed = " & lngHighestProcessed & " where ID = " & intID, cnnEvents)
        Else
            strAlertData = "Go to Alert Configuration & Description: " & strWebsite & GetSystem("LogClarityLocation") & "alertmanage.asp?id=" & intID & vbCrLf & vbCrLf & strAlertData
            ' Compare syslog entry count with rule count
            If intCount >= intLogCount Then
                ' Send an alert
                Dim strDescription As String
                Dim intTicket As Integer

                Try
                    strDescription = "Alert Message Summary: " & intCount & " event(s) occurred within " & intSuppression & " minute(s). Links below indicate the quantity of unique events that occurred based on the alert settings and the interval set for the alert. To reduce the number of alert messages for this event you may increase the interval for this alert within the alert set up area." & vbCrLf & vbCrLf & strAlertData

                    ' intTicket starts at 0 and becomes 3 only when an e-mail address is set,
                    ' before it is handed to Messages.
                    If Trim(strEMail) = "" Then
                        strVKey = Messages(intOwnerID, "Alert Triggered: " & strName, strDescription, intSeverity, strAlertCategory, strColor, intTicket)
                    Else
                        intTicket = 3
                        strVKey = Messages(intOwnerID, "Alert Triggered: " & strName, strDescription, intSeverity, strAlertCategory, strColor, intTicket)
                    End If
                Catch emailEx As Exception
                End Try

                Dim strAppend As String
                ' The alert manager link uses strVKey as Messages left it. If Messages threw, the
                ' error is swallowed and the key keeps its earlier value.
                strAppend = "Go to Alert Manager: " & strWebsite & GetSystem("LogClarityLocation") & "alertdetail.asp?key=" & strVKey & vbCrLf & vbCrLf

                strAlertData = strAppend & strAlertData

                Dim strAlertDescription As String
                strAlertDescription = "Alert Message Summary: " & intCount & " event(s) occurred within " & intSuppression & " minute(s). Links below indicate the quantity of unique events that occurred based on the alert settings and the interval set for the alert. To reduce the number of alert messages for this event you may increase the interval for this alert within the alert set up area." & vbCrLf & vbCrLf & strAlertData
                ' The ticket line shows intTicket's value after the Messages call.
                Dim strTickets As String = "Ticket Number: " & intTicket & vbCrLf & vbCrLf

                strAlertDescription = strTickets & strAlertDescription

                Try
                    ' EmailSend runs even with a blank address. Its errors are swallowed so the
                    ' command and the lfAlerts update still happen.
                    EmailSend(strEMail, "Alert Triggered: " & strName, strAlertDescription, 2)
                Catch emailEx As Exception
                End Try

                'Adding Run Command
                Try
                    If strCommand <> "" Then
                        ' strCommand is passed to cscript.exe as its argument string.
                        Process.Start("cscript.exe", strCommand)
                    End If
                Catch ex As Exception
                End Try
            End If

            rstAlerts.Open("update lfAlerts set LastRun = GETDATE()," & "NextRun = '" & DateAdd("n", intSuppression, Now) & "'," & "LastProcessed = " & lngHighestProcessed & " where ID = " & intID, cnnEvents)
        End If

        Finally
            ' Each object is closed only if it was created and is still open, since rstAlerts is
            ' reused for the update statements and may already be closed.
            If Not rstLogs Is Nothing AndAlso rstLogs.State <> 0 Then rstLogs.Close()
            If Not rstAlerts Is Nothing AndAlso rstAlerts.State <> 0 Then rstAlerts.Close()
            rstAlerts = Nothing
            If Not cnnEvents Is Nothing AndAlso cnnEvents.State <> 0 Then cnnEvents.Close()
            cnnEvents = Nothing
            rstLogs = Nothing
            If Not cnnSyslog Is Nothing AndAlso cnnSyslog.State <> 0 Then cnnSyslog.Close()
            cnnSyslog = Nothing
        End Try
    End Function
#End Region

End Class
