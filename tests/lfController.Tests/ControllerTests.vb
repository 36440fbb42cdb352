Imports Xunit

Public Class ControllerTests
    Implements IClassFixture(Of ControllerHost)

    Private ReadOnly Host As ControllerHost

    Public Sub New(ByVal host As ControllerHost)
        Me.Host = host
    End Sub

    <Fact>
    Public Sub FirstPassUpgradesAndRefreshesTheAddress()
        Dim service As Global.lfController.lfController = ControllerHost.NewService()
        ControllerHost.Pass(service)
        Assert.Equal("https://" & Host.AddressPage & ":8443", CStr(Host.Execute("select WebServer from lfEvents.lfSystem")))
        Assert.Equal("/logclarity/graphs/", CStr(Host.Execute("select GraphLocationWeb from lfEvents.lfSystem")))
    End Sub

    ''' <summary>
    ''' A day later: live rows past DeleteLogs are purged, rows past ArchiveLogs move to lfEventsArchive through
    ''' lfinsertevent/lfinsertlogins, archive rows past DeleteArchiveLogs go. A batch of fewer than 101 keeps its
    ''' newest row for the next run.
    ''' </summary>
    <Fact>
    Public Sub ArchivePassPurgesMovesAndPurgesTheArchive()
        For Each target As String In {"purge1", "purge2", "purge3"}
            Host.LogRow("lfEvents", 70, target)
        Next
        Host.LogRow("lfEvents", 40, "move1")
        Host.LogRow("lfEvents", 40, "move2")
        Host.LogRow("lfEvents", 1, "stay1")
        Host.LoginRow("lfEvents", 40, "carol", 8)
        Host.LoginRow("lfEvents", 40, "dave", 8)
        Host.LogRow("lfEventsArchive", 100, "old1")
        Host.LogRow("lfEventsArchive", 100, "old2")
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
        Host.Execute("truncate lfEvents.lfLogs, lfEvents.lfLogins, lfEventsArchive.lfLogs, lfEventsArchive.lfLogins")
    End Sub

    Private Function Targets(ByVal database As String) As String
        Return CStr(Host.Execute("select string_agg(t.String, ',' order by t.String) from " & database & ".lfLogs a join " & database & ".lfString t on t.ID = a.Target"))
    End Function
End Class
