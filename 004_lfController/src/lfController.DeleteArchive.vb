' Purges rows older than a given number of days from five SQL Server log tables through late-bound
' ADO. The work runs in stages, and each stage keeps its next run time in its own class field:
' dtStep6, dtStep6B, dtStep7, dtStep8 or dtStep9. Each stage first measures a batch of up to 101
' of the oldest qualifying IDs, then deletes below that batch's highest ID, so one call removes at
' most 100 rows per log table. The event log and syslog stages also delete or decrement linked
' hash, counter and message rows before the log rows, because those deletes locate their targets
' through the log rows. A stage that finds a full batch or hits an error is rescheduled to 17:00
' today or to the current time; otherwise it waits until next midnight.
Imports System.Net.Sockets, Microsoft.Win32
Imports System.Configuration.Install

Partial Public Class lfController
    Inherits System.ServiceProcess.ServiceBase

#Region " Log Maintenance "

#Region " Delete archives "
    ''' <summary>
    ''' For intDays of zero or less, no connection is opened and every schedule field is left as it
    ''' is. The connection Open sits outside any Try, so a failure there reaches the caller before
    ''' any schedule has been moved.
    ''' </summary>
    Private Function DeleteArchive(ByVal intDays As Integer) As DateTime
        ' Declared without types, so both are late-bound objects and each ADO call is resolved at
        ' runtime through COM.
        Dim adoconn, rst
        ' Holds the exclusive upper ID bound for the current stage's deletes. Each stage
        ' overwrites it, from its batch query or in that query's handler, before any delete runs.
        ' A value from an earlier stage therefore never reaches a later one. A value of 0 makes
        ' the deletes match no positive ID.
        Dim intID As Integer
        If intDays > 0 Then
            adoconn = CreateObject("ADODB.Connection")
            adoconn.Open(DSN5)
            rst = CreateObject("ADODB.Recordset")
            ' This stage handles lfLogs. Moving the schedule to next midnight before any work
            ' means a stage that ends with a partial batch and no error runs at most once a day.
            ' The branches below pull the schedule earlier when more rows remain or a step fails.
            If dtStep6 <= Now Then
                dtStep6 = DateAdd(DateInterval.Day, 1, Now).Date
                Try
                    ' intShrink rises by 1 each time a stage runs, and again when the stage finds
                    ' old rows: by 1, 4 or 2 depending on the stage. It is only accumulated here.
                    intShrink = intShrink + 1
                    ' Takes the 101 lowest IDs among rows older than intDays days, measured
                    ' against UTC time, and returns their highest ID and their count. SQL Server
                    ' subtracts whole days when an integer is taken from a datetime. Example: if
                    ' old IDs run from 500 to 900, this returns MAX 600 and count 101.
                    rst.Open("select MAX(ID), count(*) from (select top 101 ID from lfLogs where TimeGenerated < GETUTCDATE() - " & intDays & " order by ID asc) a", adoconn)
                    If Not rst.BOF And Not rst.EOF Then
                        ' MAX is null when no row is old enough. intID 0 then limits the delete
                        ' below to IDs under 0.
                        If rst.Fields(0).Value Is DBNull.Value Then
                            intID = 0
                        Else
                            intShrink = intShrink + 1
                            ' A count of exactly 101 means old rows remain beyond this batch.
                            ' Between 08:00 and 16:59 the next run waits until 17:00 today. At
                            ' other hours it is set to now, so the next call runs this stage
                            ' again.
                            If rst.Fields(1).Value = 101 Then
                                If Now.Hour > 7 And Now.Hour < 17 Then
                                    dtStep6 = DateAdd(DateInterval.Hour, 17, Now.Date)
                                Else
                                    dtStep6 = Now
                                End If
                            End If
                            ' The delete keeps only rows with ID < intID. With the example MAX of
                            ' 600 it removes 500 to 599, which is 100 rows, and row 600 stays for
                            ' a later batch. With a partial batch, the highest old row is likewise
                            ' kept until a later run.
                            intID = rst.Fields(0).Value
                        End If
                    Else
                        intID = 0
                    End If
                    ' Closed so that the same recordset object can be opened again for the delete
                    ' statements that follow.
                    rst.Close()
                Catch ex As Exception
                    If Now.Hour > 7 And Now.Hour < 17 Then
                        dtStep6 = DateAdd(DateInterval.Hour, 17, Now.Date)
                    Else
                        dtStep6 = Now
                    End If
                End Try
                Try
                    ' Repeating the age test keeps the delete to old rows, even if some rows with
                    ' lower IDs are newer than intDays days.
                    rst.Open("Delete from lfLogs where ID < " & intID & " and TimeGenerated < GETUTCDATE() - " & intDays, adoconn)
                Catch ex As Exception
                    If Now.Hour > 7 And Now.Hour < 17 Then
                        dtStep6 = DateAdd(DateInterval.Hour, 17, Now.Date)
                    Else
                        dtStep6 = Now
                    End If
                End Try
            End If
            ' This stage handles lfLogins with the same batch-and-delete pattern, using its own
            ' schedule in dtStep6B. It has no linked tables to clean.
            If dtStep6B <= Now Then
                dtStep6B = DateAdd(DateInterval.Day, 1, Now).Date
                Try
                    intShrink = intShrink + 1
                    rst.Open("select MAX(ID), count(*) from (select top 101 ID from lfLogins where TimeGenerated < GETUTCDATE() - " & intDays & " order by ID asc) a", adoconn)
                    If Not rst.BOF And Not rst.EOF Then
                        If rst.Fields(0).Value Is DBNull.Value Then
                            intID = 0
                        Else
                            intShrink = intShrink + 1
                            If rst.Fields(1).Value = 101 Then
                                If Now.Hour > 7 And Now.Hour < 17 Then
                                    dtStep6B = DateAdd(DateInterval.Hour, 17, Now.Date)
                                Else
                                    dtStep6B = Now
                                End If
                            End If
                            intID = rst.Fields(0).Value
                        End If
                    Else
                        intID = 0
                    End If
                    rst.Close()
                Catch ex As Exception
                    ' Resetting intID here keeps the bound taken from the lfLogs stage out of the
                    ' lfLogins delete when this query fails.
                    intID = 0
                    If Now.Hour > 7 And Now.Hour < 17 Then
                        dtStep6B = DateAdd(DateInterval.Hour, 17, Now.Date)
                    Else
                        dtStep6B = Now
                    End If
                End Try
                Try
                    rst.Open("Delete from lfLogins where ID < " & intID & " and TimeGenerated < GETUTCDATE() - " & intDays, adoconn)
                Catch ex As Exception
                    If Now.Hour > 7 And Now.Hour < 17 Then
                        dtStep6B = DateAdd(DateInterval.Hour, 17, Now.Date)
                    Else
                        dtStep6B = Now
                    End If
                End Try
            End If
            ' This stage handles lfEventLogs. Messages, lfHash rows, lfHash2 counters and log rows
            ' are each cleaned in their own Try. A failure in one group then zeroes intID for the
            ' groups after it instead of skipping them.
            If dtStep7 <= Now Then
                dtStep7 = DateAdd(DateInterval.Day, 1, Now).Date
                Try
                    intShrink = intShrink + 1
                    rst.Open("select MAX(ID), count(*) from (select top 101 ID from lfEventLogs where TimeGenerated < GETUTCDATE() - " & intDays & " order by ID asc) a", adoconn)
                    If Not rst.BOF And Not rst.EOF Then
                        If rst.Fields(0).Value Is DBNull.Value Then
                            intID = 0
                        Else
                            intShrink = intShrink + 4
                            If rst.Fields(1).Value = 101 Then
                                If Now.Hour > 7 And Now.Hour < 17 Then
                                    dtStep7 = DateAdd(DateInterval.Hour, 17, Now.Date)
                                Else
                                    dtStep7 = Now
                                End If
                            End If
                            intID = rst.Fields(0).Value
                        End If
                    Else
                        intID = 0
                    End If
                    rst.Close()
                Catch ex As Exception
                    intID = 0
                    If Now.Hour > 7 And Now.Hour < 17 Then
                        dtStep7 = DateAdd(DateInterval.Hour, 17, Now.Date)
                    Else
                        dtStep7 = Now
                    End If
                End Try
                Try
                    ' Must run before the lfHash2 delete, because it finds the messages through
                    ' lfHash2 rows with Number null or not above their count in this batch. Once
                    ' those rows are gone, the messages can no longer be reached.
                    rst.Open("Delete from lfMessage where ID IN (select RefID from lfHash2 where ID IN (select ReHash from lfEventLogs where ID < " & intID & " and TimeGenerated < GETUTCDATE() - " & intDays & ") and (Number is null or Number <= (select count(*) from lfEventLogs e where e.ReHash = lfHash2.ID and e.ID < " & intID & " and e.TimeGenerated < GETUTCDATE() - " & intDays & ")))", adoconn)
                    ' Also removes each batch row's own Message when the lfHash row reached
                    ' through its ReHash has a non-empty String. This reads lfHash, so it must run
                    ' before the lfHash deletes below remove those rows.
                    rst.Open("Delete from lfMessage where ID IN (select a.[Message] from lfEventLogs a inner join lfHash b on a.[ReHash] = b.[ID] where a.[ID] < " & intID & " and a.[TimeGenerated] < GETUTCDATE() - " & intDays & " and b.[String] <> '')", adoconn)
                Catch ex As Exception
                    ' A failed message delete zeroes intID. Every later delete and update in this
                    ' stage, including the log rows, then matches no positive ID, and the batch is
                    ' left whole for a retry.
                    intID = 0
                    If Now.Hour > 7 And Now.Hour < 17 Then
                        dtStep7 = DateAdd(DateInterval.Hour, 17, Now.Date)
                    Else
                        dtStep7 = Now
                    End If
                End Try
                Try
                    ' lfHash rows are removed through both the Hash and the ReHash columns of the
                    ' batch rows. Unlike lfHash2, no count is checked first.
                    rst.Open("Delete from lfHash where ID IN (select Hash from lfEventLogs where ID < " & intID & " and TimeGenerated < GETUTCDATE() - " & intDays & ")", adoconn)
                    rst.Open("Delete from lfHash where ID IN (select ReHash from lfEventLogs where ID < " & intID & " and TimeGenerated < GETUTCDATE() - " & intDays & ")", adoconn)
                Catch ex As Exception
                    ' Zeroing intID here stops the lfHash2 counters and the log rows from being
                    ' changed after a partial hash cleanup.
                    intID = 0
                    If Now.Hour > 7 And Now.Hour < 17 Then
                        dtStep7 = DateAdd(DateInterval.Hour, 17, Now.Date)
                    Else
                        dtStep7 = Now
                    End If
                End Try
                Try
                    ' Rows with Number null or not above their count in this batch are removed
                    ' first. The decrement then only affects rows that survive. In the reverse
                    ' order, a row at 2 would drop to 1 and then be deleted too.
                    rst.Open("Delete from lfHash2 where ID IN (select ReHash from lfEventLogs where ID < " & intID & " and TimeGenerated < GETUTCDATE() - " & intDays & ") and (Number is null or Number <= (select count(*) from lfEventLogs e where e.ReHash = lfHash2.ID and e.ID < " & intID & " and e.TimeGenerated < GETUTCDATE() - " & intDays & "))", adoconn)
                    ' Each lfHash2 row is lowered by the number of deleted log rows that refer to
                    ' it.
                    rst.Open("Update lfHash2 set Number = Number - (select count(*) from lfEventLogs e where e.ReHash = lfHash2.ID and e.ID < " & intID & " and e.TimeGenerated < GETUTCDATE() - " & intDays & ") where ID IN (select ReHash from lfEventLogs where ID < " & intID & " and TimeGenerated < GETUTCDATE() - " & intDays & ")", adoconn)
                Catch ex As Exception
                    ' Zeroing intID keeps the batch log rows when the counter step fails, so a
                    ' later run selects those same rows again.
                    intID = 0
                    If Now.Hour > 7 And Now.Hour < 17 Then
                        dtStep7 = DateAdd(DateInterval.Hour, 17, Now.Date)
                    Else
                        dtStep7 = Now
                    End If
                End Try
                Try
                    ' The log rows go last because every step above selects its linked entries
                    ' through them. A failed linked delete has set intID to 0, so none go then.
                    rst.Open("Delete from lfEventLogs Where ID < " & intID & " and TimeGenerated < GETUTCDATE() - " & intDays, adoconn)
                Catch ex As Exception
                    If Now.Hour > 7 And Now.Hour < 17 Then
                        dtStep7 = DateAdd(DateInterval.Hour, 17, Now.Date)
                    Else
                        dtStep7 = Now
                    End If
                End Try
            End If
            ' This stage handles lfEventLogsNS with the same sequence as the lfEventLogs stage,
            ' but on lfMessageNS and lfHash2NS. lfHash has no NS counterpart, so both stages
            ' delete from the same lfHash table.
            If dtStep8 <= Now Then
                dtStep8 = DateAdd(DateInterval.Day, 1, Now).Date
                Try
                    intShrink = intShrink + 1
                    rst.Open("select MAX(ID), count(*) from (select top 101 ID from lfEventLogsNS where TimeGenerated < GETUTCDATE() - " & intDays & " order by ID asc) a", adoconn)
                    If Not rst.BOF And Not rst.EOF Then
                        If rst.Fields(0).Value Is DBNull.Value Then
                            intID = 0
                        Else
                            intShrink = intShrink + 4
                            If rst.Fields(1).Value = 101 Then
                                If Now.Hour > 7 And Now.Hour < 17 Then
                                    dtStep8 = DateAdd(DateInterval.Hour, 17, Now.Date)
                                Else
                                    dtStep8 = Now
                                End If
                            End If
                            intID = rst.Fields(0).Value
                        End If
                    Else
                        intID = 0
                    End If
                    rst.Close()
                Catch ex As Exception
                    intID = 0
                    If Now.Hour > 7 And Now.Hour < 17 Then
                        dtStep8 = DateAdd(DateInterval.Hour, 17, Now.Date)
                    Else
                        dtStep8 = Now
                    End If
                End Try
                Try
                    rst.Open("Delete from lfMessageNS where ID IN (select RefID from lfHash2NS where ID IN (select ReHash from lfEventLogsNS where ID < " & intID & " and TimeGenerated < GETUTCDATE() - " & intDays & ") and (Number is null or Number <= (select count(*) from lfEventLogsNS e where e.ReHash = lfHash2NS.ID and e.ID < " & intID & " and e.TimeGenerated < GETUTCDATE() - " & intDays & ")))", adoconn)
                    ' The String check joins the shared lfHash table, so this must run before the
                    ' lfHash deletes that follow.
                    rst.Open("Delete from lfMessageNS where ID IN (select a.[Message] from lfEventLogsNS a inner join lfHash b on a.[ReHash] = b.[ID] where a.[ID] < " & intID & " and a.[TimeGenerated] < GETUTCDATE() - " & intDays & " and b.[String] <> '')", adoconn)
                Catch ex As Exception
                    intID = 0
                    If Now.Hour > 7 And Now.Hour < 17 Then
                        dtStep8 = DateAdd(DateInterval.Hour, 17, Now.Date)
                    Else
                        dtStep8 = Now
                    End If
                End Try
                Try
                    rst.Open("Delete from lfHash where ID IN (select Hash from lfEventLogsNS where ID < " & intID & " and TimeGenerated < GETUTCDATE() - " & intDays & ")", adoconn)
                    rst.Open("Delete from lfHash where ID IN (select ReHash from lfEventLogsNS where ID < " & intID & " and TimeGenerated < GETUTCDATE() - " & intDays & ")", adoconn)
                Catch ex As Exception
                    intID = 0
                    If Now.Hour > 7 And Now.Hour < 17 Then
                        dtStep8 = DateAdd(DateInterval.Hour, 17, Now.Date)
                    Else
                        dtStep8 = Now
                    End If
                End Try
                Try
                    ' The delete comes before the decrement for the same reason as in the
                    ' lfEventLogs stage. A row whose Number exceeds its batch count survives the
                    ' delete and is then lowered by that count. Example: Number 5 with 2 batch
                    ' references becomes 3.
                    rst.Open("Delete from lfHash2NS where ID IN (select ReHash from lfEventLogsNS where ID < " & intID & " and TimeGenerated < GETUTCDATE() - " & intDays & ") and (Number is null or Number <= (select count(*) from lfEventLogsNS e where e.ReHash = lfHash2NS.ID and e.ID < " & intID & " and e.TimeGenerated < GETUTCDATE() - " & intDays & "))", adoconn)
                    rst.Open("Update lfHash2NS set Number = Number - (select count(*) from lfEventLogsNS e where e.ReHash = lfHash2NS.ID and e.ID < " & intID & " and e.TimeGenerated < GETUTCDATE() - " & intDays & ") where ID IN (select ReHash from lfEventLogsNS where ID < " & intID & " and TimeGenerated < GETUTCDATE() - " & intDays & ")", adoconn)
                Catch ex As Exception
                    intID = 0
                    If Now.Hour > 7 And Now.Hour < 17 Then
                        dtStep8 = DateAdd(DateInterval.Hour, 17, Now.Date)
                    Else
                        dtStep8 = Now
                    End If
                End Try
                Try
                    ' Runs with intID 0 if any linked step in this stage failed, leaving the batch
                    ' for a retry.
                    rst.Open("Delete from lfEventLogsNS Where ID < " & intID & " and TimeGenerated < GETUTCDATE() - " & intDays, adoconn)
                Catch ex As Exception
                    If Now.Hour > 7 And Now.Hour < 17 Then
                        dtStep8 = DateAdd(DateInterval.Hour, 17, Now.Date)
                    Else
                        dtStep8 = Now
                    End If
                End Try

            End If

            ' This stage handles lfSyslog, whose linked rows are keyed differently. lfHashSyslog
            ' shares the syslog row's own ID, while lfHashSyslog2 and lfMessageNS are reached
            ' through the syslog Message column.
            If dtStep9 <= Now Then
                dtStep9 = DateAdd(DateInterval.Day, 1, Now).Date
                Try
                    intShrink = intShrink + 1
                    rst.Open("select MAX(ID), count(*) from (select top 101 ID from lfSyslog where TimeGenerated < GETUTCDATE() - " & intDays & " order by ID asc) a", adoconn)
                    If Not rst.BOF And Not rst.EOF Then
                        If rst.Fields(0).Value Is DBNull.Value Then
                            intID = 0
                        Else
                            intShrink = intShrink + 2
                            If rst.Fields(1).Value = 101 Then
                                If Now.Hour > 7 And Now.Hour < 17 Then
                                    dtStep9 = DateAdd(DateInterval.Hour, 17, Now.Date)
                                Else
                                    dtStep9 = Now
                                End If
                            End If
                            intID = rst.Fields(0).Value
                        End If
                    Else
                        intID = 0
                    End If
                    rst.Close()
                Catch ex As Exception
                    intID = 0
                    If Now.Hour > 7 And Now.Hour < 17 Then
                        dtStep9 = DateAdd(DateInterval.Hour, 17, Now.Date)
                    Else
                        dtStep9 = Now
                    End If
                End Try
                Try
                    ' Removed one to one with the batch, by matching lfHashSyslog.ID to each
                    ' syslog row's ID.
                    rst.Open("Delete from lfHashSyslog where ID IN (select ID from lfSyslog where ID < " & intID & " and TimeGenerated < GETUTCDATE() - " & intDays & ")", adoconn)
                    ' A count no higher than the number of rows in this batch that refer to it means
                    ' this batch holds the last references, so the row is removed. Rows with Number
                    ' null or 0 are neither removed here nor decremented below.
                    rst.Open("Delete from lfHashSyslog2 where Number >= 1 and Number <= (select count(*) from lfSyslog where Message = lfHashSyslog2.ID and ID < " & intID & " and TimeGenerated < GETUTCDATE() - " & intDays & ") and ID IN (select Message from lfSyslog where ID < " & intID & " and TimeGenerated < GETUTCDATE() - " & intDays & ")", adoconn)
                    ' Only rows that survived the delete above still qualify, so each has a Number
                    ' above its batch count and stays at least 1 after the subtraction. Example:
                    ' Number 5 with 2 batch references becomes 3. Number 2 with 2 references was
                    ' already deleted.
                    rst.Open("Update lfHashSyslog2 set Number = Number - (select count(*) from lfSyslog where Message = lfHashSyslog2.ID and ID < " & intID & " and TimeGenerated < GETUTCDATE() - " & intDays & ") where Number > 1 and ID IN (select Message from lfSyslog where ID < " & intID & " and TimeGenerated < GETUTCDATE() - " & intDays & ")", adoconn)
                    ' Deletes a batch message only when no lfHashSyslog2 row with its ID is left.
                    ' That covers counters just removed above and messages that never had one. It
                    ' must follow the counter delete to catch the first case. lfMessageNS is also
                    ' cleaned by the lfEventLogsNS stage.
                    rst.Open("Delete from lfMessageNS where ID IN (select Message from lfSyslog where ID < " & intID & " and TimeGenerated < GETUTCDATE() - " & intDays & ") and ID NOT IN (select ID from lfHashSyslog2 where ID IN (select Message from lfSyslog where ID < " & intID & " and TimeGenerated < GETUTCDATE() - " & intDays & "))", adoconn)
                Catch ex As Exception
                    intID = 0
                    If Now.Hour > 7 And Now.Hour < 17 Then
                        dtStep9 = DateAdd(DateInterval.Hour, 17, Now.Date)
                    Else
                        dtStep9 = Now
                    End If
                End Try
                Try
                    ' A failed linked cleanup above has set intID to 0, so no syslog rows go then.
                    rst.Open("Delete from lfSyslog where ID < " & intID & " and TimeGenerated < GETUTCDATE() - " & intDays, adoconn)
                Catch ex As Exception
                    If Now.Hour > 7 And Now.Hour < 17 Then
                        dtStep9 = DateAdd(DateInterval.Hour, 17, Now.Date)
                    Else
                        dtStep9 = Now
                    End If
                End Try
            End If

            ' Runs once, after every stage that was due has used the shared connection and
            ' recordset.
            rst = Nothing
            adoconn.Close()
            adoconn = Nothing
        End If
    End Function
#End Region

#End Region

End Class
