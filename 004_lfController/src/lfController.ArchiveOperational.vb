' Copies aged audit, logon, event-log and syslog rows from one set of databases to another through
' stored procedures, then deletes the copied rows and their now-unreferenced lookup rows from the
' source. Each of five stages follows the same pattern. A probe query finds the ID bound of the
' next batch of at most 100 old rows. A select reads that batch with its lookup strings joined in.
' A loop runs one EXEC per row on the second connection. Deletes then remove only rows below the
' bound reached by the loop. Each stage has its own dtStep date field that decides when it may run
' again, and the method adds to intShrink whenever a stage runs or finds rows.
Imports System.ServiceProcess
Imports System
Imports System.Drawing.Printing
Imports System.Data.SqlClient
Imports System.Math
Imports System.Security.Cryptography
Partial Public Class lfController
    Inherits System.ServiceProcess.ServiceBase

    ''' <summary>
    ''' Does nothing when intDays is zero or negative. Otherwise it runs each stage whose dtStep
    ''' field is not later than Now, so one call may run any subset of the five. The dtStep fields
    ''' and intShrink are class fields, so their values carry from one call to the next.
    ''' </summary>
    Private Function ArchiveOperational(ByVal intDays As Integer) As Date
        ' Exclusive upper ID bound, shared in turn by the probe, the copy loop and the delete
        ' statements of each stage. Every delete pairs "ID < intNumber" with the same age test, so
        ' that it removes only rows the loop has reached.
        Dim intNumber As Integer
        If intDays > 0 Then
            ' CNNADO reads and deletes on the source side, while CNNADO5 only runs the insert
            ' procedures. RSData is reused for every source statement, including the deletes, and
            ' RSData5 is reused for every EXEC.
            Dim CNNADO As Object = CreateObject("ADODB.Connection")
            Dim RSData As Object
            CNNADO.Open(DSN)
            RSData = CreateObject("ADODB.Recordset")
            Dim CNNADO5 As Object = CreateObject("ADODB.Connection")
            CNNADO5.Open(DSN5)
            Dim RSData5 As Object = CreateObject("ADODB.Recordset")
            'lfLogs
            If dtStep1 <= Now Then
                ' By default the stage runs again at the next midnight. For example, a call at
                ' 14:30 sets 00:00 of the following day. The probe and any error below may move
                ' this earlier.
                dtStep1 = DateAdd(DateInterval.Day, 1, Now).Date
                Try
                    ' Every stage that runs adds 1 here, and adds a stage-specific extra when the
                    ' probe finds old rows.
                    intShrink += 1
                    ' In SQL Server, GETUTCDATE() - intDays subtracts whole days. The inner query
                    ' takes the 101 oldest qualifying IDs. A count of 101 therefore means more old
                    ' rows remain than one batch of 100 can take.
                    RSData.Open("select MAX(ID), count(*) from (select top 101 ID from lfLogs where TimeGenerated < GETUTCDATE() - " & intDays & " order by ID asc) a", CNNADO)
                    If Not RSData.BOF And Not RSData.EOF Then
                        If Not RSData.Fields(0).Value Is DBNull.Value Then
                            intShrink += 1
                            If RSData.Fields(1).Value = 101 Then
                                ' Backlog rescheduling applies between 08:00 and 16:59 (Hour > 7
                                ' and < 17). In that window the stage moves to 17:00 today, and at
                                ' other hours it moves to Now, so the next call runs it again. For
                                ' example, a backlog found at 10:15 waits until 17:00, while one
                                ' found at 20:00 is worked on at every call.
                                If Now.Hour > 7 And Now.Hour < 17 Then
                                    dtStep1 = DateAdd(DateInterval.Hour, 17, Now.Date)
                                Else
                                    dtStep1 = Now
                                End If
                            End If
                            ' The copy select takes IDs strictly below this maximum, so the row
                            ' holding the maximum is left for a later pass. For example, if IDs 5
                            ' to 105 qualify, the maximum is 105 and IDs 5 to 104 are copied,
                            ' which is 100 rows.
                            intNumber = RSData.Fields(0).Value
                        Else
                            ' A NULL maximum means no row is old enough, and a bound of 0 makes
                            ' the select and delete below find nothing.
                            intNumber = 0
                        End If
                    Else
                        intNumber = 0
                    End If
                    RSData.Close()
                Catch ex As Exception
                    ' A failed probe reschedules the stage the same way a backlog does, and it
                    ' leaves intNumber unchanged.
                    If Now.Hour > 7 And Now.Hour < 17 Then
                        dtStep1 = DateAdd(DateInterval.Hour, 17, Now.Date)
                    Else
                        dtStep1 = Now
                    End If
                End Try
                Try
                    ' Each ID column of lfLogs is joined to its lookup table, and COALESCE turns a
                    ' missing lookup into an empty string so that Replace in the loop always gets
                    ' text. The column order is the argument order of lfinsertevent. The row ID
                    ' comes last, at index 23, and is not passed.
                    RSData.Open("select coalesce(b.[String], ''), a.[TimeCollected], 0, a.[IndexNumber], a.[SorF], a.[EventID], a.[TimeGenerated], coalesce(c.[FQDN], ''), coalesce(d.[String], ''), coalesce(e.[String], ''), coalesce(f.[String], ''), coalesce(g.[String], ''), coalesce(h.[String], ''), coalesce(i.[String], ''), coalesce(j.[String], ''), coalesce(k.[String], ''), coalesce(l.[String], ''), coalesce(m.[String], ''), coalesce(n.[String], ''), coalesce(o.[String], ''), coalesce(p.[String], ''), coalesce(q.[String], ''), coalesce(r.[String], ''), a.[ID] from lfLogs a left join lfString b on a.[CallerLogonID] = b.[ID] left join lfAgent c on a.[Agent] = c.[ID] left join lfLimited d on a.[Description] = d.[ID] left join lfString e on a.[Client] = e.[ID] left join lfLimited f on a.[ClientDomain] = f.[ID] left join lfGUID g on a.[ClientGUID] = g.[ID] left join lfDN h on a.[ClientDN] = h.[ID] left join lfString i on a.[Target] = i.[ID] left join lfLimited j on a.[TargetDomain] = j.[ID] left join lfGUID k on a.[TargetGUID] = k.[ID] left join lfDN l on a.[TargetDN] = l.[ID] left join lfLimited m on a.[TargetObjectType] = m.[ID] left join lfDN n on a.[TargetODN] = n.[ID] left join lfLimited o on a.[Attribute] = o.[ID] left join lfString p on a.[Param] = p.[ID] left join lfGUID q on a.[ParamGUID] = q.[ID] left join lfDN r on a.[ParamDN] = r.[ID] where a.[ID] < " & intNumber & " and TimeGenerated < GETUTCDATE() - " & intDays & " order by a.[ID] asc", CNNADO)
                    If Not RSData.BOF And Not RSData.EOF Then
                    Else
                        ' With no rows, the bound drops by 100 before the delete. For example, 0
                        ' becomes -100. If only ID 7 qualified, the bound of 7 becomes -93.
                        intNumber -= 100
                    End If
                Catch ex As Exception
                    ' A failed select sets the bound to 0. The loop below then fails on the closed
                    ' recordset and its catch lowers the bound by one more.
                    intNumber = 0
                    If Now.Hour > 7 And Now.Hour < 17 Then
                        dtStep1 = DateAdd(DateInterval.Hour, 17, Now.Date)
                    Else
                        dtStep1 = Now
                    End If
                End Try
                Try
                    Do While Not RSData.BOF And Not RSData.EOF
                        ' The bound is set to this row's ID + 1 before the insert runs. After a
                        ' full pass it therefore sits one above the last copied ID, and the delete
                        ' covers exactly the copied rows.
                        intNumber = RSData.Fields(23).Value + 1
                        ' Every one of the 23 values, including the dates, numbers and the
                        ' constant 0 at index 2, is sent as a quoted literal with each single
                        ' quote doubled.
                        RSData5.Open("EXEC lfinsertevent '" & Replace(RSData.Fields(0).Value, "'", "''") & "', '" & Replace(RSData.Fields(1).Value, "'", "''") & "', '" & Replace(RSData.Fields(2).Value, "'", "''") & "', '" & Replace(RSData.Fields(3).Value, "'", "''") & "', '" & Replace(RSData.Fields(4).Value, "'", "''") & "', '" & Replace(RSData.Fields(5).Value, "'", "''") & "', '" & Replace(RSData.Fields(6).Value, "'", "''") & "', '" & Replace(RSData.Fields(7).Value, "'", "''") & "', '" & Replace(RSData.Fields(8).Value, "'", "''") & "', '" & Replace(RSData.Fields(9).Value, "'", "''") & "', '" & Replace(RSData.Fields(10).Value, "'", "''") & "', '" & Replace(RSData.Fields(11).Value, "'", "''") & "', '" & Replace(RSData.Fields(12).Value, "'", "''") & "', '" & Replace(RSData.Fields(13).Value, "'", "''") & "', '" & Replace(RSData.Fields(14).Value, "'", "''") & "', '" & Replace(RSData.Fields(15).Value, "'", "''") & "', '" & Replace(RSData.Fields(16).Value, "'", "''") & "', '" & Replace(RSData.Fields(17).Value, "'", "''") & "', '" & Replace(RSData.Fields(18).Value, "'", "''") & "', '" & Replace(RSData.Fields(19).Value, "'", "''") & "', '" & Replace(RSData.Fields(20).Value, "'", "''") & "', '" & Replace(RSData.Fields(21).Value, "'", "''") & "', '" & Replace(RSData.Fields(22).Value, "'", "''") & "'", CNNADO5)
                        RSData.MoveNext()
                    Loop
                Catch ex As Exception
                    If Now.Hour > 7 And Now.Hour < 17 Then
                        dtStep1 = DateAdd(DateInterval.Hour, 17, Now.Date)
                    Else
                        dtStep1 = Now
                    End If
                    ' When an insert throws, the bound is still that row's ID + 1, so subtracting
                    ' 1 leaves the failed row and everything after it undeleted. For example, with
                    ' rows 10, 11 and 12 and a failure on 11, the bound becomes 11 and only row 10
                    ' is deleted.
                    intNumber -= 1
                End Try
                Try
                    ' Kept in its own Try because the recordset may not be open, for example when
                    ' the select above threw, and ADO raises an error on closing a closed
                    ' recordset.
                    RSData.Close()
                Catch ex As Exception
                End Try
                Try
                    ' Recordset.Open is used here only to execute the DELETE. A failure leaves the
                    ' rows in place for the next run, which copies them again.
                    RSData.Open("Delete from lfLogs where ID < " & intNumber & " and TimeGenerated < GETUTCDATE() - " & intDays, CNNADO)
                Catch ex As Exception
                    If Now.Hour > 7 And Now.Hour < 17 Then
                        dtStep1 = DateAdd(DateInterval.Hour, 17, Now.Date)
                    Else
                        dtStep1 = Now
                    End If
                End Try
            End If
            'lfLogins
            If dtStep2 <= Now Then
                ' Same batching, copy and delete cycle as for lfLogs, applied to lfLogins with
                ' dtStep2.
                dtStep2 = DateAdd(DateInterval.Day, 1, Now).Date
                Try
                    intShrink += 1
                    RSData.Open("select MAX(ID), count(*) from (select top 101 ID from lfLogins where TimeGenerated < GETUTCDATE() - " & intDays & " order by ID asc) a", CNNADO)
                    If Not RSData.BOF And Not RSData.EOF Then
                        If Not RSData.Fields(0).Value Is DBNull.Value Then
                            intShrink += 1
                            If RSData.Fields(1).Value = 101 Then
                                If Now.Hour > 7 And Now.Hour < 17 Then
                                    dtStep2 = DateAdd(DateInterval.Hour, 17, Now.Date)
                                Else
                                    dtStep2 = Now
                                End If
                            End If
                            intNumber = RSData.Fields(0).Value
                        Else
                            intNumber = 0
                        End If
                    Else
                        intNumber = 0
                    End If
                    RSData.Close()
                Catch ex As Exception
                    If Now.Hour > 7 And Now.Hour < 17 Then
                        dtStep2 = DateAdd(DateInterval.Hour, 17, Now.Date)
                    Else
                        dtStep2 = Now
                    End If
                End Try
                Try
                    ' Index 8 sends GETUTCDATE() at the time of this query as the collection time,
                    ' unlike lfLogs, which passes its stored TimeCollected. The row ID is at index
                    ' 21.
                    RSData.Open("select coalesce(b.[String], ''), coalesce(c.[String], ''), coalesce(d.[String], ''), coalesce(e.[String], ''), coalesce(f.[String], ''), coalesce(g.[String], ''), coalesce(h.[String], ''), coalesce(i.[String], ''), GETUTCDATE(), 0, a.[IndexNumber], a.[SorF], a.[EventID], a.[TimeGenerated], coalesce(j.[FQDN], ''), coalesce(k.[String], ''), coalesce(l.[String], ''), coalesce(m.[String], ''), coalesce(n.[String], ''), coalesce(o.[String], ''), coalesce(p.[String], ''), a.[ID] from lfLogins a left join lfString b on a.[Param] = b.[ID] left join lfGUID c on a.[ParamGUID] = c.[ID] left join lfDN d on a.[ParamDN] = d.[ID] left join lfString e on a.[LogonID] = e.[ID] left join lfGUID f on a.[ClientGUID] = f.[ID] left join lfDN g on a.[ClientDN] = g.[ID] left join lfGUID h on a.[ComputerGUID] = h.[ID] left join lfDN i on a.[ComputerDN] = i.[ID] left join lfAgent j on a.[Agent] = j.[ID] left join lfLimited k on a.[Type] = k.[ID] left join lfString l on a.[Client] = l.[ID] left join lfString m on a.[ClientDomain] = m.[ID] left join lfString n on a.[IPAddress] = n.[ID] left join lfString o on a.[Computer] = o.[ID] left join lfLimited p on a.[ComputerDomain] = p.[ID] where a.[ID] < " & intNumber & " and TimeGenerated < GETUTCDATE() - " & intDays & " order by a.[ID] asc", CNNADO)
                    If Not RSData.BOF And Not RSData.EOF Then
                    Else
                        intNumber -= 100
                    End If
                Catch ex As Exception
                    intNumber = 0
                    If Now.Hour > 7 And Now.Hour < 17 Then
                        dtStep2 = DateAdd(DateInterval.Hour, 17, Now.Date)
                    Else
                        dtStep2 = Now
                    End If
                End Try
                Try
                    Do While Not RSData.BOF And Not RSData.EOF
                        ' Index 21 holds the row ID in this select.
                        intNumber = RSData.Fields(21).Value + 1
                        ' Passes the 21 selected values, indexes 0 to 20, to lfinsertlogins, all
                        ' quoted.
                        RSData5.Open("EXEC lfinsertlogins '" & Replace(RSData.Fields(0).Value, "'", "''") & "', '" & Replace(RSData.Fields(1).Value, "'", "''") & "', '" & Replace(RSData.Fields(2).Value, "'", "''") & "', '" & Replace(RSData.Fields(3).Value, "'", "''") & "', '" & Replace(RSData.Fields(4).Value, "'", "''") & "', '" & Replace(RSData.Fields(5).Value, "'", "''") & "', '" & Replace(RSData.Fields(6).Value, "'", "''") & "', '" & Replace(RSData.Fields(7).Value, "'", "''") & "', '" & Replace(RSData.Fields(8).Value, "'", "''") & "', '" & Replace(RSData.Fields(9).Value, "'", "''") & "', '" & Replace(RSData.Fields(10).Value, "'", "''") & "', '" & Replace(RSData.Fields(11).Value, "'", "''") & "', '" & Replace(RSData.Fields(12).Value, "'", "''") & "', '" & Replace(RSData.Fields(13).Value, "'", "''") & "', '" & Replace(RSData.Fields(14).Value, "'", "''") & "', '" & Replace(RSData.Fields(15).Value, "'", "''") & "', '" & Replace(RSData.Fields(16).Value, "'", "''") & "', '" & Replace(RSData.Fields(17).Value, "'", "''") & "', '" & Replace(RSData.Fields(18).Value, "'", "''") & "', '" & Replace(RSData.Fields(19).Value, "'", "''") & "', '" & Replace(RSData.Fields(20).Value, "'", "''") & "'", CNNADO5)
                        RSData.MoveNext()
                    Loop
                Catch ex As Exception
                    If Now.Hour > 7 And Now.Hour < 17 Then
                        dtStep2 = DateAdd(DateInterval.Hour, 17, Now.Date)
                    Else
                        dtStep2 = Now
                    End If
                    ' Leaves the failed row as the bound, so it and later rows stay in lfLogins.
                    intNumber -= 1
                End Try
                Try
                    RSData.Close()
                Catch ex As Exception
                End Try
                Try
                    ' Removes only the lfLogins rows below the bound reached by the loop.
                    RSData.Open("Delete from lfLogins where ID < " & intNumber & " and TimeGenerated < GETUTCDATE() - " & intDays, CNNADO)
                Catch ex As Exception
                    If Now.Hour > 7 And Now.Hour < 17 Then
                        dtStep2 = DateAdd(DateInterval.Hour, 17, Now.Date)
                    Else
                        dtStep2 = Now
                    End If
                End Try
            End If
            If dtStep3 <= Now Then
                ' The lfEventLogsNS stage also removes the message, hash and counted-hash rows
                ' referenced by the batch, so its delete order matters.
                dtStep3 = DateAdd(DateInterval.Day, 1, Now).Date
                Try
                    intShrink += 1
                    RSData.Open("select MAX(ID), count(*) from (select top 101 ID from lfEventLogsNS where TimeGenerated < GETUTCDATE() - " & intDays & " order by ID asc) a", CNNADO)
                    If Not RSData.BOF And Not RSData.EOF Then
                        If Not RSData.Fields(0).Value Is DBNull.Value Then
                            ' This stage adds 4 to intShrink when old rows exist, more than the
                            ' other stages add.
                            intShrink += 4
                            If RSData.Fields(1).Value = 101 Then
                                If Now.Hour > 7 And Now.Hour < 17 Then
                                    dtStep3 = DateAdd(DateInterval.Hour, 17, Now.Date)
                                Else
                                    dtStep3 = Now
                                End If
                            End If
                            intNumber = RSData.Fields(0).Value
                        Else
                            intNumber = 0
                        End If
                    Else
                        intNumber = 0
                    End If
                    RSData.Close()
                Catch ex As Exception
                    If Now.Hour > 7 And Now.Hour < 17 Then
                        dtStep3 = DateAdd(DateInterval.Hour, 17, Now.Date)
                    Else
                        dtStep3 = Now
                    End If
                End Try
                Try
                    ' The row ID is at index 14, and index 12 is the message text from
                    ' lfMessageNS. The agent name comes from lfAgentNS rather than lfAgent.
                    RSData.Open("select coalesce(b.[String], ''), 0, coalesce(c.[FQDN], ''), coalesce(d.[String], ''), a.[IndexNumber], a.[EntryType], coalesce(e.[String], ''), a.[EventID], a.[TimeGenerated], a.[TimeCollected], coalesce(f.[String], ''), coalesce(g.[String], ''), coalesce(h.[String], ''), coalesce(i.[String], ''), a.[ID] from lfEventLogsNS a left join lfLimited b on a.[LogDisplayName] = b.[ID] left join lfAgentNS c on a.[Agent] = c.[ID] left join lfLimited d on a.[Source] = d.[ID] left join lfLimited e on a.[Category] = e.[ID] left join lfString f on a.[UserName] = f.[ID] left join lfString g on a.[Computer] = g.[ID] left join lfMessageNS h on a.[Message] = h.[ID] left join lfHash i on a.[Hash] = i.[ID] where a.[ID] < " & intNumber & " and TimeGenerated < GETUTCDATE() - " & intDays & " order by a.[ID] asc", CNNADO)
                    If Not RSData.BOF And Not RSData.EOF Then
                    Else
                        intNumber -= 100
                    End If
                Catch ex As Exception
                    intNumber = 0
                    If Now.Hour > 7 And Now.Hour < 17 Then
                        dtStep3 = DateAdd(DateInterval.Hour, 17, Now.Date)
                    Else
                        dtStep3 = Now
                    End If
                End Try
                Try
                    Do While Not RSData.BOF And Not RSData.EOF
                        intNumber = RSData.Fields(14).Value + 1
                        ' After the 14 selected values, a fifteenth argument is computed here:
                        ' GenerateHash of the message text at index 12.
                        RSData5.Open("EXEC lfinserteventlogsns2 '" & Replace(RSData.Fields(0).Value, "'", "''") & "', '" & Replace(RSData.Fields(1).Value, "'", "''") & "', '" & Replace(RSData.Fields(2).Value, "'", "''") & "', '" & Replace(RSData.Fields(3).Value, "'", "''") & "', '" & Replace(RSData.Fields(4).Value, "'", "''") & "', '" & Replace(RSData.Fields(5).Value, "'", "''") & "', '" & Replace(RSData.Fields(6).Value, "'", "''") & "', '" & Replace(RSData.Fields(7).Value, "'", "''") & "', '" & Replace(RSData.Fields(8).Value, "'", "''") & "', '" & Replace(RSData.Fields(9).Value, "'", "''") & "', '" & Replace(RSData.Fields(10).Value, "'", "''") & "', '" & Replace(RSData.Fields(11).Value, "'", "''") & "', '" & Replace(RSData.Fields(12).Value, "'", "''") & "', '" & Replace(RSData.Fields(13).Value, "'", "''") & "', '" & GenerateHash(RSData.Fields(12).Value) & "'", CNNADO5)
                        RSData.MoveNext()
                    Loop
                Catch ex As Exception
                    If Now.Hour > 7 And Now.Hour < 17 Then
                        dtStep3 = DateAdd(DateInterval.Hour, 17, Now.Date)
                    Else
                        dtStep3 = Now
                    End If
                    intNumber -= 1
                End Try
                Try
                    RSData.Close()
                Catch ex As Exception
                End Try
                Try
                    ' Messages are deleted first because both statements find them through
                    ' lfHash2NS, lfHash and lfEventLogsNS rows that the later steps delete. Only
                    ' messages whose lfHash2NS entry has Number null or not above its count in
                    ' this batch are removed by this statement. If it throws, the second
                    ' statement is skipped.
                    RSData.Open("Delete from lfMessageNS where ID IN (select RefID from lfHash2NS where ID IN (select ReHash from lfEventLogsNS where ID < " & intNumber & " and TimeGenerated < GETUTCDATE() - " & intDays & ") and (Number is null or Number <= (select count(*) from lfEventLogsNS e where e.ReHash = lfHash2NS.ID and e.ID < " & intNumber & " and e.TimeGenerated < GETUTCDATE() - " & intDays & ")))", CNNADO)
                    ' Also removes the messages of batch rows whose ReHash points to an lfHash row
                    ' with a non-empty String. This join needs lfHash, which the next Try deletes.
                    RSData.Open("Delete from lfMessageNS where ID IN (select a.[Message] from lfEventLogsNS a inner join lfHash b on a.[ReHash] = b.[ID] where a.[ID] < " & intNumber & " and a.[TimeGenerated] < GETUTCDATE() - " & intDays & " and b.[String] <> '')", CNNADO)
                Catch ex As Exception
                    If Now.Hour > 7 And Now.Hour < 17 Then
                        dtStep3 = DateAdd(DateInterval.Hour, 17, Now.Date)
                    Else
                        dtStep3 = Now
                    End If
                End Try
                Try
                    ' Removes the lfHash rows that batch rows reference through either Hash or
                    ' ReHash. Both subqueries read lfEventLogsNS, so they must run before its rows
                    ' are deleted.
                    RSData.Open("Delete from lfHash where ID IN (select Hash from lfEventLogsNS where ID < " & intNumber & " and TimeGenerated < GETUTCDATE() - " & intDays & ")", CNNADO)
                    RSData.Open("Delete from lfHash where ID IN (select ReHash from lfEventLogsNS where ID < " & intNumber & " and TimeGenerated < GETUTCDATE() - " & intDays & ")", CNNADO)
                Catch ex As Exception
                    If Now.Hour > 7 And Now.Hour < 17 Then
                        dtStep3 = DateAdd(DateInterval.Hour, 17, Now.Date)
                    Else
                        dtStep3 = Now
                    End If
                End Try
                Try
                    ' Delete before decrement. Entries with Number null or not above their count
                    ' in this batch are removed; the rest lose that count, e.g. 3 becomes 2 for one
                    ' event. Reversing the order would turn a 2 into 1 and
                    ' then delete it.
                    RSData.Open("Delete from lfHash2NS where ID IN (select ReHash from lfEventLogsNS where ID < " & intNumber & " and TimeGenerated < GETUTCDATE() - " & intDays & ") and (Number is null or Number <= (select count(*) from lfEventLogsNS e where e.ReHash = lfHash2NS.ID and e.ID < " & intNumber & " and e.TimeGenerated < GETUTCDATE() - " & intDays & "))", CNNADO)
                    RSData.Open("Update lfHash2NS set Number = Number - (select count(*) from lfEventLogsNS e where e.ReHash = lfHash2NS.ID and e.ID < " & intNumber & " and e.TimeGenerated < GETUTCDATE() - " & intDays & ") where ID IN (select ReHash from lfEventLogsNS where ID < " & intNumber & " and TimeGenerated < GETUTCDATE() - " & intDays & ")", CNNADO)
                Catch ex As Exception
                    If Now.Hour > 7 And Now.Hour < 17 Then
                        dtStep3 = DateAdd(DateInterval.Hour, 17, Now.Date)
                    Else
                        dtStep3 = Now
                    End If
                End Try
                Try
                    ' The event rows go last because every earlier statement of this stage finds
                    ' its targets through them, using the same bound and age test.
                    RSData.Open("Delete from lfEventLogsNS Where ID < " & intNumber & " and TimeGenerated < GETUTCDATE() - " & intDays, CNNADO)
                Catch ex As Exception
                    If Now.Hour > 7 And Now.Hour < 17 Then
                        dtStep3 = DateAdd(DateInterval.Hour, 17, Now.Date)
                    Else
                        dtStep3 = Now
                    End If
                End Try
            End If
            ' The lfEventsSQL stage runs only when SQLDBCheck returns 1 for that name.
            If SQLDBCheck("lfEventsSQL") = 1 Then
                'lfLogs
                CNNADO.Close()
                ' Points the source connection at another database by text replacement in DSN. VB
                ' Replace compares case-sensitively by default, so DSN must contain
                ' "DATABASE=lfEvents" exactly for the database to change.
                CNNADO.Open(Replace(DSN, "DATABASE=lfEvents", "DATABASE=lfEventsSQL"))
                CNNADO5.Close()
                ' The destination connection is closed and reopened on the same DSN5.
                CNNADO5.Open(DSN5)
                If dtStep4 <= Now Then
                    ' Repeats the lfLogs cycle against the lfEventsSQL database, with its own
                    ' schedule in dtStep4.
                    dtStep4 = DateAdd(DateInterval.Day, 1, Now).Date
                    Try
                        intShrink += 1
                        RSData.Open("select MAX(ID), count(*) from (select top 101 ID from lfLogs where TimeGenerated < GETUTCDATE() - " & intDays & " order by ID asc) a", CNNADO)
                        If Not RSData.BOF And Not RSData.EOF Then
                            If Not RSData.Fields(0).Value Is DBNull.Value Then
                                intShrink += 1
                                If RSData.Fields(1).Value = 101 Then
                                    If Now.Hour > 7 And Now.Hour < 17 Then
                                        dtStep4 = DateAdd(DateInterval.Hour, 17, Now.Date)
                                    Else
                                        dtStep4 = Now
                                    End If
                                End If
                                intNumber = RSData.Fields(0).Value
                            Else
                                intNumber = 0
                            End If
                        Else
                            intNumber = 0
                        End If
                        RSData.Close()
                    Catch ex As Exception
                        If Now.Hour > 7 And Now.Hour < 17 Then
                            dtStep4 = DateAdd(DateInterval.Hour, 17, Now.Date)
                        Else
                            dtStep4 = Now
                        End If
                    End Try
                    Try
                        RSData.Open("select coalesce(b.[String], ''), a.[TimeCollected], 0, a.[IndexNumber], a.[SorF], a.[EventID], a.[TimeGenerated], coalesce(c.[FQDN], ''), coalesce(d.[String], ''), coalesce(e.[String], ''), coalesce(f.[String], ''), coalesce(g.[String], ''), coalesce(h.[String], ''), coalesce(i.[String], ''), coalesce(j.[String], ''), coalesce(k.[String], ''), coalesce(l.[String], ''), coalesce(m.[String], ''), coalesce(n.[String], ''), coalesce(o.[String], ''), coalesce(p.[String], ''), coalesce(q.[String], ''), coalesce(r.[String], ''), a.[ID] from lfLogs a left join lfString b on a.[CallerLogonID] = b.[ID] left join lfAgent c on a.[Agent] = c.[ID] left join lfLimited d on a.[Description] = d.[ID] left join lfString e on a.[Client] = e.[ID] left join lfLimited f on a.[ClientDomain] = f.[ID] left join lfGUID g on a.[ClientGUID] = g.[ID] left join lfDN h on a.[ClientDN] = h.[ID] left join lfString i on a.[Target] = i.[ID] left join lfLimited j on a.[TargetDomain] = j.[ID] left join lfGUID k on a.[TargetGUID] = k.[ID] left join lfDN l on a.[TargetDN] = l.[ID] left join lfLimited m on a.[TargetObjectType] = m.[ID] left join lfDN n on a.[TargetODN] = n.[ID] left join lfLimited o on a.[Attribute] = o.[ID] left join lfString p on a.[Param] = p.[ID] left join lfGUID q on a.[ParamGUID] = q.[ID] left join lfDN r on a.[ParamDN] = r.[ID] where a.[ID] < " & intNumber & " and TimeGenerated < GETUTCDATE() - " & intDays & " order by a.[ID] asc", CNNADO)
                        If Not RSData.BOF And Not RSData.EOF Then
                        Else
                            intNumber -= 100
                        End If
                    Catch ex As Exception
                        intNumber = 0
                        If Now.Hour > 7 And Now.Hour < 17 Then
                            dtStep4 = DateAdd(DateInterval.Hour, 17, Now.Date)
                        Else
                            dtStep4 = Now
                        End If
                    End Try
                    Try
                        Do While Not RSData.BOF And Not RSData.EOF
                            intNumber = RSData.Fields(23).Value + 1
                            RSData5.Open("EXEC lfinsertevent '" & Replace(RSData.Fields(0).Value, "'", "''") & "', '" & Replace(RSData.Fields(1).Value, "'", "''") & "', '" & Replace(RSData.Fields(2).Value, "'", "''") & "', '" & Replace(RSData.Fields(3).Value, "'", "''") & "', '" & Replace(RSData.Fields(4).Value, "'", "''") & "', '" & Replace(RSData.Fields(5).Value, "'", "''") & "', '" & Replace(RSData.Fields(6).Value, "'", "''") & "', '" & Replace(RSData.Fields(7).Value, "'", "''") & "', '" & Replace(RSData.Fields(8).Value, "'", "''") & "', '" & Replace(RSData.Fields(9).Value, "'", "''") & "', '" & Replace(RSData.Fields(10).Value, "'", "''") & "', '" & Replace(RSData.Fields(11).Value, "'", "''") & "', '" & Replace(RSData.Fields(12).Value, "'", "''") & "', '" & Replace(RSData.Fields(13).Value, "'", "''") & "', '" & Replace(RSData.Fields(14).Value, "'", "''") & "', '" & Replace(RSData.Fields(15).Value, "'", "''") & "', '" & Replace(RSData.Fields(16).Value, "'", "''") & "', '" & Replace(RSData.Fields(17).Value, "'", "''") & "', '" & Replace(RSData.Fields(18).Value, "'", "''") & "', '" & Replace(RSData.Fields(19).Value, "'", "''") & "', '" & Replace(RSData.Fields(20).Value, "'", "''") & "', '" & Replace(RSData.Fields(21).Value, "'", "''") & "', '" & Replace(RSData.Fields(22).Value, "'", "''") & "'", CNNADO5)
                            RSData.MoveNext()
                        Loop
                    Catch ex As Exception
                        If Now.Hour > 7 And Now.Hour < 17 Then
                            dtStep4 = DateAdd(DateInterval.Hour, 17, Now.Date)
                        Else
                            dtStep4 = Now
                        End If
                        intNumber -= 1
                    End Try
                    Try
                        RSData.Close()
                    Catch ex As Exception
                    End Try
                    Try
                        RSData.Open("Delete from lfLogs where ID < " & intNumber & " and TimeGenerated < GETUTCDATE() - " & intDays, CNNADO)
                    Catch ex As Exception
                        If Now.Hour > 7 And Now.Hour < 17 Then
                            dtStep4 = DateAdd(DateInterval.Hour, 17, Now.Date)
                        Else
                            dtStep4 = Now
                        End If
                    End Try
                End If
            End If
            ' Closes the source connection, whichever database it points to after the optional
            ' stage.
            CNNADO.Close()
            Try
                ' If the syslog database cannot be opened, both connections are released and the
                ' error is rethrown to the caller, so the syslog stage does not run.
                CNNADO.Open(Replace(DSN, "DATABASE=lfEvents", "DATABASE=lfEventsSyslog"))
            Catch ex As Exception
                CNNADO5.Close()
                CNNADO = Nothing
                CNNADO5 = Nothing
                Throw
            End Try
            CNNADO5.Close()
            ' The destination connection is reopened on DSN5 before the syslog stage.
            CNNADO5.Open(DSN5)
            If dtStep5 <= Now Then
                ' The syslog stage copies lfSyslog rows with two hashes per row and keeps a
                ' per-message count in lfHashSyslog2.
                dtStep5 = DateAdd(DateInterval.Day, 1, Now).Date
                Try
                    intShrink += 1
                    RSData.Open("select MAX(ID), count(*) from (select top 101 ID from lfSyslog where TimeGenerated < GETUTCDATE() - " & intDays & " order by ID asc) a", CNNADO)
                    If Not RSData.BOF And Not RSData.EOF Then
                        If Not RSData.Fields(0).Value Is DBNull.Value Then
                            ' Adds 2 more to intShrink when old syslog rows exist.
                            intShrink += 2
                            If RSData.Fields(1).Value = 101 Then
                                If Now.Hour > 7 And Now.Hour < 17 Then
                                    dtStep5 = DateAdd(DateInterval.Hour, 17, Now.Date)
                                Else
                                    dtStep5 = Now
                                End If
                            End If
                            intNumber = RSData.Fields(0).Value
                        Else
                            intNumber = 0
                        End If
                    Else
                        intNumber = 0
                    End If
                    RSData.Close()
                Catch ex As Exception
                    If Now.Hour > 7 And Now.Hour < 17 Then
                        dtStep5 = DateAdd(DateInterval.Hour, 17, Now.Date)
                    Else
                        dtStep5 = Now
                    End If
                End Try
                Try
                    ' Indexes 7 and 8 come from outer joins without COALESCE, so they are DBNull
                    ' when no stored hash exists. The row ID is at index 6.
                    RSData.Open("select a.[TimeGenerated], a.[Facility], a.[Priority], coalesce(b.[String], ''), coalesce(c.[String], ''), 0, a.[ID], d.[String], e.[String] from lfSyslog a left join lfString b on a.[Host] = b.[ID] left join lfMessageNS c on a.[Message] = c.[ID] left outer join lfHashSyslog d on a.[ID] = d.[ID] left outer join lfHashSyslog2 e on a.[Message] = e.[ID] where a.[ID] < " & intNumber & " and TimeGenerated < GETUTCDATE() - " & intDays & " order by a.[ID] asc", CNNADO)
                Catch ex As Exception
                    ' Unlike the other stages, this catch does not change dtStep5.
                    intNumber = 0
                End Try
                Try
                    Do While Not RSData.BOF And Not RSData.EOF
                        ' The bound is set to this row's ID + 1 before the insert, as in the other
                        ' copy loops.
                        intNumber = RSData.Fields(6).Value + 1
                        Dim strClientHash As String
                        ' Uses the stored per-row hash when there is one. Otherwise it hashes a
                        ' fixed prefix followed by time, facility, priority, upper-cased host and
                        ' message, so hosts that differ only in letter case give the same hash.
                        If RSData.Fields(7).Value Is DBNull.Value Then
                            strClientHash = GenerateHash("lc212" & RSData.Fields(0).Value & RSData.Fields(1).Value & RSData.Fields(2).Value & UCase(RSData.Fields(3).Value) & RSData.Fields(4).Value)
                        Else
                            strClientHash = RSData.Fields(7).Value
                        End If
                        Dim strHash As String
                        ' Uses the stored message hash when there is one, and otherwise hashes the
                        ' message text alone.
                        If RSData.Fields(8).Value Is DBNull.Value Then
                            strHash = GenerateHash(RSData.Fields(4).Value)
                        Else
                            strHash = RSData.Fields(8).Value
                        End If
                        ' Facility, priority and the constant at index 5 are inserted unquoted as
                        ' numbers. The other values and both hashes are quoted, with single quotes
                        ' doubled.
                        RSData5.Open("EXEC lfinsertsyslog2 '" & Replace(RSData.Fields(0).Value, "'", "''") & "', " & RSData.Fields(1).Value & ", " & RSData.Fields(2).Value & ", '" & Replace(RSData.Fields(3).Value, "'", "''") & "', '" & Replace(RSData.Fields(4).Value, "'", "''") & "', " & RSData.Fields(5).Value & ", '" & Replace(strClientHash, "'", "''") & "', '" & Replace(strHash, "'", "''") & "'", CNNADO5)
                        RSData.MoveNext()
                    Loop
                Catch ex As Exception
                    If Now.Hour > 7 And Now.Hour < 17 Then
                        dtStep5 = DateAdd(DateInterval.Hour, 17, Now.Date)
                    Else
                        dtStep5 = Now
                    End If
                    ' Leaves the failed row as the bound, so it and later rows stay in lfSyslog.
                    intNumber -= 1
                End Try
                Try
                    RSData.Close()
                Catch ex As Exception
                End Try
                Try
                    ' lfHashSyslog rows share their ID with the lfSyslog row they hash, so they
                    ' are removed by row ID.
                    RSData.Open("Delete from lfHashSyslog where ID IN (select ID from lfSyslog where ID < " & intNumber & " and TimeGenerated < GETUTCDATE() - " & intDays & ")", CNNADO)
                    ' Delete before decrement. A Number not above its count in this batch is
                    ' removed, and Number 3 becomes 2 for one row.
                    ' Reversed, a 2 would drop to 1 and then be deleted.
                    RSData.Open("Delete from lfHashSyslog2 where Number >= 1 and Number <= (select count(*) from lfSyslog where Message = lfHashSyslog2.ID and ID < " & intNumber & " and TimeGenerated < GETUTCDATE() - " & intDays & ") and ID IN (select Message from lfSyslog where ID < " & intNumber & " and TimeGenerated < GETUTCDATE() - " & intDays & ")", CNNADO)
                    ' Only counts above 1 are lowered, by the number of batch rows that use the
                    ' message. For example, Number 5 used by 2 batch rows becomes 3. A Number of 0
                    ' or NULL is neither deleted nor lowered.
                    RSData.Open("Update lfHashSyslog2 set Number = Number - (select count(*) from lfSyslog where Message = lfHashSyslog2.ID and ID < " & intNumber & " and TimeGenerated < GETUTCDATE() - " & intDays & ") where Number > 1 and ID IN (select Message from lfSyslog where ID < " & intNumber & " and TimeGenerated < GETUTCDATE() - " & intDays & ")", CNNADO)
                    ' Deletes batch messages only when no lfHashSyslog2 row with the same ID
                    ' survived the two statements above. Messages still counted for other rows, or
                    ' with a 0 or NULL Number, are kept.
                    RSData.Open("Delete from lfMessageNS where ID IN (select Message from lfSyslog where ID < " & intNumber & " and TimeGenerated < GETUTCDATE() - " & intDays & ") and ID NOT IN (select ID from lfHashSyslog2 where ID IN (select Message from lfSyslog where ID < " & intNumber & " and TimeGenerated < GETUTCDATE() - " & intDays & "))", CNNADO)
                    ' The syslog rows go last because every statement above finds its targets
                    ' through them.
                    RSData.Open("Delete from lfSyslog Where ID < " & intNumber & " and TimeGenerated < GETUTCDATE() - " & intDays, CNNADO)
                Catch ex As Exception
                    If Now.Hour > 7 And Now.Hour < 17 Then
                        dtStep5 = DateAdd(DateInterval.Hour, 17, Now.Date)
                    Else
                        dtStep5 = Now
                    End If
                End Try
            End If
            ' Releases the recordsets and closes both connections at the end of a normal run.
            RSData = Nothing
            RSData5 = Nothing
            CNNADO.Close()
            CNNADO5.Close()
            CNNADO = Nothing
            CNNADO5 = Nothing
        End If
    End Function
End Class
