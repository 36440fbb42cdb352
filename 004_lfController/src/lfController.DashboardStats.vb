' GenerateDashboard reads one alert from lfAlerts, counts matching syslog rows over the last one
' and seven days, and stores those counts with the alert's details as one lfStats row. It then
' moves the alert's schedule forward and saves a new last-processed syslog ID. Next it drops
' expired rows from lfLogStats and lfLoginStats. For each distinct BaseDN in lfusers, it rebuilds
' type 100 rows with insert-select statements on the main database, and copies type 101 rows in
' from a second connection one row at a time. The rst recordset is reused for every statement, and
' the BaseDN select must be the last one opened on it because the outer loop walks that result.
Option Strict Off
Option Explicit On
Partial Public Class lfController
	Inherits System.ServiceProcess.ServiceBase
	
	''' <summary>
	''' Only intType, intID, strName, intOwnerID and intLastProcessed feed the queries; intType is
	''' stored plus 100, so type 3 is written as 103.
	''' </summary>
	Private Function GenerateDashboard(ByVal intType As Short, ByRef intID As Integer, ByRef strName As String, ByRef intSuppression As Integer, ByRef strEMail As String, ByRef intLastProcessed As Long, ByRef intOwnerID As Integer, ByRef intSeverity As Short, ByRef strAlertCategory As String, ByRef strColor As String, ByRef intLogCount As Integer, ByRef strCommand As String)
		
		Dim intFieldQuoted() As Short = {1, 1, 1, 0, 0, 0, 0, 0, 0, 0, 0, 0, 1, 1, 0, 0, 0, 1, 1}
		' Indexes line up with the lfAlerts select below: position 8 filters on the host string,
		' and positions 17 and 18 filter on facility and priority.
		Dim strFieldNames() As String = {"", "", "", "", "", "", "", "", "b.[String]", "", "", "", "", "", "", "", "", "a.[Facility]", "a.[Priority]"}
		
		Dim intField As Short
		Dim objSettings As Object
		Dim rst As Object
		Dim cnn1 As Object
		Dim rst1 As Object
		Dim strFilter As String
		Dim strSortConstraint As String
		
		Dim cnn10 As Object
		Dim rst10 As Object
		Dim rst11 As Object
		Dim cnn11 As Object
		
		Dim strSyslog As String
		Dim strSyslogMessageFilter As String
		Dim strBind As String
		Dim strMessage As String
		Dim strSQL As String
		Dim strSQL7 As String
		Dim strGroupIDs As String
		Dim strBaseDN As String
		
		Dim intFacility As Integer
		Dim intPriority As Integer
		
		Dim intSyslogID As Long
		
		' Taken before any counting and written back as LastProcessed in the lfAlerts update
		' below.
		intSyslogID = GetLastSyslogID(Now, 0, 0, intLastProcessed)
		
		objSettings = CreateObject("ADODB.Connection")
		objSettings.Open(DSN)
		
		rst = CreateObject("ADODB.Recordset")
		cnn1 = CreateObject("ADODB.Connection")
		
		' The syslog tables are in a separate database, reached by editing the database name in
		' DSN.
		cnn1.Open(Replace(DSN, "DATABASE=lfEvents", "DATABASE=lfEventsSyslog"))
		
		rst1 = CreateObject("ADODB.Recordset")
		' Later filters use the aliases a, b (host strings) and c (message strings), so these
		' aliases must stay as they are.
		strSortConstraint = "select count(*) from lfSyslog a inner join lfString b on a.[Host] = b.[ID] inner join lfMessageNS c on a.[Message] = c.[ID]"
		strFilter = ""
		
		' The column order here sets the field indexes read below: 8 is Target, 17 is ClientDNCE
		' and 18 is TargetDNCE.
		strSyslog = "select a.[SorF], a.[EventID], a.[Agent], a.[Description], a.[Client], a.[ClientDomain], a.[ClientGUID], a.[ClientDN], a.[Target], a.[TargetDomain], a.[TargetGUID], a.[TargetDN], a.[TargetObjectType], a.[Attribute], a.[Param], a.[ParamGUID], a.[ParamDN], a.[ClientDNCE], a.[TargetDNCE] from lfAlerts a where a.[ID] = " & CStr(intID)
		
		rst.Open(strSyslog, objSettings)
		
		' If no alert row matches intID, strBind stays empty, so the counts cover every syslog row
		' in each window and facility and priority are stored as 0.
		If Not rst.BOF And Not rst.EOF Then
			
			intField = 8
			
			If rst.Fields(intField).Value <> "" Then
				' Single quotes are doubled, so O'Brien becomes 'O''Brien' in the SQL.
				strBind = strBind & " and " & strFieldNames(intField) & " = '" & Replace(rst.Fields(intField).Value, "'", "''") & "'"
				strMessage = rst.Fields(intField).Value
			End If
			
			intField = 17
			' These columns are assigned to Integer, so they must hold numbers; they are always
			' added as filters, unlike the optional host filter.
			intFacility = rst.Fields(intField).Value
			strBind = strBind & " and " & strFieldNames(intField) & " = " & CStr(intFacility)
			
			intField = 18
			intPriority = rst.Fields(intField).Value
			strBind = strBind & " and " & strFieldNames(intField) & " = " & CStr(intPriority)
			
		End If
		
		rst.Close()
		
		' The two counts differ only in the window, one day or seven days back from GETUTCDATE();
		' GetContainsString adds conditions on the message text for this alert.
		strSQL = strSortConstraint & strSyslogMessageFilter & " where a.[TimeGenerated] > GETUTCDATE() - 1" & strBind & GetContainsString(intID, "c.[String]") & strFilter
		strSQL7 = strSortConstraint & strSyslogMessageFilter & " where a.[TimeGenerated] > GETUTCDATE() - 7" & strBind & GetContainsString(intID, "c.[String]") & strFilter
		
		rst1.Open(strSQL, cnn1)
		
		' The summary is comma-separated: owner, 1-day count, 7-day count, name, message,
		' facility, priority, then two more strings; for example owner 5 with counts 12 and 40
		' starts "OWNERID=5,12,40,...".
		strGroupIDs = "OWNERID=" & CStr(intOwnerID) & "," & rst1.Fields(0).Value
		rst1.Close()
		
		rst1.Open(strSQL7, cnn1)
		
		strGroupIDs = strGroupIDs & "," & rst1.Fields(0).Value & "," & strName & "," & strMessage & "," & intFacility & "," & intPriority & "," & GetContainsString2(intID) & "," & GetContainsString3(intID)
		
		rst1.Close()
		
		' The Count column receives the alert ID, and the summary goes into DNReference with
		' quotes doubled and "--" removed.
		rst.Open("insert into lfStats (Type, TStamp, Count, DNReference) values(" & CStr(intType + 100) & ",'" & CStr(Date.UtcNow) & "'," & CStr(intID) & ",'" & Replace(Replace(strGroupIDs, "'", "''"), "--", "") & "')", objSettings)
		
		' NextRun keeps only the text before the first space in tomorrow's date-time, so CDate
		' turns it into midnight of the next day; LastRun uses server local time.
		rst.Open("update lfAlerts set LastRun = GETDATE(),NextRun = '" & CStr(CDate(Left(CStr(DateAdd("d", 1, Now)), InStr(CStr(DateAdd("d", 1, Now)), " ") - 1))) & "',LastProcessed = " & CStr(intSyslogID) & " where ID = " & CStr(intID), objSettings)
		
		' DN holds the window length in days, as set by the inserts below, so each window's rows
		' expire after that many days.
		rst.Open("delete from lfLogStats where (Type = 100 or Type = 101) and DN = 1 and TStamp < GETUTCDATE() - 1", objSettings)
		rst.Open("delete from lfLogStats where (Type = 100 or Type = 101) and DN = 7 and TStamp < GETUTCDATE() - 7", objSettings)
		rst.Open("delete from lfLoginStats where Type = 100 and DN = 1 and TStamp < GETUTCDATE() - 1", objSettings)
		rst.Open("delete from lfLoginStats where Type = 100 and DN = 7 and TStamp < GETUTCDATE() - 7", objSettings)
		
		' This result stays open on rst and drives the outer loop, one row per distinct BaseDN.
		rst.Open("select BaseDN from lfusers group by BaseDN", objSettings)
		
		cnn1.Close()
		
		cnn10 = CreateObject("ADODB.Connection")
		cnn10.Open(DSN)
		
		rst10 = CreateObject("ADODB.Recordset")
		
		cnn11 = CreateObject("ADODB.Connection")
		
		' When SQLDBCheck returns 1, type 101 rows come from the lfEventsSQL database; otherwise
		' they come from the same database as type 100.
		If SQLDBCheck("lfEventsSQL") = 1 Then
			cnn11.Open(Replace(DSN, "DATABASE=lfEvents", "DATABASE=lfEventsSQL"))
		Else
			cnn11.Open(DSN)
		End If
		
		rst11 = CreateObject("ADODB.Recordset")
		
		While Not rst.EOF And Not rst.BOF
			
			' Appending "" turns a null BaseDN into text before its quotes are doubled.
			strBaseDN = Replace(rst.Fields(0).Value & "", "'", "''")
			
			' A log counts if its client, target, target-object or parameter DN ends with the
			' BaseDN; because the joins are inner joins, a log needs all four DN IDs present in
			' lfDN to be counted.
			rst10.Open("insert into lfLogStats (Type,TStamp,Name,Domain,DN,Count,DNReference) (select 100,GETUTCDATE() - 1,a.[Description],0,1,Count(*),'" & strBaseDN & "' from lfLogs a inner join lfDN b on a.[ClientDN] = b.[ID] inner join lfDN c on a.[TargetDN] = c.[ID] inner join lfDN d on a.[TargetODN] = d.[ID] inner join lfDN e on a.[ParamDN] = e.[ID] where (b.[String] LIKE '%" & strBaseDN & "' or c.[String] LIKE '%" & strBaseDN & "' or d.[String] LIKE '%" & strBaseDN & "' or e.[String] LIKE '%" & strBaseDN & "') and a.[TimeGenerated] > GETUTCDATE() - 1 group by a.[Description])", cnn10)
			
			rst10.Open("insert into lfLogStats (Type,TStamp,Name,Domain,DN,Count,DNReference) (select 100,GETUTCDATE() - 7,a.[Description],0,7,Count(*),'" & strBaseDN & "' from lfLogs a inner join lfDN b on a.[ClientDN] = b.[ID] inner join lfDN c on a.[TargetDN] = c.[ID] inner join lfDN d on a.[TargetODN] = d.[ID] inner join lfDN e on a.[ParamDN] = e.[ID] where (b.[String] LIKE '%" & strBaseDN & "' or c.[String] LIKE '%" & strBaseDN & "' or d.[String] LIKE '%" & strBaseDN & "' or e.[String] LIKE '%" & strBaseDN & "') and a.[TimeGenerated] > GETUTCDATE() - 7 group by a.[Description])", cnn10)
			
			' Login counts are grouped by login type and matched on the client, computer and
			' parameter DNs.
			rst10.Open("insert into lfLoginStats (Type,TStamp,Name,Domain,DN,Count,DNReference) (select 100,GETUTCDATE() - 1,a.[Type],0,1,Count(*),'" & strBaseDN & "' from lfLogins a inner join lfDN b on a.[ClientDN] = b.[ID] inner join lfDN c on a.[ComputerDN] = c.[ID] inner join lfDN d on a.[ParamDN] = d.[ID] where (b.[String] LIKE '%" & strBaseDN & "' or c.[String] LIKE '%" & strBaseDN & "' or d.[String] LIKE '%" & strBaseDN & "') and a.[TimeGenerated] > GETUTCDATE() - 1 group by a.[Type])", cnn10)
			
			rst10.Open("insert into lfLoginStats (Type,TStamp,Name,Domain,DN,Count,DNReference) (select 100,GETUTCDATE() - 7,a.[Type],0,7,Count(*),'" & strBaseDN & "' from lfLogins a inner join lfDN b on a.[ClientDN] = b.[ID] inner join lfDN c on a.[ComputerDN] = c.[ID] inner join lfDN d on a.[ParamDN] = d.[ID] where (b.[String] LIKE '%" & strBaseDN & "' or c.[String] LIKE '%" & strBaseDN & "' or d.[String] LIKE '%" & strBaseDN & "') and a.[TimeGenerated] > GETUTCDATE() - 7 group by a.[Type])", cnn10)
			
			' This is the same query as the type 100 log count, but it runs on cnn11, so its rows
			' are copied into cnn10 one at a time.
			rst11.Open("select 101,GETUTCDATE() - 1,a.[Description],0,1,Count(*),'" & strBaseDN & "' from lfLogs a inner join lfDN b on a.[ClientDN] = b.[ID] inner join lfDN c on a.[TargetDN] = c.[ID] inner join lfDN d on a.[TargetODN] = d.[ID] inner join lfDN e on a.[ParamDN] = e.[ID] where (b.[String] LIKE '%" & strBaseDN & "' or c.[String] LIKE '%" & strBaseDN & "' or d.[String] LIKE '%" & strBaseDN & "' or e.[String] LIKE '%" & strBaseDN & "') and a.[TimeGenerated] > GETUTCDATE() - 1 group by a.[Description]", cnn11)
			
			While Not rst11.EOF And Not rst11.BOF
				
				' Each text field is quoted again because it is written into a new literal insert.
				rst10.Open("insert into lfLogStats (Type,TStamp,Name,Domain,DN,Count,DNReference) values(" & rst11.Fields(0).Value & ",'" & rst11.Fields(1).Value & "','" & Replace(rst11.Fields(2).Value & "", "'", "''") & "'," & rst11.Fields(3).Value & "," & rst11.Fields(4).Value & "," & rst11.Fields(5).Value & ",'" & Replace(rst11.Fields(6).Value & "", "'", "''") & "')", cnn10)
				
				rst11.MoveNext()
			End While
			
			rst11.Close()
			
			' Seven-day pass of the same copy.
			rst11.Open("select 101,GETUTCDATE() - 7,a.[Description],0,7,Count(*),'" & strBaseDN & "' from lfLogs a inner join lfDN b on a.[ClientDN] = b.[ID] inner join lfDN c on a.[TargetDN] = c.[ID] inner join lfDN d on a.[TargetODN] = d.[ID] inner join lfDN e on a.[ParamDN] = e.[ID] where (b.[String] LIKE '%" & strBaseDN & "' or c.[String] LIKE '%" & strBaseDN & "' or d.[String] LIKE '%" & strBaseDN & "' or e.[String] LIKE '%" & strBaseDN & "') and a.[TimeGenerated] > GETUTCDATE() - 7 group by a.[Description]", cnn11)
			
			While Not rst11.EOF And Not rst11.BOF
				
				rst10.Open("insert into lfLogStats (Type,TStamp,Name,Domain,DN,Count,DNReference) values(" & rst11.Fields(0).Value & ",'" & rst11.Fields(1).Value & "','" & Replace(rst11.Fields(2).Value & "", "'", "''") & "'," & rst11.Fields(3).Value & "," & rst11.Fields(4).Value & "," & rst11.Fields(5).Value & ",'" & Replace(rst11.Fields(6).Value & "", "'", "''") & "')", cnn10)
				
				rst11.MoveNext()
			End While
			
			rst11.Close()
			
			' Advancing to the next BaseDN ends the outer loop after the last one.
			rst.MoveNext()
		End While
		
		rst.close()
		objSettings.Close()
		cnn10.Close()
		cnn11.Close()
		
		rst = Nothing
		rst1 = Nothing
		objSettings = Nothing
		cnn1 = Nothing
	End Function
End Class
