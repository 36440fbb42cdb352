' Database housekeeping and alert dispatch for the service. Each method opens its own ADO
' connection from DSN, runs its SQL, and closes the recordset and connection before returning, so
' the methods share no open state. ProcessAlerts reads the enabled alerts that are due, restricts
' each one's command path, and passes the row's values to one of six GenerateAlertType handlers
' chosen by the Type column. GetDSTOffset returns 1 or 0 depending on whether the current UTC time
' falls in a user's window or, failing that, the system window. AgentExists looks up an agent by
' ID, and DeleteLogsWithoutAgents repeatedly calls two deletion procedures for an agent ID.
Option Strict Off
Option Explicit On

Imports System.Configuration.Install
Imports Microsoft.Win32
Imports System.Timers
Partial Public Class lfController
	Inherits System.ServiceProcess.ServiceBase


    ''' <summary>
    ''' Each deletion procedure must return a date in its first column, and the procedure is called
    ''' again while that date is not later than the current time. The second procedure starts only
    ''' after the first loop ends. The function returns no value.
    ''' </summary>
    Private Function DeleteLogsWithoutAgents(ByVal intID As Integer)

        Dim CurEventDate As Date
        Dim Conn2 As Object
        Dim dateConvert As TimeZone = System.TimeZone.CurrentTimeZone
        Conn2 = CreateObject("ADODB.Connection")
        Conn2.Open(DSN)
        Dim Rs3 As Object = CreateObject("ADODB.Recordset")
        ' Seeding with Now makes the first test true, so each procedure runs at least once.
        CurEventDate = Now

        Do While CurEventDate <= Now
            Rs3.Open("EXEC lfdeleteeventbyagent " & intID & "", Conn2)
            ' A value not already marked local is treated as UTC and shifted to local time before
            ' the comparison, and a returned time later than Now ends the loop.
            CurEventDate = dateConvert.ToLocalTime(Rs3.Fields(0).Value)
            Rs3.Close()
        Loop
        CurEventDate = Now
        Do While CurEventDate <= Now
            Rs3.Open("EXEC lfdeleteloginsbyagent " & intID & "", Conn2)
            CurEventDate = dateConvert.ToLocalTime(Rs3.Fields(0).Value)
            Rs3.Close()
        Loop


        Rs3 = Nothing

        Conn2.Close()

        Conn2 = Nothing

    End Function
    ''' <summary>
    ''' Returns the matching agent ID, or 0 when none is found.
    ''' </summary>
    Private Function AgentExists(ByVal intID As Integer) As Integer
        Dim strSQL As Object
        Dim Conn2 As Object
        Conn2 = CreateObject("ADODB.Connection")
        Conn2.Open(DSN)
        Dim Rs3 As Object = CreateObject("ADODB.Recordset")
        strSQL = "select top 1 ID from lfAgent where ID = " & intID

        Rs3.Open(strSQL, Conn2)


        ' A row exists only when the recordset is at neither EOF nor BOF, and with no row the
        ' caller gets 0.
        If Not Rs3.EOF And Not Rs3.BOF Then
            AgentExists = Rs3.Fields(0).Value
        Else
            AgentExists = 0
        End If
        Rs3.Close()

        Rs3 = Nothing

        Conn2.Close()

        Conn2 = Nothing

    End Function

    ''' <summary>
    ''' Returns 1 when the current UTC time is inside the applicable window and 0 in every other
    ''' case, including a missing user row or a missing system row.
    ''' </summary>
    Public Function GetDSTOffset(ByVal intUserID As Integer) As Short
        Dim strSQL As Object
        Dim Conn2 As Object
        Conn2 = CreateObject("ADODB.Connection")
        Conn2.Open(DSN)
        Dim Rs3 As Object = CreateObject("ADODB.Recordset")
        ' Only a user with DSTEnable = 1 matches, so a missing or disabled user falls straight
        ' through to 0 without consulting lfSystem.
        strSQL = "select top 1 DSTStart, DSTEnd, DSTEnable from lfUsers where ID = " & intUserID & " and DSTEnable = 1"

        Rs3.Open(strSQL, Conn2)


        If Not Rs3.EOF And Not Rs3.BOF Then
            ' If either user bound equals the tested value, the lfSystem window is used instead.
            ' The recordset is closed first because an open ADO recordset cannot be opened again.
            If Rs3.Fields(0).Value = "1/1/1900" Or Rs3.Fields(1).Value = "1/1/1900" Then
                Rs3.Close()
                strSQL = "select top 1 DSTStart, DSTEnd from lfSystem"
                Rs3.Open(strSQL, Conn2)
                If Not Rs3.EOF And Not Rs3.BOF Then
                    ' The window is half-open in UTC: with start S and end E, UtcNow equal to S
                    ' yields 1 and UtcNow equal to E yields 0.
                    If DateTime.UtcNow >= Rs3.Fields(0).Value And DateTime.UtcNow < Rs3.Fields(1).Value Then
                        GetDSTOffset = 1
                    Else
                        GetDSTOffset = 0
                    End If
                    Rs3.Close()
                Else
                    Rs3.Close()
                    GetDSTOffset = 0
                End If

            Else
                If DateTime.UtcNow >= Rs3.Fields(0).Value And DateTime.UtcNow < Rs3.Fields(1).Value Then
                    GetDSTOffset = 1
                Else
                    GetDSTOffset = 0
                End If
                Rs3.Close()
            End If
        Else
            Rs3.Close()
            GetDSTOffset = 0
        End If

        Rs3 = Nothing

        Conn2.Close()

        Conn2 = Nothing

    End Function

    Private Function ProcessAlerts()
        Dim strSQL As String
        Dim Conn2 As Object

        Conn2 = CreateObject("ADODB.Connection")
        Conn2.Open(DSN)
        Dim Rs3 As Object = CreateObject("ADODB.Recordset")
        Dim strAlertName As String
        Dim lngLastProcessed As Long
        Dim intLogFilter As Integer
        Dim intAlertID As Integer
        Dim intOwnerID As Integer
        Dim intSeverity As Short
        Dim intNotifyType As Short
        Dim strEmail As String
        Dim intLogCount As Integer
        Dim strAlertCategory As String
        Dim strAlertColor As String
        Dim strCommand As String

        ' Selects only enabled rows with Type below 7 whose NextRun is earlier than the server's
        ' clock. The column order here fixes the Fields indexes read below.
        strSQL = "select ID,Name,Type,Suppression,EMail,LastProcessed,OwnerID,Severity,AlertCategory,Color,LogCount,Command from lfAlerts where Enabled = 1 and Type < 7 and NextRun < GETDATE()"

        Rs3.Open(strSQL, Conn2)

        Do While Not Rs3.EOF And Not Rs3.BOF

            ' If any of these reads fails, for example on a Null in a typed column, the row is
            ' skipped without calling a handler.
            Try
            intAlertID = Rs3.Fields(0).Value
            strAlertName = Rs3.Fields(1).Value
            intNotifyType = Rs3.Fields(2).Value
            intLogFilter = Rs3.Fields(3).Value
            strEmail = Rs3.Fields(4).Value
            lngLastProcessed = Rs3.Fields(5).Value
            intOwnerID = Rs3.Fields(6).Value
            intSeverity = Rs3.Fields(7).Value
            strAlertCategory = Rs3.Fields(8).Value
            strAlertColor = Rs3.Fields(9).Value
            intLogCount = Rs3.Fields(10).Value
            Catch ex As Exception
                Rs3.MoveNext()
                Continue Do
            End Try
            ' Appending an empty string turns a Null command into an empty one, so that alert gets
            ' no command.
            strCommand = Rs3.Fields(11).Value & ""
            If strCommand <> "" Then

                ' A command is kept only when its first 13 characters match this prefix, ignoring
                ' case, and is cleared otherwise. A kept command has each '..' and '|' removed and
                ' each doubled backslash pair replaced by one, so C:\LCScripts\a..\b.bat becomes
                ' C:\LCScripts\a\b.bat.
                If UCase(Left(strCommand, 13)) = "C:\LCSCRIPTS\" Then
                    strCommand = Replace(Replace(Replace(Rs3.Fields(11).Value, "..", ""), "|", ""), "\\", "\")
                Else
                    strCommand = ""
                End If
            End If
            ' The cursor advances before the handler runs, and each handler's exception is
            ' logged and not rethrown, so one failing alert never stops the rest.
            Rs3.MoveNext()
            ' Types 1 to 6 each go to their own handler with identical arguments. Any other Type
            ' value that passes the query, such as 0, skips the row after the cursor has moved.
            If intNotifyType = 1 Then
                Try
                    GenerateAlertType1(intAlertID, strAlertName, intLogFilter, strEmail, lngLastProcessed, intOwnerID, intSeverity, strAlertCategory, strAlertColor, intLogCount, strCommand)
                Catch ex As Exception
                    WriteAppLog("Alert " & strAlertName & " failed: " & ex.Message)
                End Try
            ElseIf intNotifyType = 2 Then
                Try
                    GenerateAlertType2(intAlertID, strAlertName, intLogFilter, strEmail, lngLastProcessed, intOwnerID, intSeverity, strAlertCategory, strAlertColor, intLogCount, strCommand)
                Catch ex As Exception
                    WriteAppLog("Alert " & strAlertName & " failed: " & ex.Message)
                End Try
            ElseIf intNotifyType = 3 Then
                Try
                    GenerateAlertType3(intAlertID, strAlertName, intLogFilter, strEmail, lngLastProcessed, intOwnerID, intSeverity, strAlertCategory, strAlertColor, intLogCount, strCommand)
                Catch ex As Exception
                    WriteAppLog("Alert " & strAlertName & " failed: " & ex.Message)
                End Try
            ElseIf intNotifyType = 4 Then
                Try
                    GenerateAlertType4(intAlertID, strAlertName, intLogFilter, strEmail, lngLastProcessed, intOwnerID, intSeverity, strAlertCategory, strAlertColor, intLogCount, strCommand)
                Catch ex As Exception
                    WriteAppLog("Alert " & strAlertName & " failed: " & ex.Message)
                End Try
            ElseIf intNotifyType = 5 Then
                Try
                    GenerateAlertType5(intAlertID, strAlertName, intLogFilter, strEmail, lngLastProcessed, intOwnerID, intSeverity, strAlertCategory, strAlertColor, intLogCount, strCommand)
                Catch ex As Exception
                    WriteAppLog("Alert " & strAlertName & " failed: " & ex.Message)
                End Try
            ElseIf intNotifyType = 6 Then
                Try
                    GenerateAlertType6(intAlertID, strAlertName, intLogFilter, strEmail, lngLastProcessed, intOwnerID, intSeverity, strAlertCategory, strAlertColor, intLogCount, strCommand)
                Catch ex As Exception
                    WriteAppLog("Alert " & strAlertName & " failed: " & ex.Message)
                End Try
            End If
        Loop

        ' The recordset and connection stay open for the whole pass, so every handler runs while
        ' they are still open.
        Rs3.Close()
        Rs3 = Nothing

        Conn2.Close()

        Conn2 = Nothing
    End Function

End Class
