Imports Xunit

Public Class ControllerTests
    Implements IClassFixture(Of ControllerHost)

    Private ReadOnly Host As ControllerHost

    Public Sub New(ByVal host As ControllerHost)
        Me.Host = host
    End Sub

    ''' <summary>
    ''' The first pass upgrades the schema and the paths to 4.5, takes the public address from the page the registry
    ''' names, and records the client licence status.
    ''' </summary>
    <Fact>
    Public Sub FirstPassUpgradesRefreshesTheAddressAndRecordsTheLicenceStatus()
        Dim service As Global.lfController.lfController = ControllerHost.NewService()
        ControllerHost.Pass(service)
        Assert.Equal("https://" & Host.AddressPage & ":8443", CStr(Host.Execute("select WebServer from lfEvents.lfSystem")))
        Assert.Equal("/logclarity/graphs/", CStr(Host.Execute("select GraphLocationWeb from lfEvents.lfSystem")))
        Assert.Equal(1L, Host.Execute("select count(*) from pg_indexes where schemaname = 'lfeventsarchive' and indexname = 'lfeventsarchive_lfhashsyslog2_string_ind'"))
        ' No client licence is stored: the status message is empty.
        Assert.Equal("", CStr(Host.Execute("select String from lfEvents.lfConfig where Name = 'CELicenseMessage' and Number = 2")))
    End Sub

    ''' <summary>
    ''' A day later: live rows past DeleteLogs are purged, rows past ArchiveLogs move to lfEventsArchive through
    ''' lfinsertevent/lfinsertlogins, also when a name they refer to is gone, archive rows past DeleteArchiveLogs go.
    ''' A batch of fewer than 101 keeps its newest row for the next run. A syslog message that two purged rows share
    ''' goes with them.
    ''' </summary>
    <Fact>
    Public Sub ArchivePassPurgesMovesAndPurgesTheArchive()
        For Each target As String In {"purge1", "purge2", "purge3"}
            Host.LogRow("lfEvents", 70, target)
        Next
        Host.LogRow("lfEvents", 40, "move1")
        Host.LogRow("lfEvents", 40, "move2")
        ' An agent gone from lfAgent leaves its rows to be archived all the same.
        Host.Execute("update lfEvents.lfLogs set Agent = 0 where Target = (select ID from lfEvents.lfString where String = 'move1')")
        Host.LogRow("lfEvents", 1, "stay1")
        Host.LoginRow("lfEvents", 40, "carol", 8)
        Host.LoginRow("lfEvents", 40, "dave", 8)
        Host.LogRow("lfEventsArchive", 100, "old1")
        Host.LogRow("lfEventsArchive", 100, "old2")
        For Each database As String In {"lfEventsSyslog", "lfEventsArchive"}
            For Each text As String In {"port flap", "port flap", "port up"}
                Host.Execute("select " & database & ".lfinsertsyslog2((getutcdate() - interval '100 days')::timestamp, 4, 2, 'fw1', @p0, 0, md5(@p0 || random()), md5(@p0))", text)
            Next
        Next
        Host.Execute("update lfEvents.lfSystem set DeleteLogs = 60, ArchiveLogs = 30, DeleteArchiveLogs = 90")
        Dim service As Global.lfController.lfController = ControllerHost.NewService()
        For Each name As String In {"dtStepA", "dtStepA2", "dtStepB", "dtStepC", "dtStepD", "dtStep1", "dtStep2", "dtStep3", "dtStep4", "dtStep5", "dtStep6", "dtStep6B", "dtStep7", "dtStep8", "dtStep9"}
            ControllerHost.SetField(service, name, Now.AddMinutes(-1))
        Next
        Try
            ControllerHost.Pass(service)
        Finally
            Host.Execute("update lfEvents.lfSystem set DeleteLogs = 0, ArchiveLogs = 0, DeleteArchiveLogs = 0")
        End Try

        Assert.Equal("move2,stay1", Targets("lfEvents"))
        Assert.Equal("move1,old2,purge3", Targets("lfEventsArchive"))
        Assert.Equal("carol", CStr(Host.Execute("select string_agg(c.String, ',') from lfEventsArchive.lfLogins a join lfEventsArchive.lfString c on c.ID = a.Client")))
        Assert.Equal("dave", CStr(Host.Execute("select string_agg(c.String, ',') from lfEvents.lfLogins a join lfEvents.lfString c on c.ID = a.Client")))
        For Each database As String In {"lfEventsSyslog", "lfEventsArchive"}
            Assert.Equal("port up", CStr(Host.Execute("select string_agg(String, ',') from " & database & ".lfMessageNS where String like 'port %'")))
        Next
        Host.Execute("truncate lfEvents.lfLogs, lfEvents.lfLogins, lfEventsArchive.lfLogs, lfEventsArchive.lfLogins, lfEventsSyslog.lfSyslog, lfEventsArchive.lfSyslog")
    End Sub

    ''' <summary>
    ''' The daily step: lfGenerateStats counts the day's edits and logons per BaseDN, the syslog dashboard alert
    ''' (type 9) stores its counts, the privileged-user alert (type 12) its day and week activity, and each user's two
    ''' charts are exported as PNGs and listed in lfViews. An alert with a Null column is passed over.
    ''' </summary>
    <Fact>
    Public Sub DailyStepWritesStatisticsDashboardChartsAndViews()
        Host.Execute("truncate lfEvents.lfStats")
        Host.LogRow("lfEvents", 0.1, "u1", "user")
        Host.LogRow("lfEvents", 0.1, "u2", "user")
        Host.LogRow("lfEvents", 0.1, "g1", "group")
        Host.LogRow("lfEvents", 3, "u3", "user")
        Host.LoginRow("lfEvents", 0.1, "erin", 8)
        Host.LoginRow("lfEvents", 0.1, "erin", 8)
        Host.LoginRow("lfEvents", 0.1, "frank", 16)
        For Each text As String In {"deny tcp", "deny udp", "permit tcp"}
            Host.Execute("select lfEventsSyslog.lfinsertsyslog2(getutcdate()::timestamp, 4, 2, 'fw1', @p0, 0, md5(@p0 || random()), md5(@p0))", text)
        Next
        Host.AddAlert("No address", 9, "EMail = null")
        Host.AddAlert("Firewall", 9, "Target = 'fw1', ClientDNCE = '4', TargetDNCE = '2'")
        Host.AddAlert("alice", 12, "OwnerID = 1")
        For Each file As String In IO.Directory.GetFiles(Host.GraphFolder)
            IO.File.Delete(file)
        Next

        ControllerHost.Pass(ControllerHost.NewService())

        Assert.Equal("14=2,16=1,26=2,28=1", CStr(Host.Execute("select string_agg(Type || '=' || Count, ',' order by Type) from lfEvents.lfStats where Type < 100 and Count > 0 and DNReference = ''")))
        Assert.Equal("OWNERID=1,3,3,Firewall,fw1,4,2,,", CStr(Host.Execute("select DNReference from lfEvents.lfStats where Type = 109")))
        Assert.StartsWith("3[LCBR]", CStr(Host.Execute("select AlertCategory from lfEvents.lfAlerts where Name = 'alice'")))
        Assert.StartsWith("4[LCBR]", CStr(Host.Execute("select LastRun from lfEvents.lfAlerts where Name = 'alice'")))
        Dim pictures() As String = IO.Directory.GetFiles(Host.GraphFolder, "*.png")
        Assert.Equal(2, pictures.Length)
        For Each picture As String In pictures
            Using image As New Drawing.Bitmap(picture)
                Assert.True(image.Width > 100 AndAlso image.Height > 100)
            End Using
            Assert.Equal(1L, Host.Execute("select count(*) from lfEvents.lfViews where DNReference = '1' and Part2 like @p0", "%src=""/logclarity/graphs/" & IO.Path.GetFileName(picture) & """%"))
        Next
        Host.Execute("truncate lfEvents.lfLogs, lfEvents.lfLogins, lfEvents.lfAlerts, lfEvents.lfStats, lfEventsSyslog.lfSyslog")
    End Sub

    ''' <summary>Reassigned alerts are mailed to their new owner once, with the assigner from the latest note.</summary>
    <Fact>
    Public Sub ReassignedAlertsAreMailedOnce()
        Host.Execute("insert into lfEvents.lfUsers (ID, BaseDN, Control, EMail, Username) values (7, 'DC=example,DC=test', 1, 'gina@example.test', 'gina')")
        Host.Execute("insert into lfEvents.lfMessages (ID, OwnerID, Subject, Message, VKey, EmailSend) values" &
                     " (501, 7, 'Alert Triggered: Disk', 'disk text', 'K501', 1), (502, 7, 'Alert Triggered: Lockout', 'lockout text', 'K502', 1)")
        Host.Execute("insert into lfEvents.lfNotes (MessagesID, Note) values (502, 'Alert assigned to gina by admin')")
        Dim service As Global.lfController.lfController = ControllerHost.NewService()

        ControllerHost.Pass(service)
        ControllerHost.Pass(service)

        Assert.Single(Host.MailsWith("Subject: Alert Assigned: Disk"))
        Dim lockout As String = Assert.Single(Host.MailsWith("Subject: Alert Assigned by admin: Lockout"))
        Assert.Contains("gina@example.test", lockout)
        Assert.Contains("alertdetail.asp?key=K502", lockout)
        Assert.Equal(0L, Host.Execute("select count(*) from lfEvents.lfMessages where EmailSend <> 0"))
        Host.Execute("delete from lfEvents.lfUsers where ID = 7; truncate lfEvents.lfMessages, lfEvents.lfNotes")
    End Sub

    ''' <summary>An agent silent for over 15 minutes raises one system alert, mailed to account 1, until it reports again.</summary>
    <Fact>
    Public Sub SilentAgentRaisesOneAlertAndMail()
        Host.Execute("insert into lfEvents.lfAgent (Agent, FQDN, Type, LastContact) values ('dc9', 'dc9.example.test', 1, localtimestamp - interval '20 minutes')," &
                     " ('dc8', 'dc8.example.test', 1, localtimestamp - interval '1 minute')")
        Dim service As Global.lfController.lfController = ControllerHost.NewService()
        ControllerHost.Pass(service)
        ControllerHost.SetField(service, "dtAgentTrack", Now)
        ControllerHost.Pass(service)

        Dim text As String = CStr(Host.Execute("select Message from lfEvents.lfMessages where Subject = 'Agents Not Responding'"))
        Assert.Contains("Agent: dc9.example.test", text)
        Assert.DoesNotContain("dc8", text)
        Dim mail As String = Assert.Single(Host.MailsWith("Subject: System Alert Triggered: Agents Not Responding"))
        Assert.Contains("admin@example.test", mail)
        Host.Execute("truncate lfEvents.lfAgent, lfEvents.lfMessages")
    End Sub

    ''' <summary>After many grooming steps the logs are shrunk; the log files then hold nothing, so grooming goes on.</summary>
    <Fact>
    Public Sub ShrinkRunsWhenGroomingHasGrown()
        Dim service As Global.lfController.lfController = ControllerHost.NewService()
        ControllerHost.SetField(service, "intShrink", 501)
        ControllerHost.Pass(service)
        Assert.Equal(1S, ControllerHost.GetField(service, "intRunOnce"))
        Assert.Equal(0, CInt(ControllerHost.GetField(service, "intShrink")))
        Assert.Equal(Now.AddDays(1).Date, CDate(ControllerHost.GetField(service, "dtStepA")))
    End Sub

    ''' <summary>
    ''' Each event alert type raises one message with the matching events only, and mails it: directory changes (1),
    ''' logons by IP address (2), file access by event ID (3), SQL tracking in lfEventsSQL (4), event logs by user,
    ''' with its domain column left aside (5), syslog by host (6). All events since the last run count, also past 100;
    ''' an alert with a Null column is passed over.
    ''' </summary>
    <Fact>
    Public Sub EventAlertsRaiseMessagesAndMails()
        Host.AddAlert("No address", 1, "EMail = null")
        Host.AddAlert("Directory watch", 1, "Target = 'watched'")
        Host.AddAlert("Busy directory", 1, "Target = 'busy', LogCount = 101")
        Host.AddAlert("Logon watch", 2, "IPAddress = '10.9.9.9'")
        Host.AddAlert("Event log watch", 5, "Client = 'jack', ClientDomain = 'EXAMPLE'")
        Host.AddAlert("Syslog watch", 6, "Target = 'fw2', ClientDNCE = '4', TargetDNCE = '2'")
        Host.AddAlert("File watch", 3, "EventID = '4663'")
        Host.AddAlert("SQL watch", 4, "Description = 'Login'")
        Host.LogRow("lfEvents", 0.01, "watched")
        For i As Integer = 1 To 101
            Host.LogRow("lfEvents", 0.01, "busy")
        Next
        Host.LogRow("lfEvents", 0.01, "ignored")
        Host.LogRow("lfEvents", 0.01, "share1", eventID:=4663)
        Host.LogRow("lfEventsSQL", 0.01, "dbuser1", eventID:=1001, description:="SQL Tracking Login")
        Host.LogRow("lfEventsSQL", 0.01, "dbuser2", eventID:=1002, description:="SQL Tracking Logout")
        Host.LoginRow("lfEvents", 0.01, "henry", 8, "10.9.9.9")
        Host.LoginRow("lfEvents", 0.01, "ivan", 8, "10.1.1.1")
        For Each user As String In {"jack", "kim"}
            Host.Execute("select lfEvents.lfinserteventlogsns2('Security', 1, 'dc1.example.test', 'Security', 1, 16, 'Logon', 4625, localtimestamp, localtimestamp, @p0, 'ws1', 'bad password for ' || @p0, md5(@p0), md5(@p0))", user)
        Next
        For Each device As String In {"fw2", "fw3"}
            Host.Execute("select lfEventsSyslog.lfinsertsyslog2(getutcdate()::timestamp, 4, 2, @p0, 'link down on ' || @p0, 0, md5(@p0), md5(@p0))", device)
        Next

        ControllerHost.Pass(ControllerHost.NewService())

        For Each alert As String() In {New String() {"Directory watch", "Target: EXAMPLE\watched", "ignored"}, New String() {"Busy directory", "Target: EXAMPLE\busy", "watched"},
                                       New String() {"Logon watch", "henry", "ivan"},
                                       New String() {"Event log watch", "bad password for jack", "kim"}, New String() {"Syslog watch", "link down on fw2", "fw3"},
                                       New String() {"File watch", "share1", "watched"}, New String() {"SQL watch", "Description: SQL Tracking Login", "Logout"}}
            Dim text As String = CStr(Host.Execute("select Message from lfEvents.lfMessages where Subject = @p0", "Alert Triggered: " & alert(0)))
            Assert.True(text IsNot Nothing, alert(0))
            Assert.Contains(alert(1), text)
            Assert.DoesNotContain(alert(2), text)
            Assert.Contains("sec@example.test", Assert.Single(Host.MailsWith("Subject: Alert Triggered: " & alert(0))))
        Next
        Host.Execute("truncate lfEvents.lfLogs, lfEvents.lfLogins, lfEvents.lfEventLogsNS, lfEvents.lfAlerts, lfEvents.lfMessages, lfEventsSyslog.lfSyslog, lfEventsSQL.lfLogs")
    End Sub

    ''' <summary>
    ''' Due reports run: a standard one is stored for download (lfConfig, Number 10) and its link mailed; an advanced
    ''' one, with no MaxResults, mails the rows of its query since the last run, without the Hidden columns. Both are
    ''' moved to their next run.
    ''' </summary>
    <Fact>
    Public Sub DueReportsAreStoredOrMailedAndRescheduled()
        Host.LogRow("lfEvents", 1, "recent1")
        Host.LogRow("lfEvents", 3, "old1")
        Dim query As Object = Host.Execute("insert into lfEvents.lfMessage (String) values ('[MaxResults][MaxResults][ReportSecurity]select t.[String] as Target, a.[ID] as HiddenID" &
                                           " from lfLogs a inner join lfString t on a.[Target] = t.[ID] where a.[EventID] = 5136 order by a.[ID][ReportSecurity][ReportLogins][ReportLogins]" &
                                           "[ReportSQL][ReportSQL][ReportAS][ReportAS][ReportSyslog][ReportSyslog]') returning ID")
        Host.Execute("insert into lfEvents.lfReports (Name, Period, BaseDN, EMail, ActivityBy, ActivityTo, IndirectActivity, Logins, OwnerID, NextRun, LastRun, Enabled) values" &
                     " ('Weekly changes', 1, 'DC=example,DC=test', 'boss@example.test', 1, 0, 0, 0, 1, localtimestamp - interval '1 minute', localtimestamp - interval '2 days', 1)," &
                     " ('Edits', 1, '[Advanced]' || @p0, 'boss@example.test', 7, 0, 0, 0, 1, localtimestamp - interval '1 minute', localtimestamp - interval '2 days', 1)", CInt(query))

        ControllerHost.Pass(ControllerHost.NewService())

        Dim stored As String = CStr(Host.Execute("select Name || ' ' || String from lfEvents.lfConfig where Number = 10"))
        Assert.Contains("[Name]Weekly changes[Name][BaseDN]DC=example,DC=test[BaseDN][ActivityBy]1[ActivityBy]", stored)
        Dim notice As String = Assert.Single(Host.MailsWith("Subject: LogClarity Report Notification: Weekly changes"))
        Assert.Contains("getreport.asp?id=" & stored.Split(" "c)(0), notice)
        Dim report As String = Assert.Single(Host.MailsWith("Subject: LogClarity Report: Edits"))
        Assert.Contains("Target: recent1", report)
        Assert.DoesNotContain("old1", report)
        Assert.DoesNotContain("HiddenID", report)
        Assert.Equal(0L, Host.Execute("select count(*) from lfEvents.lfReports where NextRun < localtimestamp"))
        Host.Execute("truncate lfEvents.lfLogs, lfEvents.lfReports, lfEvents.lfMessage")
    End Sub

    ''' <summary>
    ''' When the watch is due, an account that logs on more often than SAWThreshold within SAWInterval hours is put in
    ''' quarantine: added to its filter and quarantine lists, posted as a quarantine message, and reported to account 1.
    ''' </summary>
    <Fact>
    Public Sub ServiceAccountWatchQuarantinesBusyAccounts()
        Host.Execute("insert into lfEvents.lfConfig (Name, String, Number) values ('SAWThreshold', '2', 2)")
        For i As Integer = 1 To 3
            Host.LoginRow("lfEvents", 0.01, "svc_backup", 8, "10.0.0." & i)
        Next
        Host.LoginRow("lfEvents", 0.01, "lena", 8)
        Dim service As Global.lfController.lfController = ControllerHost.NewService()
        ControllerHost.Pass(service)
        ControllerHost.SetField(service, "dtNextServiceAccounts", Now.AddMinutes(-1))
        ControllerHost.Pass(service)

        Assert.Equal("svc_backup", CStr(Host.Execute("select ClientLoginFilter from lfEvents.lfFilter where Type = 'Agent'")))
        Assert.Equal("svc_backup", CStr(Host.Execute("select ClientLoginFilter from lfEvents.lfFilter where Type = 'AgentQ'")))
        Assert.Equal("Generated 3 logs in the last 6 hour(s).", CStr(Host.Execute("select Message from lfEvents.lfMessages where Subject = 'Client: svc_backup' and AlertCategory = 'Logins Quarantine' and Acknowledged = 10")))
        Assert.Equal(0L, Host.Execute("select count(*) from lfEvents.lfMessages where Subject like '%lena%'"))
        Dim report As String = Assert.Single(Host.MailsWith("Subject: New Quarantine Report"))
        Assert.Contains("admin@example.test", report)
        Assert.Contains("item=Logins%3aClient%3asvc_backup", report)
        Host.Execute("truncate lfEvents.lfLogins, lfEvents.lfMessages, lfEvents.lfFilter; delete from lfEvents.lfConfig where Name = 'SAWThreshold'")
    End Sub

    ''' <summary>
    ''' Started as its users start it, the service stops in its constructor: the two chart controls it builds find no
    ''' licence, hold no chart, and the designer code fails on them.
    ''' </summary>
    <Fact>
    Public Sub ServiceDoesNotStartWithoutAChartLicence()
        Dim bin As String = AppDomain.CurrentDomain.BaseDirectory
        Dim start As New Diagnostics.ProcessStartInfo("mono-service", "--debug -l:" & IO.Path.Combine(Host.Root, "lfController.lock") & " -d:" & bin & " lfController.exe") With {.UseShellExecute = False, .RedirectStandardOutput = True}
        start.EnvironmentVariables("MONO_ENV_OPTIONS") = "--trace=E:System.ComponentModel.LicenseException"
        Using service As Diagnostics.Process = Diagnostics.Process.Start(start)
            Dim trace As String = service.StandardOutput.ReadToEnd()
            Assert.True(service.WaitForExit(60000), "service still running")
            Assert.Equal(1, service.ExitCode)
            Assert.Contains("LicenseException: No licence for VBChartWin is installed", trace)
        End Using
    End Sub

    Private Function Targets(ByVal database As String) As String
        Return CStr(Host.Execute("select string_agg(t.String, ',' order by t.String) from " & database & ".lfLogs a join " & database & ".lfString t on t.ID = a.Target"))
    End Function
End Class
