' Runs a periodic health check that reports monitoring agents that have gone silent and, on a
' separate schedule, database drives that are low on free space. One ADODB connection and one
' recordset object are reused for every query in turn, so each recordset is closed before the next
' Open. Silent agents are tracked across calls in the shared strBadAgents list, so each outage is
' alerted only once. Disk alerts are throttled through the shared dtNextSpaceCheck time. Agent
' alerts go to the alert store through Messages and then out by email through EmailSend.
Imports System.ServiceProcess
Imports System.Timers
Imports System.Security.Principal
Imports System.Web.Mail
Imports System.Data.SqlClient

Partial Public Class lfController
    Inherits System.ServiceProcess.ServiceBase

    ''' <summary>
    ''' Returns the time five minutes after the check finishes. The agent check runs on every call,
    ''' and the disk check runs only when it is due.
    ''' </summary>
    Private Function CheckAgents() As Date
        'checks for agent status and disk space
        Dim InsertCMD As Object
        Dim rstAgents As Object
        Dim lngKey As Integer
        Dim strDiskspace As String
        Dim strDisks As String
        Dim strDrives As String
        Dim strMessage As String
        Dim strCmd As Object
        Dim strWebAddress As String

        strWebAddress = GetSystem("WebServer")
        If InStr(1, strWebAddress, "https://", CompareMethod.Text) = 0 And _
            InStr(1, strWebAddress, "http://", CompareMethod.Text) = 0 Then
            strWebAddress = "http://" & strWebAddress
        End If

        InsertCMD = CreateObject("ADODB.Connection")
        InsertCMD.Open(DSN)
        rstAgents = CreateObject("ADODB.Recordset")

        ' Agents of types 0, 1, 5, 11 and 14 count as not responding after 15 minutes without
        ' contact, and a LastContact of 0 is excluded.
        strCmd = "select FQDN,LastContact from lfAgent where (Type = 0 or Type = 1 " & _
                 "or Type = 5 or Type = 11 or Type = 14) and " & _
                 "LastContact <> 0 and LastContact < '" & DateAdd("n", -15, Now) & "'"
        rstAgents.Open(strCmd, InsertCMD)

        While Not rstAgents.EOF And Not rstAgents.BOF
            ' strBadAgents holds comma-terminated names, so an agent already listed is skipped and
            ' not reported again while its outage lasts.
            If InStr(strBadAgents, "," & rstAgents.Fields(0).Value & ",") = 0 Then
                strBadAgents = strBadAgents & rstAgents.Fields(0).Value & ","
                strMessage = strMessage & "Agent: " & rstAgents.Fields(0).Value & vbCrLf
                strMessage = strMessage & "Last Contact: " & rstAgents.Fields(1).Value & vbCrLf & vbCrLf
            End If
            rstAgents.MoveNext()
        End While
        rstAgents.Close()

        ' An agent is removed from the list only after contact within the last 5 minutes. One that
        ' last reported between 5 and 15 minutes ago stays listed and is not alerted again.
        strCmd = "select FQDN from lfAgent where LastContact > '" & DateAdd("n", -5, Now) & "'"
        rstAgents.Open(strCmd, InsertCMD)

        While Not rstAgents.EOF And Not rstAgents.BOF
            If InStr(strBadAgents, "," & rstAgents.Fields(0).Value & ",") > 0 Then
                strBadAgents = Replace(strBadAgents, rstAgents.Fields(0).Value & ",", "")
            End If
            rstAgents.MoveNext()
        End While
        rstAgents.Close()

        If strMessage <> "" Then
            strMessage = "The following Log Fidelity Agent(s) are not responding:" & vbCrLf & vbCrLf & strMessage

            Try
                ' If Messages throws, the email below is still sent, and strVKey keeps whatever
                ' value it held before.
                strVKey = Messages(1, "Agents Not Responding", strMessage, 3, "System Alert", "#FF0000", lngKey)
            Catch exc1 As Exception
            End Try

            strMessage = "Ticket Number: " & CStr(lngKey) & vbCrLf & "Go to Alert Manager: " & _
                         strWebAddress & GetSystem("LogClarityLocation") & "alertdetail.asp?key=" & _
                         strVKey & vbCrLf & vbCrLf & strMessage

            Try
                EmailSend(GetAccountInfo(1, "EMail"), "System Alert Triggered: Agents Not Responding", strMessage, 2)
            Catch exc As Exception
                'email send failed, there's nothing else to do
            End Try
        End If

        ' Disk space is checked only once dtNextSpaceCheck has passed. The agent text is cleared
        ' first because strMessage is reused.
        If Now >= dtNextSpaceCheck Then
            strMessage = ""
            ' xp_fixeddrives returns each drive letter with its free space in MB. Drives under
            ' 5000 MB are recorded in strDisks as the amount bracketed by the letter, for example
            ' [E]1200[E].
            rstAgents.Open("EXEC master..xp_fixeddrives", InsertCMD)
            While Not rstAgents.BOF And Not rstAgents.EOF
                If rstAgents.Fields(1).Value < 5000 Then
                    strDisks = strDisks & "[" & rstAgents.Fields(0).Value & "]" & _
                               rstAgents.Fields(1).Value & "[" & rstAgents.Fields(0).Value & "]"
                End If
                rstAgents.MoveNext()
            End While

            rstAgents.Close()
            If strDisks <> "" Then
                rstAgents.Open("select * from lfEvents..sysfiles", InsertCMD)
                While Not rstAgents.BOF And Not rstAgents.EOF
                    ' Field 8 of sysfiles is taken as the file path, and the text before its colon
                    ' as the drive letter. A file at E:\data\x.mdf matches [E] when E is low,
                    ' which adds E once to strDrives and adds the path to the affected file list.
                    If InStr(strDisks, "[" & Split(rstAgents.Fields(8).Value, ":")(0) & "]") > 0 Then
                        If InStr(strDrives, Split(rstAgents.Fields(8).Value, ":")(0) & ",") = 0 Then
                            strDrives = strDrives & Split(rstAgents.Fields(8).Value, ":")(0) & ","
                        End If
                        strDiskspace = strDiskspace & rstAgents.Fields(8).Value & vbCrLf
                    End If
                    rstAgents.MoveNext()
                End While
                rstAgents.Close()

                rstAgents.Open("select * from lfEventsArchive..sysfiles", InsertCMD)
                While Not rstAgents.BOF And Not rstAgents.EOF
                    If InStr(strDisks, "[" & Split(rstAgents.Fields(8).Value, ":")(0) & "]") > 0 Then
                        If InStr(strDrives, Split(rstAgents.Fields(8).Value, ":")(0) & ",") = 0 Then
                            strDrives = strDrives & Split(rstAgents.Fields(8).Value, ":")(0) & ","
                        End If
                        strDiskspace = strDiskspace & rstAgents.Fields(8).Value & vbCrLf
                    End If
                    rstAgents.MoveNext()
                End While
                rstAgents.Close()

                ' The SQL and Syslog event databases are scanned only when SQLDBCheck returns 1
                ' for them.
                If SQLDBCheck("lfEventsSQL") = 1 Then
                    rstAgents.Open("select * from lfEventsSQL..sysfiles", InsertCMD)
                    While Not rstAgents.BOF And Not rstAgents.EOF
                        If InStr(strDisks, "[" & Split(rstAgents.Fields(8).Value, ":")(0) & "]") > 0 Then
                            If InStr(strDrives, Split(rstAgents.Fields(8).Value, ":")(0) & ",") = 0 Then
                                strDrives = strDrives & Split(rstAgents.Fields(8).Value, ":")(0) & ","
                            End If
                            strDiskspace = strDiskspace & rstAgents.Fields(8).Value & vbCrLf
                        End If
                        rstAgents.MoveNext()
                    End While
                    rstAgents.Close()
                End If

                If SQLDBCheck("lfEventsSyslog") = 1 Then
                    rstAgents.Open("select * from lfEventsSyslog..sysfiles", InsertCMD)
                    While Not rstAgents.BOF And Not rstAgents.EOF
                        If InStr(strDisks, "[" & Split(rstAgents.Fields(8).Value, ":")(0) & "]") > 0 Then
                            If InStr(strDrives, Split(rstAgents.Fields(8).Value, ":")(0) & ",") = 0 Then
                                strDrives = strDrives & Split(rstAgents.Fields(8).Value, ":")(0) & ","
                            End If
                            strDiskspace = strDiskspace & rstAgents.Fields(8).Value & vbCrLf
                        End If
                        rstAgents.MoveNext()
                    End While
                    rstAgents.Close()
                End If

                If strDrives <> "" Then
                    Dim lngCounter As Integer
                    ' strDrives ends with a comma, so Split leaves an empty last element. For
                    ' "E,F," UBound is 2 and the loop covers indices 0 and 1.
                    For lngCounter = 0 To UBound(Split(strDrives, ",")) - 1
                        ' Splitting strDisks on the bracketed letter puts the free space at index
                        ' 1, so "[E]1200[E]" split on "[E]" gives "", "1200", "".
                        strMessage = strMessage & Split(strDrives, ",")(lngCounter) & " drive has " & _
                         Split(strDisks, "[" & Split(strDrives, ",")(lngCounter) & "]")(1) & _
                         "MB remaining." & vbCrLf
                    Next
                End If

                ' A message is built only when a low drive holds a database file. A low drive with
                ' no database files sends nothing and leaves dtNextSpaceCheck unchanged, so the
                ' check repeats on the next call.
                If strMessage <> "" Then
                    strMessage = "The free disk space on the LogClarity database is running " & _
                                 "critically low." & vbCrLf & vbCrLf & strMessage & vbCrLf
                    strMessage = strMessage & "Affected Files:" & vbCrLf
                    strMessage = strMessage & strDiskspace & vbCrLf
                    strMessage = strMessage & "Tips on recovering space on the drive:" & vbCrLf
                    strMessage = strMessage & "-Delete or move unnecessary files from the drive and " & _
                                 "empty the Recycle Bin." & vbCrLf
                    strMessage = strMessage & "-Performing a backup of the databases and the " & _
                                 "transaction logs on the drive may recover some space." & vbCrLf
                    strMessage = strMessage & "-Allocate more space to the drive if possible." & vbCrLf
                    strMessage = strMessage & "-Move the LogClarity database files (mdf and ldf " & _
                                 "files) to another drive.  This will require some LogClarity " & _
                                 "downtime." & vbCrLf
                    Try
                        EmailSend(GetAccountInfo(1, "EMail"), "System Alert Triggered: LogClarity Disk Space Critically Low", strMessage, 2)
                        ' The next disk check is pushed a day out only after the email is sent. A
                        ' failed send leaves the check due again on the next call.
                        dtNextSpaceCheck = DateAdd(DateInterval.Day, 1, Now)
                    Catch exc As Exception
                        'send failed, there's nothing else to do
                    End Try
                End If
            End If
        End If

        rstAgents = Nothing
        InsertCMD.Close()
        InsertCMD = Nothing

        CheckAgents = DateAdd("n", 5, Now)
    End Function

End Class
