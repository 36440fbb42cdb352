' Purges rows older than a given number of days from several SQL Server log tables in small
' batches, one table group at a time, each gated by its own class-level due-time field (dtStepA,
' dtStepA2, dtStepB, dtStepC, dtStepD). For each group, the code finds the highest ID among the
' oldest 101 expired rows and deletes expired rows below that ID, together with the rows they
' reference in dependent tables. A group is next due at the following midnight, unless more
' expired rows remain or a step fails; then it is due again at 17:00 or on the next call. The
' groups run in a fixed order over one late-bound ADO connection, which is reopened whenever the
' target database changes. Every group that is due adds to the shared intShrink counter, and adds
' more when it found expired rows.
Partial Public Class lfController
    Inherits System.ServiceProcess.ServiceBase

    ''' <summary>
    ''' An intDays of zero or less skips all work. Each group runs only when its due time has
    ''' passed, so repeated calls are cheap between runs.
    ''' </summary>
    Private Function DeleteOperational(ByVal intDays As Integer) As Date
        ' The ADO objects are late bound through Object and CreateObject, so member calls such as
        ' Open and Fields resolve at run time.
        Dim conDel As Object
        Dim rsDel As Object
        ' lngDelA is the exclusive upper ID bound of the current batch. It is shared by all
        ' groups, so each group must set it again before it deletes.
        Dim lngDelA As Integer

        If intDays > 0 Then
            ' Create database connection.
            conDel = CreateObject("ADODB.Connection")
            ' DSN must contain the text "DATABASE=lfEvents" for the later Replace calls to switch
            ' databases; otherwise those reopen the same database.
            conDel.Open(DSN)

            ' Create the RecordSet object in memory.
            rsDel = CreateObject("ADODB.Recordset")

            If dtStepA <= Now Then
                ' The next due time is set to tomorrow's midnight before any work. A batch that
                ' finishes the backlog therefore leaves the group idle until then.
                dtStepA = DateAdd(DateInterval.Day, 1, Now).Date
                Try
                    intShrink += 1
                    ' GETUTCDATE() - intDays subtracts whole days from the current UTC time, so
                    ' intDays 30 selects rows older than 30 days. The inner query takes up to the
                    ' 101 lowest expired IDs, and the outer one returns their highest ID and their
                    ' count.
                    rsDel.Open("select MAX(ID), count(*) from (select top 101 ID from lfLogs where TimeGenerated < GETUTCDATE() - " & intDays & " order by ID asc) a", conDel)
                    If Not rsDel.BOF And Not rsDel.EOF Then
                        If Not rsDel.Fields(0).Value Is DBNull.Value Then
                            intShrink += 1
                            ' A full 101 rows means at least one expired row is left after this
                            ' batch deletes 100 of them. From 08:00 to 16:59 the group waits until
                            ' 17:00 today; at other hours it is due again on the next call. For
                            ' example, a run at 10:30 waits until 17:00, and a run at 22:00
                            ' repeats on the next call.
                            If rsDel.Fields(1).Value = 101 Then
                                If Now.Hour > 7 And Now.Hour < 17 Then
                                    dtStepA = DateAdd(DateInterval.Hour, 17, Now.Date)
                                Else
                                    dtStepA = Now
                                End If
                            End If
                            ' If the 101 expired IDs are 900 to 1000, lngDelA is 1000, and the
                            ' delete removes 900 to 999 while keeping 1000 for a later pass. A
                            ' batch of n rows deletes n-1 of them.
                            lngDelA = rsDel.Fields(0).Value
                        Else
                            ' When no rows are expired, MAX returns NULL, and a bound of 0 limits
                            ' the delete to IDs below zero.
                            lngDelA = 0
                        End If
                    Else
                        lngDelA = 0
                    End If
                    ' The select's recordset is closed so that rsDel can run the next statement.
                    rsDel.Close()
                Catch e As Exception
                    ' A failed lookup uses the same retry timing as a full batch: 17:00 during
                    ' 08:00–16:59, otherwise the next call.
                    If Now.Hour > 7 And Now.Hour < 17 Then
                        dtStepA = DateAdd(DateInterval.Hour, 17, Now.Date)
                    Else
                        dtStepA = Now
                    End If
                End Try
                Try
                    ' The age condition is repeated here, so the delete cannot reach rows newer
                    ' than the cutoff even when the bound is stale.
                    rsDel.Open("Delete from lfLogs where ID < " & lngDelA & " and TimeGenerated < GETUTCDATE() - " & intDays, conDel)
                Catch e As Exception
                    If Now.Hour > 7 And Now.Hour < 17 Then
                        dtStepA = DateAdd(DateInterval.Hour, 17, Now.Date)
                    Else
                        dtStepA = Now
                    End If
                End Try
            End If

            ' lfLogins follows the same batch pattern as lfLogs, with its own due time dtStepA2.
            If dtStepA2 <= Now Then
                dtStepA2 = DateAdd(DateInterval.Day, 1, Now).Date
                Try
                    intShrink += 1
                    rsDel.Open("select MAX(ID), count(*) from (select top 101 ID from lfLogins where TimeGenerated < GETUTCDATE() - " & intDays & " order by ID asc) a", conDel)
                    If Not rsDel.BOF And Not rsDel.EOF Then
                        If Not rsDel.Fields(0).Value Is DBNull.Value Then
                            intShrink += 1
                            If rsDel.Fields(1).Value = 101 Then
                                If Now.Hour > 7 And Now.Hour < 17 Then
                                    dtStepA2 = DateAdd(DateInterval.Hour, 17, Now.Date)
                                Else
                                    dtStepA2 = Now
                                End If
                            End If
                            lngDelA = rsDel.Fields(0).Value
                        Else
                            lngDelA = 0
                        End If
                    Else
                        lngDelA = 0
                    End If
                    rsDel.Close()
                Catch e As Exception
                    ' Resetting the bound on failure stops the previous group's lngDelA from being
                    ' applied to lfLogins.
                    lngDelA = 0
                    If Now.Hour > 7 And Now.Hour < 17 Then
                        dtStepA2 = DateAdd(DateInterval.Hour, 17, Now.Date)
                    Else
                        dtStepA2 = Now
                    End If
                End Try
                Try
                    rsDel.Open("Delete from lfLogins where ID < " & lngDelA & " and TimeGenerated < GETUTCDATE() - " & intDays, conDel)
                Catch e As Exception
                    If Now.Hour > 7 And Now.Hour < 17 Then
                        dtStepA2 = DateAdd(DateInterval.Hour, 17, Now.Date)
                    Else
                        dtStepA2 = Now
                    End If
                End Try
            End If

            ' For lfEventLogsNS, the dependent tables are cleaned first and the events last,
            ' because every dependent statement finds its rows through the batch's lfEventLogsNS
            ' rows.
            If dtStepB <= Now Then
                dtStepB = DateAdd(DateInterval.Day, 1, Now).Date
                Try
                    intShrink += 1
                    rsDel.Open("select MAX(ID), count(*) from (select top 101 ID from lfEventLogsNS where TimeGenerated < GETUTCDATE() - " & intDays & " order by ID asc) a", conDel)
                    If Not rsDel.BOF And Not rsDel.EOF Then
                        If Not rsDel.Fields(0).Value Is DBNull.Value Then
                            intShrink += 4
                            If rsDel.Fields(1).Value = 101 Then
                                If Now.Hour > 7 And Now.Hour < 17 Then
                                    dtStepB = DateAdd(DateInterval.Hour, 17, Now.Date)
                                Else
                                    dtStepB = Now
                                End If
                            End If
                            lngDelA = rsDel.Fields(0).Value
                        Else
                            lngDelA = 0
                        End If
                    Else
                        lngDelA = 0
                    End If
                    rsDel.Close()
                Catch e As Exception
                    lngDelA = 0
                    If Now.Hour > 7 And Now.Hour < 17 Then
                        dtStepB = DateAdd(DateInterval.Hour, 17, Now.Date)
                    Else
                        dtStepB = Now
                    End If
                End Try
                Try
                    ' This condition matches the lfHash2NS delete below, so it removes the
                    ' messages of exactly those hash rows that are about to go. It must therefore
                    ' run before lfHash2NS changes. For example, a Number of 2 with two batch
                    ' events removes the message, while a Number of 3 keeps it.
                    rsDel.Open("Delete from lfMessageNS where ID IN (select RefID from lfHash2NS where ID IN (select ReHash from lfEventLogsNS where ID < " & lngDelA & " and TimeGenerated < GETUTCDATE() - " & intDays & ") and (Number is null or Number <= (select count(*) from lfEventLogsNS e where e.ReHash = lfHash2NS.ID and e.ID < " & lngDelA & " and e.TimeGenerated < GETUTCDATE() - " & intDays & ")))", conDel)
                    ' This removes the messages referenced directly by batch events whose ReHash
                    ' row in lfHash passes the String filter. The join needs those lfHash rows, so
                    ' this runs before the lfHash delete.
                    rsDel.Open("Delete from lfMessageNS where ID IN (select a.[Message] from lfEventLogsNS a inner join lfHash b on a.[ReHash] = b.[ID] where a.[ID] < " & lngDelA & " and a.[TimeGenerated] < GETUTCDATE() - " & intDays & " and b.[String] <> '')", conDel)
                Catch e As Exception
                    ' Any failure in the dependent steps sets the bound to 0, so the later steps,
                    ' including the event delete, match nothing. Events then stay in place while
                    ' their referenced rows are only partly cleaned.
                    lngDelA = 0
                    If Now.Hour > 7 And Now.Hour < 17 Then
                        dtStepB = DateAdd(DateInterval.Hour, 17, Now.Date)
                    Else
                        dtStepB = Now
                    End If
                End Try
                Try
                    ' These remove the lfHash rows that batch events reference through Hash and
                    ' through ReHash.
                    rsDel.Open("Delete from lfHash where ID IN (select Hash from lfEventLogsNS where ID < " & lngDelA & " and TimeGenerated < GETUTCDATE() - " & intDays & ")", conDel)
                    rsDel.Open("Delete from lfHash where ID IN (select ReHash from lfEventLogsNS where ID < " & lngDelA & " and TimeGenerated < GETUTCDATE() - " & intDays & ")", conDel)
                Catch e As Exception
                    lngDelA = 0
                    If Now.Hour > 7 And Now.Hour < 17 Then
                        dtStepB = DateAdd(DateInterval.Hour, 17, Now.Date)
                    Else
                        dtStepB = Now
                    End If
                End Try
                Try
                    ' Hash rows with Number null or not above their event count in this batch are
                    ' deleted before the decrement. The update then lowers the rest by that count,
                    ' for example from 3 to 2 when one event uses the row.
                    rsDel.Open("Delete from lfHash2NS where ID IN (select ReHash from lfEventLogsNS where ID < " & lngDelA & " and TimeGenerated < GETUTCDATE() - " & intDays & ") and (Number is null or Number <= (select count(*) from lfEventLogsNS e where e.ReHash = lfHash2NS.ID and e.ID < " & lngDelA & " and e.TimeGenerated < GETUTCDATE() - " & intDays & "))", conDel)
                    rsDel.Open("Update lfHash2NS set Number = Number - (select count(*) from lfEventLogsNS e where e.ReHash = lfHash2NS.ID and e.ID < " & lngDelA & " and e.TimeGenerated < GETUTCDATE() - " & intDays & ") where ID IN (select ReHash from lfEventLogsNS where ID < " & lngDelA & " and TimeGenerated < GETUTCDATE() - " & intDays & ")", conDel)
                Catch e As Exception
                    lngDelA = 0
                    If Now.Hour > 7 And Now.Hour < 17 Then
                        dtStepB = DateAdd(DateInterval.Hour, 17, Now.Date)
                    Else
                        dtStepB = Now
                    End If
                End Try
                Try
                    ' The events are deleted last. After any failed dependent step, lngDelA is 0
                    ' and nothing is removed.
                    rsDel.Open("Delete from lfEventLogsNS Where ID < " & lngDelA & " and TimeGenerated < GETUTCDATE() - " & intDays, conDel)
                Catch e As Exception
                    If Now.Hour > 7 And Now.Hour < 17 Then
                        dtStepB = DateAdd(DateInterval.Hour, 17, Now.Date)
                    Else
                        dtStepB = Now
                    End If
                End Try
            End If

            ' The lfLogs table in the lfEventsSQL database is purged only when SQLDBCheck reports
            ' 1. The connection is closed and reopened there by swapping the database name in DSN.
            If SQLDBCheck("lfEventsSQL") = 1 Then
                conDel.Close()
                conDel.Open(Replace(DSN, "DATABASE=lfEvents", "DATABASE=lfEventsSQL"))
                If dtStepC <= Now Then
                    ' This group has its own due time, dtStepC, and follows the same batch and
                    ' retry rules as the lfLogs group above.
                    dtStepC = DateAdd(DateInterval.Day, 1, Now).Date
                    Try
                        intShrink += 1
                        rsDel.Open("select MAX(ID), count(*) from (select top 101 ID from lfLogs where TimeGenerated < GETUTCDATE() - " & intDays & " order by ID asc) a", conDel)
                        If Not rsDel.BOF And Not rsDel.EOF Then
                            If Not rsDel.Fields(0).Value Is DBNull.Value Then
                                intShrink += 1
                                If rsDel.Fields(1).Value = 101 Then
                                    If Now.Hour > 7 And Now.Hour < 17 Then
                                        dtStepC = DateAdd(DateInterval.Hour, 17, Now.Date)
                                    Else
                                        dtStepC = Now
                                    End If
                                End If
                                lngDelA = rsDel.Fields(0).Value
                            Else
                                lngDelA = 0
                            End If
                        Else
                            lngDelA = 0
                        End If
                        rsDel.Close()
                    Catch e As Exception
                        ' Resetting the bound keeps the earlier lfEventLogsNS bound away from this
                        ' database's lfLogs.
                        lngDelA = 0
                        If Now.Hour > 7 And Now.Hour < 17 Then
                            dtStepC = DateAdd(DateInterval.Hour, 17, Now.Date)
                        Else
                            dtStepC = Now
                        End If
                    End Try
                    Try
                        rsDel.Open("Delete from lfLogs where ID < " & lngDelA & " and TimeGenerated < GETUTCDATE() - " & intDays, conDel)
                    Catch e As Exception
                        If Now.Hour > 7 And Now.Hour < 17 Then
                            dtStepC = DateAdd(DateInterval.Hour, 17, Now.Date)
                        Else
                            dtStepC = Now
                        End If
                    End Try
                End If
            End If

            ' The syslog group runs on every call. The reopen starts from the original DSN, so it
            ' does not matter which database was open before.
            conDel.Close()
            conDel.Open(Replace(DSN, "DATABASE=lfEvents", "DATABASE=lfEventsSyslog"))
            If dtStepD <= Now Then
                dtStepD = DateAdd(DateInterval.Day, 1, Now).Date
                Try
                    intShrink += 1
                    ' Expired syslog rows are batched the same way, with the due time held in
                    ' dtStepD.
                    rsDel.Open("select MAX(ID), count(*) from (select top 101 ID from lfSyslog where TimeGenerated < GETUTCDATE() - " & intDays & " order by ID asc) a", conDel)
                    If Not rsDel.BOF And Not rsDel.EOF Then
                        If Not rsDel.Fields(0).Value Is DBNull.Value Then
                            intShrink += 2
                            If rsDel.Fields(1).Value = 101 Then
                                If Now.Hour > 7 And Now.Hour < 17 Then
                                    dtStepD = DateAdd(DateInterval.Hour, 17, Now.Date)
                                Else
                                    dtStepD = Now
                                End If
                            End If
                            lngDelA = rsDel.Fields(0).Value
                        Else
                            lngDelA = 0
                        End If
                    Else
                        lngDelA = 0
                    End If
                    rsDel.Close()
                Catch e As Exception
                    ' Clearing the bound on failure makes every dependent and syslog delete in
                    ' this pass match nothing.
                    lngDelA = 0
                    If Now.Hour > 7 And Now.Hour < 17 Then
                        dtStepD = DateAdd(DateInterval.Hour, 17, Now.Date)
                    Else
                        dtStepD = Now
                    End If
                End Try
                Try
                    ' lfHashSyslog rows share their IDs with lfSyslog rows, so this matches them
                    ' by ID directly.
                    rsDel.Open("Delete from lfHashSyslog where ID IN (select ID from lfSyslog where ID < " & lngDelA & " and TimeGenerated < GETUTCDATE() - " & intDays & ")", conDel)
                    ' Rows referenced only by this batch are removed and the others are lowered by
                    ' their count in this batch. This must happen before the message delete, which
                    ' checks lfHashSyslog2.
                    rsDel.Open("Delete from lfHashSyslog2 where Number >= 1 and Number <= (select count(*) from lfSyslog s where s.Message = lfHashSyslog2.ID and s.ID < " & lngDelA & " and s.TimeGenerated < GETUTCDATE() - " & intDays & ") and ID IN (select Message from lfSyslog where ID < " & lngDelA & " and TimeGenerated < GETUTCDATE() - " & intDays & ")", conDel)
                    ' Number > 1 limits the decrement to rows that survived the delete above. Rows
                    ' with a Number of null or 0 are neither deleted nor lowered. For example, a
                    ' Number of 3 with one batch use drops to 2, and its message is kept.
                    rsDel.Open("Update lfHashSyslog2 set Number = Number - (select count(*) from lfSyslog s where s.Message = lfHashSyslog2.ID and s.ID < " & lngDelA & " and s.TimeGenerated < GETUTCDATE() - " & intDays & ") where Number > 1 and ID IN (select Message from lfSyslog where ID < " & lngDelA & " and TimeGenerated < GETUTCDATE() - " & intDays & ")", conDel)
                    ' This lfMessageNS lives in the syslog database. Batch messages are removed
                    ' only when no lfHashSyslog2 row for them remains, which covers both rows just
                    ' deleted and messages that never had one.
                    rsDel.Open("Delete from lfMessageNS where ID IN (select Message from lfSyslog where ID < " & lngDelA & " and TimeGenerated < GETUTCDATE() - " & intDays & ") and ID NOT IN (select ID from lfHashSyslog2 where ID IN (select Message from lfSyslog where ID < " & lngDelA & " and TimeGenerated < GETUTCDATE() - " & intDays & "))", conDel)
                Catch e As Exception
                    ' With the bound at 0, the lfSyslog delete below matches nothing, so syslog
                    ' rows are not removed while their hash and message rows are only partly
                    ' cleaned.
                    lngDelA = 0
                    If Now.Hour > 7 And Now.Hour < 17 Then
                        dtStepD = DateAdd(DateInterval.Hour, 17, Now.Date)
                    Else
                        dtStepD = Now
                    End If
                End Try
                Try
                    ' Syslog rows are deleted after their dependent rows, because those statements
                    ' locate their targets through these rows.
                    rsDel.Open("Delete from lfSyslog where ID < " & lngDelA & " and TimeGenerated < GETUTCDATE() - " & intDays, conDel)
                Catch e As Exception
                    If Now.Hour > 7 And Now.Hour < 17 Then
                        dtStepD = DateAdd(DateInterval.Hour, 17, Now.Date)
                    Else
                        dtStepD = Now
                    End If
                End Try
            End If

            ' The connection is closed at the end of every call, so the next call opens a fresh
            ' one.
            rsDel = Nothing
            conDel.Close()
            conDel = Nothing
        End If
    End Function

End Class
