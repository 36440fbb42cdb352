' Evaluates one stored alert against the log rows added since it last ran. It reads the alert's
' match criteria from lfAlerts and turns them into WHERE clauses and GUID joins over lfLogs.
' Matching rows are then formatted into a plain-text body. If enough rows matched, it raises a
' message through Messages, emails the body with EmailSend and optionally runs a cscript command.
' In every case that completes, it writes back the newest processed log ID and the next run time,
' so the next call starts where this one stopped.
Imports System.Configuration.Install
Imports System.ServiceProcess
Imports System.Security.Cryptography
Imports System.Web.Mail
Imports System.Drawing
Imports System.Net
Imports System.Net.Sockets
Imports System.Runtime.InteropServices
Imports System.Math
Imports VB = Microsoft.VisualBasic

Partial Public Class lfController
    Inherits System.ServiceProcess.ServiceBase

#Region " Process Alert "

    ''' <summary>
    ''' Returns no value; its effect is the alert row update plus any message, email or script.
    ''' intLastProcessed is the lower bound of the ID window, and intLogCount is the minimum number
    ''' of matching rows needed before anything is sent.
    ''' </summary>
    Private Function GenerateAlertType1(ByRef intID As Integer, ByRef strName As String, ByRef intSuppression As Integer, ByRef strEMail As String, ByRef intLastProcessed As Long, ByRef intOwnerID As Integer, ByRef intSeverity As Short, ByRef strAlertCategory As String, ByRef strColor As String, ByRef intLogCount As Integer, ByRef strCommand As String)

        Dim lngCount As Long
        Dim lngTicket As Integer
        Dim intMessageType As Integer
        Dim intExists As Short
        Dim intLastRecord As Long
        Dim intBaseType As Short
        Dim strWebServer As String
        Dim objConnection, objRecordSet As Object
        Dim objException, objException2, objException3 As Exception
        Dim strBaseDN As String

        Dim strAgentType As String
        Dim strSQL As String
        Dim strSQLFrom As String
        Dim strSQLAlert As String
        Dim strSQLWhere As String
        Dim strSQLJoin As String
        Dim strSQLEndJoin As String
        Dim strHTMLBody As String
        Dim strMessage As String


        Dim intFields As Short
        Dim strFields() As String
        ' Per alert column, 0 means an exact string match, skipped when empty. 1 means a numeric
        ' equality, skipped when zero. 2 means a suffix LIKE match, skipped when empty.
        Dim strFieldType(16) As Short
        strFieldType(0) = 1
        strFieldType(1) = 1
        strFieldType(2) = 1
        strFieldType(3) = 0
        strFieldType(4) = 0
        strFieldType(5) = 0
        strFieldType(6) = 0
        strFieldType(7) = 2
        strFieldType(8) = 0
        strFieldType(9) = 0
        strFieldType(10) = 0
        strFieldType(11) = 2
        strFieldType(12) = 1
        strFieldType(13) = 1
        strFieldType(14) = 0
        strFieldType(15) = 0
        strFieldType(16) = 2

        ' Indexes 0 to 16 line up with the columns of the lfAlerts query below. Index 17 is used
        ' only as the second half of the TargetDN test.
        ReDim strFields(17)

        strFields(0) = "a.[SorF]"
        strFields(1) = "a.[EventID]"
        strFields(2) = "a.[Agent]"
        strFields(3) = "b.[String]"
        strFields(4) = "c.[String]"
        strFields(5) = "d.[String]"
        strFields(6) = "e.[String]"
        strFields(7) = "f.[String]"
        strFields(8) = "g.[String]"
        strFields(9) = "h.[String]"
        strFields(10) = "i.[String]"
        strFields(11) = "j.[String]"
        strFields(12) = "a.[TargetObjectType]"
        strFields(13) = "a.[Attribute]"
        strFields(14) = "k.[String]"
        strFields(15) = "l.[String]"
        strFields(16) = "m.[String]"
        strFields(17) = "p.[String]"

        ' Control types 0, 1 and 4, or an empty BaseDN, later let every row through the DN check.
        intBaseType = GetAccountInfo(intOwnerID, "Control")
        strBaseDN = GetAccountInfo(intOwnerID, "BaseDN")

        ' Taken before querying, so rows inserted during this run fall outside the upper bound and
        ' are picked up next time, once LastProcessed is set to this value.
        intLastRecord = GetLastID()

        objConnection = CreateObject("ADODB.Connection")
        objConnection.Open(DSN)
        Try
        objRecordSet = CreateObject("ADODB.Recordset")

        strWebServer = GetSystem("WebServer")
        If InStr(1, strWebServer, "https://", CompareMethod.Text) = 0 And _
        InStr(1, strWebServer, "http://", CompareMethod.Text) = 0 Then
            strWebServer = "http://" & strWebServer
        End If

        ' Result columns are read by position in the loop: 0 IndexNumber, 1 SorF, 2 EventID, 3
        ' TimeGenerated, 4 description, 5 client, 6 client domain, 7 client DN, 8 target, 9 target
        ' domain, 10 target DN, 11 param, 12 param DN, 13 object type, 14 attribute, 15 target
        ' object DN, 16 log ID.
        strSQLFrom = "select a.[IndexNumber], a.[SorF], a.[EventID], a.[TimeGenerated], b.[String], c.[String], d.[String], f.[String], g.[String], h.[String], j.[String], k.[String], m.[String], n.[String], o.[String], p.[String], a.[ID] " & _
            "from lfLogs a " & _
                "inner join lfLimited b on a.[Description] = b.[ID] " & _
                "inner join lfString c on a.[Client] = c.[ID] " & _
                "inner join lfLimited d on a.[ClientDomain] = d.[ID] " & _
                "inner join lfDN f on a.[ClientDN] = f.[ID] " & _
                "inner join lfString g on a.[Target] = g.[ID] " & _
                "inner join lfLimited h on a.[TargetDomain] = h.[ID] " & _
                "inner join lfDN j on a.[TargetDN] = j.[ID] " & _
                "inner join lfString k on a.[Param] = k.[ID] " & _
                "inner join lfDN m on a.[ParamDN] = m.[ID] " & _
                "inner join lfLimited n on a.[TargetObjectType] = n.[ID] " & _
                "inner join lfLimited o on a.[Attribute] = o.[ID] " & _
                "inner join lfDN p on a.[TargetODN] = p.[ID]"
        ' Sorting by time and then IndexNumber keeps rows sharing an IndexNumber adjacent, which
        ' the grouping in the loop depends on.
        strSQLEndJoin = " order by a.[TimeGenerated] asc, a.[IndexNumber] asc"
        strSQLAlert = "select a.[SorF], a.[EventID], a.[Agent], a.[Description], " & _
            "a.[Client], a.[ClientDomain], a.[ClientGUID], a.[ClientDN], a.[Target], a.[TargetDomain], a.[TargetGUID], a.[TargetDN], " & _
            "a.[TargetObjectType], a.[Attribute], a.[Param], a.[ParamGUID], a.[ParamDN] from lfAlerts a where a.[ID] = " & CStr(intID)

        objRecordSet.Open(strSQLAlert, objConnection)
        ' If the alert row is missing, no extra criteria are added and only the ID window and
        ' GetConditionsString filter the logs.
        If Not objRecordSet.BOF And Not objRecordSet.EOF Then
            intFields = 0
            Do While intFields <= 16

                If strFieldType(intFields) = 0 Then
                    If objRecordSet.Fields(intFields).Value <> "" Then
                        strSQLWhere = strSQLWhere & " and " & strFields(intFields) & " = '" & Replace(objRecordSet.Fields(intFields).Value, "'", "''") & "'"

                        ' GUID lookups are joined only when the alert actually filters on them, so
                        ' the aliases e, i and l exist exactly when strSQLWhere refers to them.
                        If intFields = 6 Then
                            strSQLJoin = strSQLJoin & " inner join lfGUID e on a.[ClientGUID] = e.[ID]"
                        ElseIf intFields = 10 Then
                            strSQLJoin = strSQLJoin & " inner join lfGUID i on a.[TargetGUID] = i.[ID]"
                        ElseIf intFields = 15 Then
                            strSQLJoin = strSQLJoin & " inner join lfGUID l on a.[ParamGUID] = l.[ID]"
                        End If
                    End If
                ElseIf strFieldType(intFields) = 1 Then
                    If objRecordSet.Fields(intFields).Value <> 0 Then
                        strSQLWhere = strSQLWhere & " and " & strFields(intFields) & " = " & objRecordSet.Fields(intFields).Value
                    End If
                Else
                    If objRecordSet.Fields(intFields).Value <> "" Then
                        'This is the dnsname or the canonical name.. only handle the long hostname in atr.
                        'This is because dns agents don't write short hostnames.
                        If intFields = 11 Then
                            strSQLWhere = strSQLWhere & " and (" & strFields(intFields) & " LIKE '%" & Replace(objRecordSet.Fields(intFields).Value, "'", "''") & "' or " & _
                            strFields(17) & " LIKE '%" & Replace(objRecordSet.Fields(intFields).Value, "'", "''") & "')"
                        Else
                            'normal check on string field
                            strSQLWhere = strSQLWhere & " and " & strFields(intFields) & " LIKE '%" & Replace(objRecordSet.Fields(intFields).Value, "'", "''") & "'"
                        End If
                    End If
                End If
                intFields = intFields + 1
            Loop
        End If
        objRecordSet.Close()

        ' The window is (intLastProcessed, intLastRecord]; with 100 and 250, IDs 101 through 250
        ' are examined.
        strSQLWhere = " where a.[ID] > " & CStr(intLastProcessed) & " and a.[ID] <= " & CStr(intLastRecord) & strSQLWhere & GetConditionsString(intID)

        strSQL = strSQLFrom & strSQLJoin & strSQLWhere & strSQLEndJoin


        objRecordSet.Open(strSQL, objConnection)
        ' Rows failing the BaseDN test are skipped entirely and are neither counted nor shown.
        ' Otherwise, one of the four DN columns must contain BaseDN, compared case-insensitively.
        Do While Not objRecordSet.EOF And Not objRecordSet.BOF

            'bring comparing Dn to loop because agent does not require DN from contain for logging
            If intBaseType = 0 Or intBaseType = 1 Or intBaseType = 4 Or strBaseDN = "" _
            Or InStr(1, objRecordSet.Fields(7).Value, strBaseDN, CompareMethod.Text) > 0 _
            Or InStr(1, objRecordSet.Fields(10).Value, strBaseDN, CompareMethod.Text) > 0 _
            Or InStr(1, objRecordSet.Fields(12).Value, strBaseDN, CompareMethod.Text) > 0 _
            Or InStr(1, objRecordSet.Fields(15).Value, strBaseDN, CompareMethod.Text) > 0 Then
                ' Counts every shown row, including continuation rows that add only attribute and
                ' parameter lines.
                lngTicket = lngTicket + 1
                ' SorF 8 is labelled Success; every other value is labelled Fail.
                If objRecordSet.Fields(1).Value = 8 Then
                    strAgentType = "Success"
                Else
                    strAgentType = "Fail"
                End If

                ' A row with the same IndexNumber as the previous shown row and an EventID below
                ' 1000 is treated as a continuation. For example, IndexNumbers 55, 55 with EventID
                ' 5 give one full block followed by extra attribute lines. With EventID 1200, the
                ' same pair gives two full blocks.
                If lngCount = objRecordSet.Fields(0).Value And objRecordSet.Fields(2).Value < 1000 Then
                    intExists = 0
                Else
                    intExists = 1
                    If strHTMLBody <> "" Then
                        strHTMLBody = strHTMLBody & vbCrLf
                    End If
                End If

                If intExists = 1 Then

                    strHTMLBody = strHTMLBody & "Full Details: " & strWebServer & GetSystem("LogClarityLocation") & "detail.asp?id=" & objRecordSet.Fields(16).Value & vbCrLf

                    strHTMLBody = strHTMLBody & "Type: " & strAgentType & vbCrLf
                    strHTMLBody = strHTMLBody & "Event ID " & objRecordSet.Fields(2).Value & vbCrLf
                    ' Adds TimeZone plus DST offset in hours to the stored time; a zone of -5 with
                    ' a DST offset of 1 shifts the time by -4 hours.
                    strHTMLBody = strHTMLBody & "Time: " & DateAdd("h", GetAccountInfo(intOwnerID, "TimeZone") + GetDSTOffset(intOwnerID), objRecordSet.Fields(3).Value) & vbCrLf
                    strHTMLBody = strHTMLBody & "Description: " & objRecordSet.Fields(4).Value & vbCrLf
                    strHTMLBody = strHTMLBody & "Client: " & objRecordSet.Fields(6).Value & "\" & objRecordSet.Fields(5).Value & vbCrLf
                    strHTMLBody = strHTMLBody & "Target: " & objRecordSet.Fields(9).Value & "\" & objRecordSet.Fields(8).Value & vbCrLf
                    strHTMLBody = strHTMLBody & "Target Object Type: " & objRecordSet.Fields(13).Value & vbCrLf
                    strHTMLBody = strHTMLBody & "Attribute Changed: " & objRecordSet.Fields(14).Value & vbCrLf
                    strHTMLBody = strHTMLBody & "Parameter: " & objRecordSet.Fields(11).Value & vbCrLf

                Else
                    strHTMLBody = strHTMLBody & "Attribute Changed: " & objRecordSet.Fields(14).Value & vbCrLf
                    strHTMLBody = strHTMLBody & "Parameter: " & objRecordSet.Fields(11).Value & vbCrLf
                End If
                ' Remembered for the continuation test on the next shown row.
                lngCount = objRecordSet.Fields(0).Value
            End If
            objRecordSet.MoveNext()
        Loop
        objRecordSet.Close()

        ' With nothing matched, only the bookkeeping update runs, so the window still advances.
        If strHTMLBody = "" Then
            objRecordSet.Open("update lfAlerts set LastRun = GETDATE()," & _
                        "NextRun = '" & DateAdd("n", intSuppression, Now) & "',LastProcessed = " & intLastRecord & _
                        " where ID = " & intID, objConnection)

        Else
            strHTMLBody = "Go to Alert Configuration & Description: " & strWebServer & _
            GetSystem("LogClarityLocation") & "alertmanage.asp?id=" & intID & vbCrLf & vbCrLf & _
            strHTMLBody

            ' Below the threshold, nothing is sent, but the update further down still advances
            ' LastProcessed, so those rows are not counted again. For example, with intLogCount 3
            ' and 2 matches, no alert is sent.
            If lngTicket >= intLogCount Then

                Try

                    strMessage = "Alert Message Summary: " & CStr(lngTicket) & _
                    " event(s) occurred within " & CStr(intSuppression) & " minute(s). Links below indicate the quantity of unique events that occurred based on the alert settings and the interval set for the alert. To reduce the number of alert messages for this event you may increase the interval for this alert within the alert set up area." & vbCrLf & vbCrLf & strHTMLBody

                    ' intMessageType stays 0 without an address and is 3 when one is set; the key
                    ' returned by Messages goes into strVKey for the link below.
                    If Trim(strEMail) = "" Then
                        strVKey = Messages(intOwnerID, "Alert Triggered: " & strName, strMessage, intSeverity, strAlertCategory, strColor, intMessageType)
                    Else
                        intMessageType = 3
                        strVKey = Messages(intOwnerID, "Alert Triggered: " & strName, strMessage, intSeverity, strAlertCategory, strColor, intMessageType)
                    End If

                Catch objException
                End Try

                ' Each header is prepended, so the final order is the ticket line, then the
                ' summary, the alert manager link, the configuration link and finally the event
                ' blocks.
                strHTMLBody = "Go to Alert Manager: " & strWebServer & GetSystem("LogClarityLocation") & "alertdetail.asp?key=" & strVKey & vbCrLf & vbCrLf & strHTMLBody

                strHTMLBody = "Alert Message Summary: " & CStr(lngTicket) & _
                " event(s) occurred within " & CStr(intSuppression) & " minute(s). Links below indicate the quantity of unique events that occurred based on the alert settings and the interval set for the alert. To reduce the number of alert messages for this event you may increase the interval for this alert within the alert set up area." & vbCrLf & vbCrLf & strHTMLBody

                strHTMLBody = "Ticket Number: " & intMessageType & vbCrLf & vbCrLf & strHTMLBody

                ' Each delivery step has its own empty Catch, so a failed email does not stop the
                ' script or the final update.
                Try
                    EmailSend(strEMail, "Alert Triggered: " & strName, strHTMLBody, 2)
                Catch objException2
                End Try

                Try
                    If strCommand <> "" Then
                        ' strCommand is passed whole as the cscript argument string.
                        System.Diagnostics.Process.Start("cscript.exe", strCommand)
                    End If
                Catch objException3
                End Try
            End If


            ' Sets NextRun to now plus intSuppression minutes; with 15 minutes, the alert next
            ' runs a quarter hour later.
            objRecordSet.Open("update lfAlerts set LastRun = GETDATE()," & _
            "NextRun = '" & DateAdd("n", intSuppression, Now) & "',LastProcessed = " & intLastRecord & _
            " where ID = " & intID, objConnection)
        End If

        objRecordSet = Nothing

        Finally
        ' The outer Try has no Catch, so database errors still propagate, but only after the
        ' connection is closed.
        objConnection.Close()
        objConnection = Nothing
        End Try

    End Function

#End Region

End Class
