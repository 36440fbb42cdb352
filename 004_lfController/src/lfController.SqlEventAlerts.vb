' Runs one SQL-tracking alert over new event log rows. It reads the alert's filter settings from
' lfAlerts and turns them into a WHERE clause over lfLogs joined to its lookup tables. It then
' scans rows whose ID is above the alert's last processed ID and no higher than the current
' highest ID. Rows inside the owner's scoping are formatted into a message body. If enough rows
' match, the body is sent through Messages and email, and a script may be run. Finally lfAlerts is
' updated so the next run starts after this window. The log query may run against lfEventsSQL, so
' the connection is switched back before that update.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Net.Mail
Partial Public Class lfController
    Inherits System.ServiceProcess.ServiceBase
	
	''' <summary>
	''' intLastProcessed is the exclusive lower bound on lfLogs IDs. intLogCount is the minimum
	''' number of in-scope rows needed before anything is sent. intSuppression sets the minutes
	''' until NextRun and is also quoted in the message.
	''' </summary>
	Private Function GenerateAlertType4(ByRef intID As Integer, ByRef strName As String, ByRef intSuppression As Integer, ByRef strEMail As String, ByRef intLastProcessed As Long, ByRef intOwnerID As Integer, ByRef intSeverity As Short, ByRef strAlertCategory As String, ByRef strColor As String, ByRef intLogCount As Integer, ByRef strCommand As String)
		Dim intVKey As Integer
		Dim intLogTotal As Integer
		Dim intUseLogTimes As Short
		Dim objDBConnect As Object
		Dim objRecordSet As Object
		Dim strSQL As String
		Dim strJoins As String
		Dim lngNewLastProcessed As Long
		Dim lngLastIndex As Long
		Dim strConditions As String
		Dim iFields(16) As Short
		Dim strPassback As String
		Dim iField As Short
		Dim strSQLEnd As String
		Dim strScoping As String
		Dim strType As String
		Dim iRoot As Short
		Dim intAlertScoping As Short
		Dim sSubject As String
		Dim sBody As String
		Dim strWebServer As String
        ' Index n matches column n of the settings query built in strPassback, so each setting
        ' maps to the expression it filters. The settings loop only reaches indexes 0 to 16.
        Dim sFields(17) As String
        sFields(0) = "a.[SorF]"
        sFields(1) = "a.[EventID]"
        sFields(2) = "a.[Agent]"
        sFields(3) = "b.[String]"
        sFields(4) = "c.[String]"
        sFields(5) = "d.[String]"
        sFields(6) = "e.[String]"
        sFields(7) = "f.[String]"
        sFields(8) = "g.[String]"
        sFields(9) = "h.[String]"
        sFields(10) = "i.[String]"
        sFields(11) = "j.[String]"
        sFields(12) = "a.[TargetObjectType]"
        sFields(13) = "a.[Attribute]"
        sFields(14) = "k.[String]"
        sFields(15) = "l.[String]"
        sFields(16) = "m.[String]"
        sFields(17) = "p.[String]"

        ' Chooses how each setting filters. 0 is an exact text match, skipped when empty. 1 is
        ' numeric equality, skipped when zero. 2 is a LIKE match, skipped when empty.
        iFields(0) = 1
        iFields(1) = 1
        iFields(2) = 1
        iFields(3) = 0
        iFields(4) = 0
        iFields(5) = 0
        iFields(6) = 0
        iFields(7) = 2
        iFields(8) = 0
        iFields(9) = 0
        iFields(10) = 0
        iFields(11) = 2
        iFields(12) = 1
        iFields(13) = 1
        iFields(14) = 0
        iFields(15) = 0
        iFields(16) = 0
		
		
		'Determine which connection to use (DB or SQL)
		iRoot = SQLDBCheck("lfEventsSQL")
		
		'Get Scoping Information (for queries)
		intAlertScoping = GetAccountInfo(intOwnerID, "Control")
		strScoping = GetAccountInfo(intOwnerID, "BaseDN")
        
        'Get latest id from lfLogs table
        lngNewLastProcessed = GetLastSQLID

		'Create Connection Objects
		objDBConnect = CreateObject("ADODB.Connection")
		objDBConnect.Open(DSN)
		Try
		objRecordSet = CreateObject("ADODB.Recordset")

		'Get Web Server Address
		strWebServer = GetSystem("WebServer")
		If (InStr(1, strWebServer, "https://", CompareMethod.Text) = 0) And (InStr(1, strWebServer, "http://", CompareMethod.Text) = 0) Then
			strWebServer = "http://" & strWebServer
		End If

		'Build Select Clause
		strSQL = "select a.[IndexNumber], a.[SorF], a.[EventID], a.[TimeGenerated], b.[String], c.[String], d.[String], f.[String], g.[String], h.[String], j.[String], k.[String], m.[String], n.[String], o.[String], p.[String], a.[ID] from lfLogs a inner join lfLimited b on a.[Description] = b.[ID] inner join lfString c on a.[Client] = c.[ID] inner join lfLimited d on a.[ClientDomain] = d.[ID] inner join lfDN f on a.[ClientDN] = f.[ID] inner join lfString g on a.[Target] = g.[ID] inner join lfLimited h on a.[TargetDomain] = h.[ID] inner join lfDN j on a.[TargetDN] = j.[ID] inner join lfString k on a.[Param] = k.[ID] inner join lfDN m on a.[ParamDN] = m.[ID] inner join lfLimited n on a.[TargetObjectType] = n.[ID] inner join lfLimited o on a.[Attribute] = o.[ID] inner join lfDN p on a.[TargetODN] = p.[ID]"
		' Oldest events are listed first.
		strSQLEnd = " order by a.[TimeGenerated] asc, a.[IndexNumber] asc"

		'Build Alert Settings Query
		strPassback = "select a.[SorF], a.[EventID], a.[Agent], a.[Description], a.[Client], a.[ClientDomain], a.[ClientGUID], a.[ClientDN], a.[Target], a.[TargetDomain], a.[TargetGUID], a.[TargetDN], a.[TargetObjectType], a.[Attribute], a.[Param], a.[ParamGUID], a.[ParamDN] from lfAlerts a where a.[ID] = " & intID

		'Get General Conditions
		objRecordSet.Open(strPassback, objDBConnect)
		
		'Build conditions for select
		If ((Not (objRecordSet.BOF)) And (Not (objRecordSet.EOF))) Then
			' Settings 9, 10, 12, 13 and 15 are skipped here, so those settings never narrow the
			' query.
			For iField = 0 To 16
				If (iField <> 9) And (iField <> 10) And (iField <> 12) And (iField <> 13) And (iField <> 15) Then
					If (iFields(iField) = 0) Then
						If (objRecordSet.Fields(iField).Value <> "") Then
							If (iField = 3) Then
								' A Description containing "Role" matches verbatim. Any other
								' value is read as a comma-space list; each item gets the "SQL
								' Tracking " prefix and the items are ORed. For example, "Insert,
								' Delete" becomes (b.[String] = 'SQL Tracking Insert' or
								' b.[String] = 'SQL Tracking Delete').
								If (InStr(objRecordSet.Fields(3).Value, "Role") > 0) Then
									strConditions = strConditions & " and " & sFields(iField) & " = '" & Replace(objRecordSet.Fields(iField).Value, "'", "''") & "'"
								Else
									strConditions = strConditions & " and (" & sFields(iField) & " = 'SQL Tracking " & Replace(Replace(objRecordSet.Fields(iField).Value, "'", "''"), ", ", "' or " & sFields(iField) & " = 'SQL Tracking ") & "')"
								End If
							Else
								strConditions = strConditions & " and " & sFields(iField) & " = '" & Replace(objRecordSet.Fields(iField).Value, "'", "''") & "'"
							End If
							' Alias e appears in no fixed join, so the GUID table is joined only
							' when the ClientGUID setting adds a condition on it.
							If (iField = 6) Then
								strJoins = strJoins & " inner join lfGUID e on a.[ClientGUID] = e.[ID]"
							End If
						End If
					ElseIf (iFields(iField) = 1) Then
						If (objRecordSet.Fields(iField).Value <> 0) Then
							strConditions = strConditions & " and " & sFields(iField) & " = " & objRecordSet.Fields(iField).Value
						End If
					Else
						If (objRecordSet.Fields(iField).Value <> "") Then
							' TargetDN (11) is a prefix match, value%, and ClientDN (7) is a
							' suffix match, %value.
							If (iField = 11) Then
								strConditions = strConditions & " and " & sFields(iField) & " LIKE '" & Replace(objRecordSet.Fields(iField).Value, "'", "''") & "%'"
							Else
								strConditions = strConditions & " and " & sFields(iField) & " LIKE '%" & Replace(objRecordSet.Fields(iField).Value, "'", "''") & "'"
							End If
						End If
					End If
				End If
			Next 
		End If
		
		objRecordSet.Close()
		
		'Compile Query
        strConditions = " where a.[ID] > " & intLastProcessed & " and a.[ID] <= " & lngNewLastProcessed & " and a.[EventID] > 999" & strConditions & GetConditionsString(intID)

		'Compile Entire Query
		strSQL = strSQL & strJoins & strConditions & strSQLEnd
		
		'Change Connection to mssql if necessary
		If iRoot = 1 Then
			' Switches database by replacing the text "DATABASE=lfEvents" inside DSN. The
			' connection must be closed before it can be reopened.
			objDBConnect.Close()
			objDBConnect.Open(Replace(DSN, "DATABASE=lfEvents", "DATABASE=lfEventsSQL"))
		End If
		
		'Go get the records			   
		objRecordSet.Open(strSQL, objDBConnect)
		
		'Do a loop for each record and send off information
		Do While ((Not (objRecordSet.EOF)) And (Not (objRecordSet.BOF)))
			' Account Control values 0, 1 or 4, or an empty BaseDN, accept every row. Otherwise
			' BaseDN must appear, ignoring case, in the client DN, target DN, param DN or target
			' object DN column (result positions 7, 10, 12, 15).
			If (intAlertScoping = 0) Or (intAlertScoping = 1) Or (intAlertScoping = 4) Or (strScoping = "") Or (InStr(1, objRecordSet.Fields(7).Value, strScoping, CompareMethod.Text) > 0) Or (InStr(1, objRecordSet.Fields(10).Value, strScoping, CompareMethod.Text) > 0) Or (InStr(1, objRecordSet.Fields(12).Value, strScoping, CompareMethod.Text) > 0) Or (InStr(1, objRecordSet.Fields(15).Value, strScoping, CompareMethod.Text) > 0) Then
				' Counts only in-scope rows. This total is checked against intLogCount and shown
				' in the summary.
				intLogTotal = (intLogTotal + 1)

                ' An SorF value of 8 is reported as Success and any other value as Fail.
                If objRecordSet.Fields(1).Value = 8 Then
                    strType = "Success"
                Else
                    strType = "Fail"
                End If

                ' A row continues the previous block, without a new header, only when its
                ' IndexNumber equals the last in-scope row's and its EventID is below 1000. Each
                ' new block is separated by a blank line.
                If (lngLastIndex = objRecordSet.Fields(0).Value) And (objRecordSet.Fields(2).Value < 1000) Then
					intUseLogTimes = 0
				Else
					intUseLogTimes = 1
					If (sBody <> "") Then
						sBody = sBody & vbCrLf
					End If
				End If
				
				If (intUseLogTimes = 1) Then
					sBody = sBody & "Full Details: " & strWebServer & GetSystem("LogClarityLocation") & "detail.asp?Types=1&id=" & objRecordSet.Fields(16).Value & vbCrLf
					sBody = sBody & "Type: " & strType & vbCrLf
					sBody = sBody & "Event ID " & objRecordSet.Fields(2).Value & vbCrLf
					' Shifts the stored time by the account's TimeZone plus the DST offset, in
					' hours. For example, a TimeZone of -5 with a DST offset of 1 moves the time
					' back 4 hours.
					sBody = sBody & "Time: " & CDate(DateAdd("h", (GetAccountInfo(intOwnerID, "TimeZone") + GetDSTOffset(intOwnerID)), objRecordSet.Fields(3).Value)) & vbCrLf
					sBody = sBody & "Description: " & objRecordSet.Fields(4).Value & vbCrLf
					' An empty ClientDomain shows the bare client; otherwise the client is shown
					' as domain\client.
					If (objRecordSet.Fields(6).Value = "") Then
                        sBody = sBody & "Client: " & objRecordSet.Fields(5).Value & vbCrLf
                    Else
                        sBody = sBody & "Client: " & objRecordSet.Fields(6).Value & "\" & objRecordSet.Fields(5).Value & vbCrLf
                    End If
					If (InStr(objRecordSet.Fields(4).Value, "Role") > 0) Then
						sBody = sBody & "Target: " & objRecordSet.Fields(8).Value & vbCrLf
						sBody = sBody & "Table: " & objRecordSet.Fields(10).Value & vbCrLf
					Else
						sBody = sBody & "Table: " & objRecordSet.Fields(10).Value & vbCrLf
						sBody = sBody & "Param: " & objRecordSet.Fields(11).Value & vbCrLf
					End If
				End If
				
				' Updated only for in-scope rows, so the grouping test compares against the last
				' row that was reported.
				lngLastIndex = objRecordSet.Fields(0).Value
			End If
			objRecordSet.MoveNext()
		Loop 
		
		objRecordSet.Close()

		' The lfAlerts update below must run against the default database.
		If (iRoot = 1) Then
			objDBConnect.Close()
			objDBConnect.Open(DSN)
		End If

		' With no matches, LastProcessed still moves to the snapshot, so this ID range is not
		' scanned again. NextRun becomes now plus intSuppression minutes.
		If sBody = "" Then
			objRecordSet.Open("update lfAlerts set LastRun = GETDATE(),NextRun = '" & DateAdd("n", intSuppression, Now) & "',LastProcessed = " & lngNewLastProcessed & " where ID = " & intID, objDBConnect)
		Else

            sBody = "Go to Alert Configuration & Description: " & strWebServer & GetSystem("LogClarityLocation") & "alertmanage.asp?Alert=2&id=" & intID & vbCrLf & vbCrLf & sBody

            ' Below the threshold nothing is sent. The update after this block still advances
            ' LastProcessed, so these rows are not counted again later.
            If intLogTotal >= intLogCount Then
				'Try to send but don't kill the app if it errors
				Try
                    sSubject = "Alert Message Summary: " & intLogTotal & " event(s) occurred within " & intSuppression & " minute(s). Links below indicate the quantity of unique events that occurred based on the alert settings and the interval set for the alert. To reduce the number of alert messages for this event you may increase the interval for this alert within the alert set up area." & vbCrLf & vbCrLf & sBody
					' Without an email address, Messages receives intVKey at its default of 0;
					' with one, it receives 3. A failure here is swallowed so the email and the
					' update still happen.
					If (Trim(strEMail) = "") Then
						strVKey = Messages(intOwnerID, "Alert Triggered: " & strName, sSubject, intSeverity, strAlertCategory, strColor, intVKey)
					Else
						intVKey = 3
						strVKey = Messages(intOwnerID, "Alert Triggered: " & strName, sSubject, intSeverity, strAlertCategory, strColor, intVKey)
					End If
                Catch eExcept As Exception
				End Try
				
				' Each prepend goes in front of the last. The final email order is ticket number,
				' summary, alert manager link (keyed by strVKey from Messages), configuration
				' link, then the event blocks.
				sBody = "Go to Alert Manager: " & strWebServer & GetSystem("LogClarityLocation") & "alertdetail.asp?key=" & strVKey & vbCrLf & vbCrLf & sBody
                
                sBody = "Alert Message Summary: " & intLogTotal & " event(s) occurred within " & intSuppression & " minute(s). Links below indicate the quantity of unique events that occurred based on the alert settings and the interval set for the alert. To reduce the number of alert messages for this event you may increase the interval for this alert within the alert set up area." & vbCrLf & vbCrLf & sBody
                sBody = "Ticket Number: " & intVKey & vbCrLf & vbCrLf & sBody
				Try
					' An email failure is ignored, so the lfAlerts update below still runs.
					EmailSend(strEMail, "Alert Triggered: " & strName, sBody, 2)
				Catch eExcept As Exception
				End Try

                Try
                    If strCommand <> "" Then
                        ' strCommand is passed as the arguments to cscript.exe, and the script is
                        ' started without waiting for it to finish.
                        Process.Start("cscript.exe", strCommand)
                    End If
                Catch eExcept As Exception
                End Try

			End If
			objRecordSet.Open("update lfAlerts set LastRun = GETDATE(),NextRun = '" & DateAdd("n", intSuppression, Now) & "',LastProcessed = " & lngNewLastProcessed & " where ID = " & intID, objDBConnect)
		End If
		
		objRecordSet = Nothing
		Finally
		' Bit 1 of the ADO State is the open flag. Closing here in Finally releases the connection
		' even when the queries throw.
		If (objDBConnect.State And 1) = 1 Then objDBConnect.Close()
		End Try
		
		objDBConnect = Nothing
	End Function
End Class
