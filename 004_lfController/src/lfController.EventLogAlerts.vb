' Checks one event-log alert against newly stored events and, when enough of them match, raises a
' message, emails it and can run a script. GenerateAlertType5 reads the alert's filter values from
' lfAlerts and turns them into a where clause. It then queries lfEventlogsNS rows whose ID falls
' after the alert's last processed ID, up to the newest ID found at the start. Matching rows
' become a text body, and the alert's LastRun, NextRun and LastProcessed are written back. One
' ADODB connection is opened first and closed in the Finally block, and one recordset object is
' reused for every statement.
Option Strict Off
Option Explicit On
Imports System.Web.Mail
Imports System.Data.SqlClient
Imports System.Math
Partial Public Class lfController
	Inherits System.ServiceProcess.ServiceBase

    ''' <summary>
    ''' intLastProcessed is the highest event ID already handled, intSuppression is in minutes and
    ''' sets NextRun, and intLogCount is the least number of counted events needed before anything
    ''' is sent.
    ''' </summary>
    Private Function GenerateAlertType5(ByRef intID As Integer, ByRef strName As String, ByRef intSuppression As Integer, ByRef strEMail As String, ByRef intLastProcessed As Long, ByRef intOwnerID As Integer, ByRef intSeverity As Short, ByRef strAlertCategory As String, ByRef strColor As String, ByRef intLogCount As Integer, ByRef strCommand As String)

        Dim iLoop As Short
        Dim strWhere As String
        Dim intTicket, intHitCount As Integer
        Dim lNewLast As Long
        Dim strMessage, strQuery, strQueryCheck, strOrder As String
        Dim rsAlert, cnAlert As Object
        Dim strEventStatus As String
        Dim lStart As Long
        Dim strEmailMessage As String
        Dim strWebServer As String
        Dim intAlertOverride As Short

        Dim bolExceptEventComputer As Short


        ' A 1 marks a filter compared as a number and a 0 marks one compared as a quoted string;
        ' only indices 0 to 12 are ever read.
        Dim aFilterArray(16) As Short
        aFilterArray(0) = 1
        aFilterArray(1) = 1
        aFilterArray(2) = 1
        aFilterArray(3) = 0
        aFilterArray(4) = 0
        aFilterArray(5) = 0
        aFilterArray(6) = 0
        aFilterArray(7) = 0
        aFilterArray(8) = 0
        aFilterArray(9) = 0
        aFilterArray(10) = 0
        aFilterArray(11) = 0
        aFilterArray(12) = 1
        aFilterArray(13) = 1
        aFilterArray(14) = 0
        aFilterArray(15) = 0
        aFilterArray(16) = 0

        ' Position i names the event-query column that filters on column i of the lfAlerts query
        ' below; the empty entries are never used by the loop.
        Dim aFilterField(16) As String
        aFilterField(0) = "a.[EntryType]"
        aFilterField(1) = "a.[EventID]"
        aFilterField(2) = "a.[Agent]"
        aFilterField(3) = ""
        aFilterField(4) = "f.[String]"
        aFilterField(5) = ""
        aFilterField(6) = ""
        aFilterField(7) = "d.[String]"
        aFilterField(8) = "j.[String]"
        aFilterField(9) = ""
        aFilterField(10) = ""
        aFilterField(11) = "e.[String]"
        aFilterField(12) = "a.[LogDisplayName]"
        aFilterField(13) = ""
        aFilterField(14) = ""
        aFilterField(15) = ""
        aFilterField(16) = ""

        ' Events are counted and described only when this value is 0, 1 or 4; for any other value
        ' nothing is sent, yet LastProcessed still advances.
        intAlertOverride = GetAccountInfo(intOwnerID, "Control")

        ' This is the upper bound of the ID window; since LastProcessed is later set to it, rows
        ' with a higher ID are left for the next run.
        lNewLast = GetLastEventLogsNSID(Now, 0, 0, intLastProcessed)

        cnAlert = CreateObject("ADODB.Connection")
        cnAlert.Open(DSN)
        Try

        rsAlert = CreateObject("ADODB.Recordset")

        strWebServer = GetSystem("WebServer")
        If InStr(1, strWebServer, "https://", CompareMethod.Text) = 0 And InStr(1, strWebServer, "http://", CompareMethod.Text) = 0 Then
            strWebServer = "http://" & strWebServer
        End If

        ' Later code reads the columns by position: 0 IndexNumber, 1 EntryType, 2 EventID, 3
        ' TimeGenerated, 5 user, 8 computer, 13 log name, 16 ID, 17 message. The empty-string
        ' columns hold those positions.
        strQuery = "select a.[IndexNumber], a.[EntryType], a.[EventID], a.[TimeGenerated], '', f.[String], '', d.[String], j.[String], '', e.[String], '', '', c.[String], '', '', a.[ID], g.[String] from lfEventlogsNS a inner join lfString f on a.[UserName] = f.[ID] inner join lfLimited d on a.[Source] = d.[ID] inner join lfString j on a.[Computer] = j.[ID] inner join lfLimited e on a.[Category] = e.[ID] inner join lfLimited c on a.[LogDisplayName] = c.[ID] inner join lfMessageNS g on a.[Message] = g.[ID]"
        strOrder = " order by a.[TimeGenerated] asc, a.[IndexNumber] asc"

        strQueryCheck = "select a.[SorF], a.[EventID], a.[Agent], a.[Description], a.[Client], a.[ClientDomain], a.[ClientGUID], a.[ClientDN], a.[Target], a.[TargetDomain], a.[TargetGUID], a.[TargetDN], a.[TargetObjectType], a.[Attribute], a.[Param], a.[ParamGUID], a.[ParamDN] from lfAlerts a where a.[ID] = " & intID
        rsAlert.Open(strQueryCheck, cnAlert)

        ' When no alert row is found, no field filters are added, so only the ID window and the
        ' contains filter apply.
        If Not rsAlert.BOF And Not rsAlert.EOF Then
            For iLoop = 0 To 12
                ' Indices 3, 5, 6, 9 and 10 have no event column and are skipped, which leaves 0,
                ' 1, 2, 4, 7, 8, 11 and 12.
                If Not iLoop = 3 And Not iLoop = 5 And Not iLoop = 6 And Not iLoop = 9 And Not iLoop = 10 Then
                    If aFilterArray(iLoop) = 0 Then
                        ' An empty text value means no filter; quotes are doubled, so O'Neil gives
                        ' = 'O''Neil'.
                        If rsAlert.Fields(iLoop).Value <> "" Then
                            strWhere = strWhere & " and " & aFilterField(iLoop) & " = '" & Replace(rsAlert.Fields(iLoop).Value, "'", "''") & "'"
                        End If
                    Else
                        ' A zero means no filter; otherwise the value is cast to Long, so an
                        ' EventID of 4625 adds " and a.[EventID] = 4625".
                        If rsAlert.Fields(iLoop).Value <> 0 Then
                            strWhere = strWhere & " and " & aFilterField(iLoop) & " = " & CStr(CLng(rsAlert.Fields(iLoop).Value))
                        End If
                    End If
                End If
            Next iLoop
        End If

        rsAlert.Close()

        ' The ID window goes first so that the gathered " and ..." terms follow a valid where;
        ' with last 100 and new 250, IDs 101 to 250 are selected.
        strWhere = " where a.[ID] > " & intLastProcessed & " and a.[ID] <= " & lNewLast & strWhere

        '---------------------------
        ' Construct Query
        '---------------------------

        ' get entries to alert on
        strQuery = strQuery & strWhere & GetContainsString(intID, "g.[String]") & strOrder

        rsAlert.Open(strQuery, cnAlert)

        ' process entries in order from oldest to newest
        Do While Not rsAlert.EOF And Not rsAlert.BOF

            If intAlertOverride = 0 Or intAlertOverride = 1 Or intAlertOverride = 4 Then
                ' Every row counts toward the threshold, even a repeated IndexNumber whose details
                ' are not added again.
                intHitCount = intHitCount + 1

                ' get event status text and type for this event log
                If rsAlert.Fields(1).Value = 1 Then
                    strEventStatus = "Error"
                Else
                    If rsAlert.Fields(1).Value = 2 Then
                        strEventStatus = "Warning"
                    Else
                        If rsAlert.Fields(1).Value = 4 Then
                            strEventStatus = "Information"
                        Else
                            If rsAlert.Fields(1).Value = 8 Then
                                strEventStatus = "Success Audit"
                            Else
                                strEventStatus = "Failure Audit"
                            End If
                        End If
                    End If
                End If

                ' lStart holds the previous row's IndexNumber, so rows in a row that share one add
                ' their details once: IndexNumbers 7, 7, 9 give three hits and two detail blocks.
                ' lStart starts at 0, so a first row with IndexNumber 0 adds no details.
                If lStart = rsAlert.Fields(0).Value Then
                    bolExceptEventComputer = 0
                Else
                    bolExceptEventComputer = 1
                    ' The body already ends in a line break, so this leaves a blank line between
                    ' blocks.
                    If strMessage <> "" Then
                        strMessage = strMessage & vbCrLf
                    End If
                End If

                If bolExceptEventComputer = 1 Then
                    strMessage = strMessage & "Full Details: " & strWebServer & GetSystem("LogClarityLocation") & "detail4.asp?id=" & rsAlert.Fields(16).Value & vbCrLf

                    strMessage = strMessage & "Type: " & strEventStatus & vbCrLf
                    strMessage = strMessage & "Event ID " & rsAlert.Fields(2).Value & vbCrLf

                    ' The stored time is moved by the owner's time zone plus the DST offset in
                    ' hours; offsets of -5 and 1 turn 14:00 into 10:00.
                    strMessage = strMessage & "Time: " & CStr(DateAdd("h", GetAccountInfo(intOwnerID, "TimeZone") + GetDSTOffset(intOwnerID), rsAlert.Fields(3).Value)) & vbCrLf

                    strMessage = strMessage & "User: " & rsAlert.Fields(5).Value & vbCrLf
                    strMessage = strMessage & "Computer: " & rsAlert.Fields(8).Value & vbCrLf
                    strMessage = strMessage & "Log Display Name: " & rsAlert.Fields(13).Value & vbCrLf

                    strMessage = strMessage & "Message: " & vbCrLf & Replace(rsAlert.Fields(17).Value, vbCrLf & vbCrLf, vbCrLf) & vbCrLf
                End If
                lStart = rsAlert.Fields(0).Value
            End If

            rsAlert.MoveNext()


        Loop

        rsAlert.Close()

        ' An empty body means no counted rows, yet LastProcessed still moves to lNewLast and
        ' NextRun is set intSuppression minutes ahead.
        If strMessage = "" Then
            'no events
            rsAlert.Open("update lfAlerts set LastRun = GETDATE(),NextRun = '" & DateAdd("n", intSuppression, Now) & "',LastProcessed = " & lNewLast & " where ID = " & intID, cnAlert)
        Else

            strMessage = "Go to Alert Configuration & Description: " & strWebServer & GetSystem("LogClarityLocation") & "alertmanage.asp?id=" & intID & vbCrLf & vbCrLf & strMessage

            ' Below the threshold nothing is sent, but the update after this block still marks
            ' these events as processed.
            If intHitCount >= intLogCount Then

                Try
                    strEmailMessage = "Alert Message Summary: " & CStr(intHitCount) & " event(s) occurred within " & intSuppression & " minute(s). Links below indicate the quantity of unique events that occurred based on the alert settings and the interval set for the alert. To reduce the number of alert messages for this event you may increase the interval for this alert within the alert set up area." & vbCrLf & vbCrLf & strMessage
                    ' With no address, intTicket goes in as 0, otherwise as 3; whatever it holds
                    ' after the call is printed as the ticket number.
                    If Trim(strEMail) = "" Then
                        strVKey = Messages(intOwnerID, "Alert Triggered: " & strName, strEmailMessage, intSeverity, strAlertCategory, strColor, intTicket)
                    Else
                        intTicket = 3
                        strVKey = Messages(intOwnerID, "Alert Triggered: " & strName, strEmailMessage, intSeverity, strAlertCategory, strColor, intTicket)
                    End If
                Catch e As Exception
                End Try

                ' The three prepends build the email top-down in reverse order: ticket number,
                ' summary, Alert Manager link, then the configuration link and event blocks;
                ' strVKey comes from the Messages call.
                strMessage = "Go to Alert Manager: " & strWebServer & GetSystem("LogClarityLocation") & "alertdetail.asp?key=" & strVKey & vbCrLf & vbCrLf & strMessage
                strMessage = "Alert Message Summary: " & CStr(intHitCount) & " event(s) occurred within " & intSuppression & " minute(s). Links below indicate the quantity of unique events that occurred based on the alert settings and the interval set for the alert. To reduce the number of alert messages for this event you may increase the interval for this alert within the alert set up area." & vbCrLf & vbCrLf & strMessage
                strMessage = "Ticket Number: " & intTicket & vbCrLf & vbCrLf & strMessage
                Try
                    ' Send failures are swallowed, so the script still runs and the alert row is
                    ' still updated.
                    EmailSend(strEMail, "Alert Triggered: " & strName, strMessage, 2)
                Catch e As Exception
                End Try

                'run alert script
                Try
                    If Not strCommand = "" Then
                        ' strCommand is the whole argument string for cscript, so it must name the
                        ' script and any arguments.
                        Diagnostics.Process.Start("cscript.exe", strCommand)
                    End If
                Catch e As Exception
                End Try

            End If
            ' The recordset is reused only to run the update, which returns no rows.
            rsAlert.Open("update lfAlerts set LastRun = GETDATE(),NextRun = '" & DateAdd("n", intSuppression, Now) & "',LastProcessed = " & lNewLast & " where ID = " & intID, cnAlert)

        End If
        rsAlert = Nothing

        Finally
        ' This runs even when a step above throws; in that case the update may be skipped, which
        ' leaves LastProcessed unchanged.
        cnAlert.Close()
        cnAlert = Nothing
        End Try
    End Function

End Class
