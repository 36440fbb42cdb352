' Runs the scheduled-report work of the service. ProcessReports selects every enabled lfReports
' row whose NextRun has passed and passes that row's columns to GenerateReport.
' GeneratePrivUserStats14 counts syslog messages containing a given name over the last seven days
' and over the last day, then writes both counts, each with the syslog server's UTC time, into the
' matching lfAlerts row. GetStartTime and GetNextTime return the start and end of a report window
' as date strings. Each takes a period in days: 1, 7, 30, or any other value, which is treated as
' quarterly.
Partial Public Class lfController
    Inherits System.ServiceProcess.ServiceBase

#Region " Variables "
#End Region

#Region " Common Functions "
    Private Function GeneratePrivUserStats14(ByRef intID As Integer, ByRef strName As String, ByRef intSuppression As Integer, ByRef strEMail As String, ByRef intLastProcessed As Long, ByRef intOwnerID As Integer, ByRef intSeverity As Short, ByRef strAlertCategory As String, ByRef strColor As String, ByRef intLogCount As Integer, ByRef strCommand As String)
        Dim intAccountSeverity As Short = GetAccountInfo(intOwnerID, "Control")
        Dim connM, conn2 As Object
        Dim dtTimestamp, dtFourHours2 As Date
        Dim intLogCount10Today, intLogCount10 As Integer
        Dim strQuery As String
        Dim strSafeName As String

        connM = CreateObject("ADODB.Connection")
        connM.Open(DSN)
        Try

        Dim rs As Object
        rs = CreateObject("ADODB.Recordset")

        conn2 = CreateObject("ADODB.Connection")
        ' Points the second connection at the syslog database by editing the DATABASE clause of
        ' DSN. If DSN lacks that exact text, Replace leaves it unchanged and the queries run
        ' against the main database.
        conn2.Open(Replace(DSN, "DATABASE=lfEvents", "DATABASE=lfEventsSyslog"))

        Dim rsGetUTC2 As Object

        rsGetUTC2 = CreateObject("ADODB.Recordset")
        ' Reads the time from the syslog server's own UTC clock, so the stored timestamps match
        ' the clock used by the GETUTCDATE() filters below.
        rsGetUTC2.Open("select GETUTCDATE()", conn2)
        dtTimestamp = rsGetUTC2.Fields(0).Value
        rsGetUTC2.Close()

        ' Doubling single quotes keeps the SQL literal closed. Doubling double quotes keeps the
        ' name inside the quoted phrase given to CONTAINS. For example, O'Brien becomes O''Brien.
        strSafeName = Replace(Replace(strName, "'", "''"), """", """""")
        ' In SQL Server datetime arithmetic, GETUTCDATE() - 7 means seven days ago, so this counts
        ' matches from the last week.
        strQuery = "select count(*) from lfSyslog a inner join lfMessageNS b on a.[Message] = b.[ID] where contains(b.[String],'""" & strSafeName & """') and a.[TimeGenerated] > GETUTCDATE() - 7"
        rsGetUTC2.Open(strQuery, conn2)
        intLogCount10Today = rsGetUTC2.Fields(0).Value
        rsGetUTC2.Close()

        rsGetUTC2.Open("select GETUTCDATE()", conn2)
        dtFourHours2 = rsGetUTC2.Fields(0).Value
        rsGetUTC2.Close()

        strQuery = "select count(*) from lfSyslog a inner join lfMessageNS b on a.[Message] = b.[ID] where contains(b.[String],'""" & strSafeName & """') and a.[TimeGenerated] > GETUTCDATE() - 1"
        rsGetUTC2.Open(strQuery, conn2)
        intLogCount10 = rsGetUTC2.Fields(0).Value
        rsGetUTC2.Close()

        ' Stores each value as "count[LCBR]time". The one-day count goes into AlertCategory and
        ' the seven-day count into LastRun. The Date values are turned into text by concatenation,
        ' so their format follows the service's current culture.
        rs.Open("update lfAlerts set AlertCategory = '" & intLogCount10 & "[LCBR]" & dtFourHours2 & "', LastRun = '" & intLogCount10Today & "[LCBR]" & dtTimestamp & "' where ID = " & intID, connM)

        rs = Nothing
        rsGetUTC2 = Nothing
        Finally
        connM.Close()
        connM = Nothing
        ' The State check skips Close when conn2 was never opened (adStateClosed is 0). The IsNot
        ' Nothing test covers a failure before conn2 was created.
        If conn2 IsNot Nothing AndAlso conn2.State <> 0 Then conn2.Close()
        conn2 = Nothing
        End Try
    End Function

    Private Function ProcessReports()
        Dim intActivityBy, intActivityTo As Short
        Dim intID As Integer
        Dim intIndirect, intLogin As Short
        Dim intOwnerID As Integer
        Dim Freq As Short
        Dim conn As Object
        Dim strEmail, strLastProcessed, strName, strNextRun, strSQL, strBaseDN As String

        conn = CreateObject("ADODB.Connection")
        conn.Open(DSN)

        Dim rsReports As Object
        rsReports = CreateObject("ADODB.Recordset")

        ' NextRun is compared with the database server's local time, not UTC.
        strSQL = "select ID,Name,Period,BaseDN,EMail,ActivityBy,ActivityTo,IndirectActivity,Logins,OwnerID,NextRun,LastRun from lfReports where Enabled = 1 and NextRun < GETDATE()"

        Try
        rsReports.Open(strSQL, conn)

        ' On an empty result BOF and EOF are both true, so the loop body never runs.
        Do While Not rsReports.EOF And Not rsReports.BOF
            intID = rsReports.Fields(0).Value
            strName = rsReports.Fields(1).Value
            Freq = rsReports.Fields(2).Value
            strBaseDN = rsReports.Fields(3).Value
            strEmail = rsReports.Fields(4).Value
            intActivityBy = rsReports.Fields(5).Value
            intActivityTo = rsReports.Fields(6).Value
            intIndirect = rsReports.Fields(7).Value
            intLogin = rsReports.Fields(8).Value
            intOwnerID = rsReports.Fields(9).Value
            strNextRun = rsReports.Fields(10).Value
            strLastProcessed = rsReports.Fields(11).Value
            ' The cursor advances before GenerateReport runs, so an exception cannot leave the
            ' loop stuck on the same row.
            rsReports.MoveNext()

            Try
                ' Any exception from one report is swallowed, so the remaining due reports still
                ' run.
                GenerateReport(intID, strName, Freq, strBaseDN, strEmail, intActivityBy, intActivityTo, intIndirect, intLogin, intOwnerID, strNextRun, strLastProcessed)
            Catch ex As Exception
            End Try
        Loop
        Finally
        ' Open may have thrown, so the recordset is closed only if it is open.
        If rsReports.State <> 0 Then rsReports.Close()
        rsReports = Nothing
        conn.Close()
        conn = Nothing
        End Try

    End Function
#End Region

#Region " Time/Date Functions "
    ''' <summary>
    ''' With no last run, returns midnight at the start of the previous calendar period. For period
    ''' 7 on a Wednesday (DayOfWeek 3), -7-3 gives -10 days, which is the Sunday of the previous
    ''' week.
    ''' </summary>
    Private Function GetStartTime(ByVal strTime As String, ByVal strLastRun As String, ByVal intPeriod As Integer) As String
        Dim f1 As String
        Dim tm As TimeSpan
        Dim dt1, dt2, dt3 As Date
        If strLastRun = "" Then
            If intPeriod = 1 Then
                f1 = CDate(DateAdd(DateInterval.Day, -1, Now).Date) & " " & "12:00:00 AM"
            ElseIf intPeriod = 7 Then
                dt1 = DateAdd(DateInterval.Day, -7 - Now.DayOfWeek, Now)
                f1 = CDate(dt1.Date) & " " & "12:00:00 AM"
            ElseIf intPeriod = 30 Then
                dt1 = DateAdd(DateInterval.Month, -1, Now)
                ' For a Now in January, both the month and the year come from the date shifted
                ' back one month, giving December 1 of the previous year.
                f1 = dt1.Month & "/1/" & DateAdd(DateInterval.Month, -1, Now).Year & " " & "12:00:00 AM"
            Else

                'quarterly
                If Now.Month = 1 Or Now.Month = 2 Or _
                Now.Month = 3 Then
                    f1 = "10/1/" & DateAdd(DateInterval.Year, -1, Now).Year & " " & "12:00:00 AM"
                ElseIf Now.Month = 4 Or Now.Month = 5 Or _
                Now.Month = 6 Then
                    f1 = "1/1/" & Now.Year & " " & "12:00:00 AM"
                ElseIf Now.Month = 7 Or Now.Month = 8 Or _
                Now.Month = 9 Then
                    f1 = "4/1/" & Now.Year & " " & "12:00:00 AM"
                ElseIf Now.Month = 10 Or Now.Month = 11 Or _
                Now.Month = 12 Then
                    f1 = "7/1/" & Now.Year & " " & "12:00:00 AM"
                End If
            End If
        Else
            ' Example: strTime is 10 days ago at 08:00 and the period is 7. Adding 7 days is still
            ' 3 days in the past, so the start becomes 7 days before today at 08:00.
            If DateAdd(DateInterval.Day, intPeriod, CDate(strTime)) < Now Then
                dt1 = DateAdd(DateInterval.Day, -1 * intPeriod, Now)


                f1 = CDate(dt1.Date & " " & CDate(strTime).TimeOfDay.ToString)
            Else
                f1 = DateAdd(DateInterval.Day, -1 * intPeriod, CDate(strTime))
            End If
        End If

        Return f1
    End Function

    ''' <summary>
    ''' Mirrors GetStartTime, but moves forward. For period 7 on a Wednesday, 7-3 gives 4 days,
    ''' which is the coming Sunday.
    ''' </summary>
    Private Function GetNextTime(ByVal strTime As String, ByVal strLastRun As String, ByVal intPeriod As Integer) As String
        Dim f1 As String
        Dim tm As TimeSpan
        Dim dt1, dt2, dt3 As Date
        If strLastRun = "" Then
            If intPeriod = 1 Then
                f1 = CDate(DateAdd(DateInterval.Day, 1, Now).Date) & " " & "12:00:00 AM"
            ElseIf intPeriod = 7 Then
                dt1 = DateAdd(DateInterval.Day, 7 - Now.DayOfWeek, Now)
                f1 = CDate(dt1.Date) & " " & "12:00:00 AM"
            ElseIf intPeriod = 30 Then
                dt1 = DateAdd(DateInterval.Month, 1, Now)
                f1 = dt1.Month & "/1/" & DateAdd(DateInterval.Month, 1, Now).Year & " " & "12:00:00 AM"
            Else

                'quarterly
                If Now.Month = 1 Or Now.Month = 2 Or _
                Now.Month = 3 Then
                    f1 = "4/1/" & Now.Year & " " & "12:00:00 AM"
                ElseIf Now.Month = 4 Or Now.Month = 5 Or _
                Now.Month = 6 Then
                    f1 = "7/1/" & Now.Year & " " & "12:00:00 AM"
                ElseIf Now.Month = 7 Or Now.Month = 8 Or _
                Now.Month = 9 Then
                    f1 = "10/1/" & Now.Year & " " & "12:00:00 AM"
                ElseIf Now.Month = 10 Or Now.Month = 11 Or _
                Now.Month = 12 Then
                    ' The last quarter of a year rolls over to January 1 of the next year.
                    f1 = "1/1/" & DateAdd(DateInterval.Year, 1, Now).Year & " " & "12:00:00 AM"
                End If
            End If
        Else
            f1 = DateAdd(DateInterval.Day, intPeriod, CDate(strTime))
            ' Example: strTime is 10 days ago at 08:00 and the period is 7, so strTime + 7 is
            ' already past. The next run becomes 7 days from today at 08:00, which skips the
            ' missed slots.
            If CDate(f1) < Now Then
                dt1 = DateAdd(DateInterval.Day, intPeriod, Now)

                f1 = CDate(dt1.Date & " " & CDate(strTime).TimeOfDay.ToString)
            End If
        End If

        Return f1
    End Function
#End Region

End Class
