Partial Public Class lfController
	Inherits System.ServiceProcess.ServiceBase
	
	''' <summary>
	''' Builds and sends one alert. It reads the alert's filter from lfAlerts and finds matching
	''' lfLogs rows between LastProcessed and the current last ID. It formats those rows into a
	''' message and notifies once the match count reaches intLogCount. It then moves the alert's
	''' LastProcessed and NextRun forward.
	''' </summary>
	Private Function GenerateAlertType3(ByRef intID As Integer, ByRef strName As String, ByRef intSuppression As Integer, ByRef strEMail As String, ByRef intLastProcessed As Long, ByRef intOwnerID As Integer, ByRef intSeverity As Short, ByRef strAlertCategory As String, ByRef strColor As String, ByRef intLogCount As Integer, ByRef strCommand As String)
		Dim a, i As Short
		Dim intWriteControl As Short
		Dim l As Long
		Dim objDataAccessTemp, objRecordsetTemp As Object
		Dim strQueryTemp, strAlertQuery, strFinalQuery, strConditionsQuery, strJoinQuery As String
		Dim strFooterQuery, strTemp, strTemp2, strSuccess, strBaseDN, strWebAddress As String
		Dim intResultCount, intVKey As Integer
		Dim intLastID As Long
		Dim aFields2(16) As Short
		Dim bGoodToGo As Boolean
		Dim FullDetails(17) As String
		
		'Control Arrays
		'aFields2 0 = Text
		'         1 = Numeric
		'         2 = Partial Text
		'FullDetails  0 = SorF
		'             1 = EventID
		'             2 = Agent
		'             3 = Description
		'             4 = Client
		'             5 = ClientDomain
		'             6 = ClientGUID
		'             7 = ClientDN
		'             8 = Target
		'             9 = TargetDomain
		'             10 = TargetGUID
		'             11 = TargetDN
		
		'Setup fields array
		FullDetails(0) = "a.[SorF]"
		' Index a matches column a of strAlertQuery, so a condition read from alert field a is
		' written against FullDetails(a); text values are compared through the String column of
		' each joined lookup table.
		FullDetails(1) = "a.[EventID]"
		FullDetails(2) = "a.[Agent]"
		FullDetails(3) = "b.[String]"
		FullDetails(4) = "c.[String]"
		FullDetails(5) = "d.[String]"
		FullDetails(6) = "e.[String]"
		FullDetails(7) = "f.[String]"
		FullDetails(8) = "g.[String]"
		FullDetails(9) = "h.[String]"
		FullDetails(10) = "i.[String]"
		FullDetails(11) = "j.[String]"
		FullDetails(12) = "a.[TargetObjectType]"
		FullDetails(13) = "a.[Attribute]"
		FullDetails(14) = "k.[String]"
		FullDetails(15) = "l.[String]"
		FullDetails(16) = "m.[String]"
		FullDetails(17) = "p.[String]"
		
		'Setup fields array
		aFields2(0) = 1
		' aFields2(a) picks how alert field a becomes a condition: 1 is numeric equality skipped
		' when 0, 0 is text equality skipped when empty, and 2 is a LIKE match skipped when empty.
		aFields2(1) = 1
		aFields2(2) = 1
		aFields2(3) = 0
		aFields2(4) = 0
		aFields2(5) = 0
		aFields2(6) = 0
		aFields2(7) = 2
		aFields2(8) = 0
		aFields2(9) = 0
		aFields2(10) = 0
		aFields2(11) = 2
		aFields2(12) = 1
		aFields2(13) = 1
		aFields2(14) = 0
		aFields2(15) = 0
		aFields2(16) = 2
		
		'Get Necessary Information
		intWriteControl = GetAccountInfo(intOwnerID, "Control")
		strBaseDN = GetAccountInfo(intOwnerID, "BaseDN")
		' The upper ID bound is taken once, before the search; LastProcessed is later set to this
		' same value, so rows added during the run fall into the next run's range.
		intLastID = GetLastID()
		'Open Connection
		objDataAccessTemp = CreateObject("ADODB.Connection")
		objDataAccessTemp.Open(DSN)
		' The Finally below closes the connection whether this block ends normally or throws; an
		' error still reaches the caller, since there is no Catch.
		Try
		'Create Recordset Object
		objRecordsetTemp = CreateObject("ADODB.Recordset")
		'Build Web Address
		strWebAddress = GetSystem("WebServer")
		If InStr(1, strWebAddress, "https://", CompareMethod.Text) = 0 And InStr(1, strWebAddress, "http://", CompareMethod.Text) = 0 Then
			strWebAddress = "http://" & strWebAddress
		End If
		'Build Initial String
		strQueryTemp = "select a.[IndexNumber], a.[SorF], a.[EventID], a.[TimeGenerated], b.[String], c.[String], d.[String], " & "f.[String], g.[String], h.[String], " & "j.[String], k.[String], m.[String], n.[String], o.[String], p.[String], a.[ID] from lfLogs a " & "inner join lfLimited b on a.[Description] = b.[ID] " & "inner join lfString c on a.[Client] = c.[ID] " & "inner join lfLimited d on a.[ClientDomain] = d.[ID] " & "inner join lfDN f on a.[ClientDN] = f.[ID] " & "inner join lfString g on a.[Target] = g.[ID] " & "inner join lfLimited h on a.[TargetDomain] = h.[ID] " & "inner join lfDN j on a.[TargetDN] = j.[ID] " & "inner join lfString k on a.[Param] = k.[ID] " & "inner join lfDN m on a.[ParamDN] = m.[ID] " & "inner join lfLimited n on a.[TargetObjectType] = n.[ID] " & "inner join lfLimited o on a.[Attribute] = o.[ID] " & "inner join lfDN p on a.[TargetODN] = p.[ID]"
		' The row loop only merges rows that share an IndexNumber when they sit next to each other
		' in this order.
		strFooterQuery = " order by a.[TimeGenerated] asc, a.[IndexNumber] asc"
		'Alert Query
		strAlertQuery = "select a.[SorF], a.[EventID], a.[Agent], a.[Description], " & "a.[Client], a.[ClientDomain], a.[ClientGUID], a.[ClientDN], " & "a.[Target], a.[TargetDomain], a.[TargetGUID], a.[TargetDN], " & "a.[TargetObjectType], a.[Attribute], a.[Param], a.[ParamGUID], a.[ParamDN] from lfAlerts a " & "where a.[ID] = " & CStr(intID)
		'Open Recordset
		objRecordsetTemp.Open(strAlertQuery, objDataAccessTemp)
		' If the alert row is missing, no field conditions are added and the search covers every
		' row in the ID range, filtered only by GetConditionsString.
		If ((Not objRecordsetTemp.BOF) And (Not objRecordsetTemp.EOF)) Then
			'Loop fields to check for conditions then add
			For a = 0 To 14
				' Fields 9, 10, 12 and 13 never become conditions, and neither do 15 and 16, which
				' lie past the loop's end.
				If a <> 9 And a <> 10 And a <> 12 And a <> 13 Then
					'Check field type
					If aFields2(a) = 0 Then
						'Check for any conditions
						If objRecordsetTemp.Fields(a).Value <> "" Then
							' Single quotes are doubled so the value stays one SQL literal; a'b
							' becomes 'a''b'.
							strConditionsQuery = strConditionsQuery & " and " & FullDetails(a) & " = '" & Replace(objRecordsetTemp.Fields(a).Value, "'", "''") & "'"
							' Alias e is not in strQueryTemp, so the lfGUID join is added only
							' when a ClientGUID condition needs it.
							If a = 6 Then
								strJoinQuery = strJoinQuery & " inner join lfGUID e on a.[ClientGUID] = e.[ID]"
							End If
						End If
					ElseIf aFields2(a) = 1 Then
						If objRecordsetTemp.Fields(a).Value <> 0 Then
							strConditionsQuery = strConditionsQuery & " and " & FullDetails(a) & " = " & objRecordsetTemp.Fields(a).Value
						End If
					Else
						If objRecordsetTemp.Fields(a).Value <> "" Then
							' TargetDN matches as a prefix and ClientDN as a suffix; a TargetDN of
							' OU=Sales becomes LIKE 'OU=Sales%'.
							If a = 11 Then
								strConditionsQuery = strConditionsQuery & " and " & FullDetails(a) & " LIKE '" & Replace(objRecordsetTemp.Fields(a).Value, "'", "''") & "%'"
							Else
								strConditionsQuery = strConditionsQuery & " and " & FullDetails(a) & " LIKE '%" & Replace(objRecordsetTemp.Fields(a).Value, "'", "''") & "'"
							End If
						End If
					End If
				End If
			Next
		End If
		objRecordsetTemp.Close()
		'Finish Conditions
		strConditionsQuery = " where a.[ID] > " & CStr(intLastProcessed) & " and a.[ID] <= " & CStr(intLastID) & strConditionsQuery & GetConditionsString(intID)
		
		strFinalQuery = strQueryTemp & strJoinQuery & strConditionsQuery & strFooterQuery
		'Open Query
		objRecordsetTemp.Open(strFinalQuery, objDataAccessTemp)
		
		Do While ((Not objRecordsetTemp.EOF) And (Not objRecordsetTemp.BOF))
			' Every row passes when the owner's Control is 0, 1 or 4 or no BaseDN is set.
			' Otherwise BaseDN must appear, ignoring case, in result columns 7, 10, 12 or 15,
			' which are the ClientDN, TargetDN, ParamDN and TargetODN strings. Rows that fail are
			' neither counted nor written.
			bGoodToGo = ((intWriteControl = 0) Or (intWriteControl = 1) Or (intWriteControl = 4) Or (strBaseDN = "")) Or (InStr(1, CStr(objRecordsetTemp.Fields(7).Value), strBaseDN, CompareMethod.Text) > 0) Or (InStr(1, CStr(objRecordsetTemp.Fields(10).Value), strBaseDN, CompareMethod.Text) > 0) Or (InStr(1, CStr(objRecordsetTemp.Fields(12).Value), strBaseDN, CompareMethod.Text) > 0) Or (InStr(1, CStr(objRecordsetTemp.Fields(15).Value), strBaseDN, CompareMethod.Text) > 0)
			'If write access then increment count
			If bGoodToGo Then
				'Increment Counter
				intResultCount += 1
				If objRecordsetTemp.Fields(1).Value = 8 Then
					strSuccess = "Success"
				Else
					strSuccess = "Fail"
				End If
				' l holds the last passing row's IndexNumber, so a repeat still adds to
				' intResultCount but writes no new block; IndexNumbers 5, 5, 7 count 3 events and
				' write two blocks, separated by a blank line.
				If l = objRecordsetTemp.Fields(0).Value Then
					i = 0
				Else
					i = 1
					If strTemp2 <> "" Then
						strTemp2 = strTemp2 & vbNewLine
					End If
				End If
				'Finally Begin Writing Data
				If i = 1 Then
					'Determine which rows to add
					strTemp2 = strTemp2 & "Full Details: " & strWebAddress & GetSystem("LogClarityLocation") & "detail.asp?id=" & objRecordsetTemp.Fields(16).Value & vbCrLf
					strTemp2 = strTemp2 & "Type: " & strSuccess & vbCrLf
					strTemp2 = strTemp2 & "Event ID " & objRecordsetTemp.Fields(2).Value & vbCrLf
					' Times are shifted by the owner's TimeZone plus GetDSTOffset hours; with
					' TimeZone -5 and an offset of 1, the time moves back 4 hours.
					strTemp2 = strTemp2 & "Time: " & CStr(DateAdd("h", GetAccountInfo(intOwnerID, "TimeZone") + GetDSTOffset(intOwnerID), objRecordsetTemp.Fields(3).Value)) & vbCrLf
					strTemp2 = strTemp2 & "Description: " & objRecordsetTemp.Fields(4).Value & vbCrLf
					' Result column 6 is the domain and column 5 the client, so this prints
					' Domain\Client.
					strTemp2 = strTemp2 & "Client: " & objRecordsetTemp.Fields(6).Value & "\" & objRecordsetTemp.Fields(5).Value & vbCrLf
					strTemp2 = strTemp2 & "File or Folder Name: " & objRecordsetTemp.Fields(8).Value & vbCrLf
					strTemp2 = strTemp2 & "Param: " & objRecordsetTemp.Fields(11).Value & vbCrLf
				End If
				'Increment Last ID Counter
				l = objRecordsetTemp.Fields(0).Value
			End If
			objRecordsetTemp.MoveNext()
		Loop
		objRecordsetTemp.Close()
		' With nothing written, only the schedule moves: LastRun becomes now, NextRun is
		' intSuppression minutes ahead, and LastProcessed becomes intLastID.
		If strTemp2 = "" Then
			objRecordsetTemp.Open("update lfAlerts set LastRun = GETDATE(),NextRun = '" & CStr(DateAdd("n", intSuppression, Now)) & "',LastProcessed = " & CStr(intLastID) & " where ID = " & CStr(intID), objDataAccessTemp)
		Else
			strTemp2 = "Go to Alert Configuration & Description: " & strWebAddress & GetSystem("LogClarityLocation") & "alertmanage.asp?id=" & CStr(intID) & vbCrLf & vbCrLf & strTemp2
			' Below intLogCount nothing is sent, yet the update after this block still moves
			' LastProcessed past these rows, so they are not counted again.
			If intResultCount >= intLogCount Then
				Try
					'Send to alert manager
					strTemp = "Alert Message Summary: " & CStr(intResultCount) & " event(s) occurred within " & CStr(intSuppression) & " minute(s). Links below indicate the quantity of unique events that occurred based on the alert settings and the interval set for the alert. To reduce the number of alert messages for this event you may increase the interval for this alert within the alert set up area." & vbCrLf & vbCrLf & strTemp2
					' intVKey is passed as its initial 0 when strEMail is blank and as 3
					' otherwise. The key that Messages returns builds the alert manager link, and
					' a failure here is ignored so the e-mail is still built.
					If Trim(strEMail) = "" Then
						strVKey = Messages(intOwnerID, "Alert Triggered: " & CStr(strName), strTemp, intSeverity, strAlertCategory, strColor, intVKey)
					Else
						intVKey = 3
						strVKey = Messages(intOwnerID, "Alert Triggered: " & CStr(strName), strTemp, intSeverity, strAlertCategory, strColor, intVKey)
					End If
				Catch exc As Exception
				End Try
				' Each step prepends, so the e-mail reads ticket number, summary, alert manager
				' link, configuration link, then the event blocks.
				strTemp2 = "Go to Alert Manager: " & strWebAddress & GetSystem("LogClarityLocation") & "alertdetail.asp?key=" & strVKey & vbCrLf & vbCrLf & strTemp2
				'Send to E-Mail Recipients
				strTemp2 = "Alert Message Summary: " & CStr(intResultCount) & " event(s) occurred within " & CStr(intSuppression) & " minute(s). Links below indicate the quantity of unique events that occurred based on the alert settings and the interval set for the alert. To reduce the number of alert messages for this event you may increase the interval for this alert within the alert set up area." & vbCrLf & vbCrLf & strTemp2
				'Display Ticket Number
				strTemp2 = "Ticket Number: " & CStr(intVKey) & vbCrLf & vbCrLf & strTemp2
				' Send errors are ignored so the command and the schedule update still run.
				Try
					EmailSend(strEMail, "Alert Triggered: " & CStr(strName), strTemp2, 2)
				Catch exc As Exception
				End Try
				'Attempt Command Line
				Try
					If strCommand <> "" Then
						' strCommand is passed as cscript's arguments; the process is not awaited
						' and start errors are ignored.
						System.Diagnostics.Process.Start("cscript.exe", strCommand)
					End If
				Catch exc As Exception
				End Try
			End If
			objRecordsetTemp.Open("update lfAlerts set LastRun = GETDATE(),NextRun = '" & CStr(DateAdd("n", intSuppression, Now)) & "',LastProcessed = " & CStr(intLastID) & " where ID = " & CStr(intID), objDataAccessTemp)
		End If
		objRecordsetTemp = Nothing
		Finally
		'Housekeeping
		objDataAccessTemp.Close()
		objDataAccessTemp = Nothing
		End Try
	End Function
	
End Class
