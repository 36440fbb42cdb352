' Runs one scheduled report for a Windows service and then advances its next run time.
' GenerateReport takes one of two paths. An advanced report runs marker-delimited query sections
' against the main, SQL and syslog databases and mails the returned rows as plain text. A standard
' report stores its parameters in lfConfig under a new GUID and mails a download link built from
' that GUID. Both paths share one ADO connection, which is switched between databases by rewriting
' the DATABASE= part of DSN, and both finish by updating lfReports.NextRun.
Partial Public Class lfController
    Inherits System.ServiceProcess.ServiceBase

    ''' <summary>
    ''' Always returns Nothing; the result is the database writes and the email. strTR collects the
    ''' message body, and whether it is empty decides whether anything is sent.
    ''' </summary>
    Private Function GenerateReport(ByVal intID As Integer, ByVal strName As String, ByVal intPeriod As Short, ByVal strScope As String, ByVal strEMail As String, ByVal intActivityBy As Short, ByVal intActivityTo As Short, ByVal intIndirectActivity As Short, ByVal intLogins As Short, ByVal intOwnerID As Integer, ByVal strNextRun As String, ByVal strLastRun As String) As Object
        Dim strTR As String
        Dim strGUID As String
        Dim rs, mC As Object ' Object for main connection for the report
        Dim i As Integer ' iterator
        Dim strSQL As String ' sql to run
        Dim strReplaced As String ' sql for replaced db
        Dim strTopPerc As String
        Dim strBrief As String

        Dim WebServer As String = GetSystem("WebServer")
        If InStr(1, WebServer, "https://", 1) = 0 And InStr(1, WebServer, "http://", 1) = 0 Then
            WebServer = "http://" & WebServer
        End If
        WebServer = WebServer & GetSystem("LogClarityLocation") & "getreport.asp?id="

        ' Create the connections
        mC = CreateObject("ADODB.Connection")
        ' The connection is opened before the Try, so if Open throws, the Finally block below is
        ' never reached.
        mC.Open(DSN)
        Try
        rs = CreateObject("ADODB.Recordset")

        ' Time to build the report... several things need to always be included then we can add other stuff based on selected options

        If intActivityBy = 7 Then ' Advanced report. Ignore everything else and just get the query results.
            ' Each section of the advanced query sits between a pair of its markers, and index 1
            ' of the Split is the text after the first marker. For "[MaxResults]50[MaxResults]",
            ' strTopPerc becomes "50". Every marker read here must be present, or reading index 1
            ' raises an exception.
            strSQL = GetAdvancedQuery(Split(strScope, "[Advanced]")(1))
            strTopPerc = Split(strSQL, "[MaxResults]")(1)
            strBrief = Split(strSQL, "[ReportSecurity]")(1)
            If strBrief <> "" Then
                strBrief = MakeQuery(strBrief, GetStartTime(strNextRun, strLastRun, intPeriod), strTopPerc)
                rs.Open(strBrief, mC)

                ' Each row becomes "FieldName: value" lines, skipping any column whose name
                ' contains "Hidden" (a case-sensitive match). A blank line follows each row, and
                ' another follows the section, but only once some text exists.
                Do While Not rs.Bof And Not rs.EOF
                    For i = 0 To rs.Fields.Count - 1
                        If InStr(rs.Fields(i).Name, "Hidden") = 0 Then
                            strTR = strTR & rs.Fields(i).Name & ": " & rs.Fields(i).Value & vbCrLf
                        End If
                    Next

                    If strTR <> "" Then strTR = strTR & vbCrLf

                    rs.MoveNext()
                Loop
                If strTR <> "" Then strTR = strTR & vbCrLf
                rs.Close()
            End If

            strBrief = Split(strSQL, "[ReportLogins]")(1)
            If strBrief <> "" Then
                strBrief = MakeQuery(strBrief, GetStartTime(strNextRun, strLastRun, intPeriod), strTopPerc)
                rs.Open(strBrief, mC)
                Do While Not rs.Bof And Not rs.EOF
                    For i = 0 To rs.Fields.Count - 1
                        If InStr(rs.Fields(i).Name, "Hidden") = 0 Then
                            strTR = strTR & rs.Fields(i).Name & ": " & rs.Fields(i).Value & vbCrLf
                        End If
                    Next
                    If strTR <> "" Then strTR = strTR & vbCrLf
                    rs.MoveNext()
                Loop
                If strTR <> "" Then strTR = strTR & vbCrLf
                rs.Close()

            End If

            ' When SQLDBCheck returns 1, the ReportSQL section runs against lfEventsSQL. The
            ' connection is pointed back at DSN afterwards so that ReportAS reads the main
            ' database.
            If SQLDBCheck("lfEventsSQL") = 1 Then
                mC.Close()
                mC.Open(Replace(DSN, "DATABASE=lfEvents", "DATABASE=lfEventsSQL"))
            End If

            strBrief = Split(strSQL, "[ReportSQL]")(1)
            If strBrief <> "" Then
                strBrief = MakeQuery(strBrief, GetStartTime(strNextRun, strLastRun, intPeriod), strTopPerc)
                rs.Open(strBrief, mC)
                Do While Not rs.Bof And Not rs.EOF
                    For i = 0 To rs.Fields.Count - 1
                        If InStr(rs.Fields(i).Name, "Hidden") = 0 Then
                            strTR = strTR & rs.Fields(i).Name & ": " & rs.Fields(i).Value & vbCrLf
                        End If
                    Next
                    If strTR <> "" Then strTR = strTR & vbCrLf
                    rs.MoveNext()
                Loop
                If strTR <> "" Then strTR = strTR & vbCrLf
                rs.Close()

            End If

            If SQLDBCheck("lfEventsSQL") = 1 Then
                mC.Close()
                mC.Open(DSN)
            End If

            strBrief = Split(strSQL, "[ReportAS]")(1)
            If strBrief <> "" Then
                strBrief = MakeQuery(strBrief, GetStartTime(strNextRun, strLastRun, intPeriod), strTopPerc)
                rs.Open(strBrief, mC)
                Do While Not rs.Bof And Not rs.EOF
                    For i = 0 To rs.Fields.Count - 1
                        If InStr(rs.Fields(i).Name, "Hidden") = 0 Then
                            strTR = strTR & rs.Fields(i).Name & ": " & rs.Fields(i).Value & vbCrLf
                        End If
                    Next
                    If strTR <> "" Then strTR = strTR & vbCrLf
                    rs.MoveNext()
                Loop
                If strTR <> "" Then strTR = strTR & vbCrLf
                rs.Close()

            End If

            mC.Close()
            ' The syslog section always uses lfEventsSyslog. The reopen at the end of the section
            ' is needed so the NextRun update below writes to the main database.
            mC.Open(Replace(DSN, "DATABASE=lfEvents", "DATABASE=lfEventsSyslog"))

            strBrief = Split(strSQL, "[ReportSyslog]")(1)
            If strBrief <> "" Then
                strBrief = MakeQuery(strBrief, GetStartTime(strNextRun, strLastRun, intPeriod), strTopPerc)
                rs.Open(strBrief, mC)
                Do While Not rs.Bof And Not rs.EOF
                    For i = 0 To rs.Fields.Count - 1
                        If InStr(rs.Fields(i).Name, "Hidden") = 0 Then
                            strTR = strTR & rs.Fields(i).Name & ": " & rs.Fields(i).Value & vbCrLf
                        End If
                    Next
                    If strTR <> "" Then strTR = strTR & vbCrLf
                    rs.MoveNext()
                Loop
                If strTR <> "" Then strTR = strTR & vbCrLf
                rs.Close()

            End If

            mC.Close()
            mC.Open(DSN)

            ' Jumps past the link setup, so strTR holds the query output rather than a download
            ' message.
            GoTo skipAdvanced
        End If
        ' Serialises the report parameters as marker-wrapped values, in the same bracket style as
        ' the advanced sections. The end time is the scheduled run time itself.
        strReplaced = "[Name]" & strName & "[Name]"
        strReplaced = strReplaced & "[BaseDN]" & strScope & "[BaseDN]"
        strReplaced = strReplaced & "[ActivityBy]" & CStr(intActivityBy) & "[ActivityBy]"
        strReplaced = strReplaced & "[StartTime]" & GetStartTime(strNextRun, strLastRun, intPeriod) & "[StartTime]"
        strReplaced = strReplaced & "[EndTime]" & strNextRun & "[EndTime]"

        strGUID = System.Guid.NewGuid().ToString

        ' For standard reports, strTR is set only when an address is given, so a report with no
        ' address is just rescheduled.
        If strEMail <> "" Then
            strTR = "Your LogClarity report is ready for download: " & vbCrLf
            strTR = strTR & WebServer & strGUID
        End If

skipAdvanced:

        ' If no relevant events exist, don't send out the report
        If strTR = "" Or strNextRun = "1/1/1900" Then
            rs.Open("update lfReports set NextRun = '" & GetNextTime(strNextRun, strLastRun, intPeriod) & "' where ID = " & intID, mC)
        Else

            If intActivityBy = 7 Then
                Try
                    ' Mail errors are swallowed so the NextRun update below still runs.
                    EmailSend(strEMail, "LogClarity Report: " & strName, strTR, 2)
                Catch ex As Exception

                End Try
            Else
                ' Stored report links are the lfConfig rows with Number = 10. Those older than 30
                ' days are purged before the new one is added.
                Dim strInsertSQL As String = "delete from lfConfig where Number = 10 And TStamp < GETDATE() - 30"
                rs.Open(strInsertSQL, mC)
                ' Single quotes in the parameter string are doubled so they survive inside the SQL
                ' literal. The GUID in Name is the key that the emailed link carries.
                strInsertSQL = "insert into lfConfig (Name,String,Number,TStamp) values('" & strGUID & "','" & Replace(strReplaced, "'", "''") & "',10,GETDATE())"
                rs.Open(strInsertSQL, mC)
                Try
                    EmailSend(strEMail, "LogClarity Report Notification: " & strName, strTR, 2)
                Catch ex As Exception

                End Try
            End If

            ' Reschedules only after the send attempt, whether or not it succeeded.
            rs.Open("update lfReports set NextRun = '" & GetNextTime(strNextRun, strLastRun, intPeriod) & "' where ID = " & intID, mC)
        End If

        rs = Nothing
        Finally
            ' A State other than zero means the connection is still open. This closes it after
            ' exceptions as well as after a normal finish.
            If mC.State <> 0 Then mC.Close()
        End Try
        mC = Nothing

        Return Nothing
    End Function

End Class
