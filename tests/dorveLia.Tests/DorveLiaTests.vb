Imports System.Collections
Imports System.Configuration.Install
Imports System.Diagnostics
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports Microsoft.Win32
Imports Xunit

''' <summary>
''' As a class fixture, one ServiceDatabase and its registry are shared by every test here. Rows and
''' settings one test writes stay visible to the later ones unless it removes them.
''' </summary>
Public Class DorveLiaTests
    Implements IClassFixture(Of ServiceDatabase)

    Private ReadOnly Db As ServiceDatabase

    Public Sub New(ByVal db As ServiceDatabase)
        Me.Db = db
    End Sub

    ''' <summary>
    ''' Used to send SIGTERM (15), which lets the service stop cleanly. Process.Kill would end it
    ''' without that.
    ''' </summary>
    <Runtime.InteropServices.DllImport("libc")>
    Private Shared Function kill(ByVal pid As Integer, ByVal signal As Integer) As Integer
    End Function

    ''' <summary>
    ''' Binding to port 0 lets the system pick a free port. The probe is closed at once so the
    ''' service can bind there, though another process could take the port in between.
    ''' </summary>
    Private Shared Function FreePort() As Integer
        Dim probe As New UdpClient(0)
        FreePort = CType(probe.Client.LocalEndPoint, IPEndPoint).Port
        probe.Close()
    End Function

    <Fact>
    Public Sub SetupPassRegistersTheAgentStoresTheTokenUpgradesAndListens()
        ' An agent already registered as type 1 keeps its type; the archive gets a row of its own.
        Db.Scalar("insert into lfEvents.lfAgent (Agent, FQDN, Type) values (@p0, @p0, 1)", Environment.MachineName)
        Dim port As Integer = FreePort()
        Db.WriteSettings(port)
        Dim service As New Global.dorveLia.dorveLia()

        ' Calling the timer handler directly runs one setup pass at once, without waiting for the
        ' timer. Sender and event args are not needed, so both are Nothing.
        ServiceDatabase.Invoke(service, "tmrMain_Elapsed", Nothing, Nothing)
        Try
            Assert.Equal(1, CInt(Db.Scalar("select Type from lfEvents.lfAgent where FQDN = @p0", Environment.MachineName)))
            Assert.Equal(3, CInt(Db.Scalar("select Type from lfEventsArchive.lfAgent where FQDN = @p0", Environment.MachineName)))
            Assert.NotEmpty(CStr(Registry.LocalMachine.OpenSubKey("SOFTWARE\CalriVel").GetValue("Token")))
            ' Update4dot5 made the archive's hash indexes.
            Assert.Equal(1L, Db.Scalar("select count(*) from pg_indexes where schemaname = 'lfeventsarchive' and indexname = 'lfeventsarchive_lfhashsyslog2_string_ind'"))
            Assert.Equal(port, SharedField(service, "UDP_Listener_Port"))
            Assert.True(DirectCast(SharedField(service, "thdUdp"), Thread).IsAlive)
        Finally
            ' OnStop is in Finally so the listener and its port are released even when an
            ' assertion fails.
            ServiceDatabase.Invoke(service, "OnStop")
        End Try
        ' The thread must end within 5 s of OnStop, showing the stop really ends the listener
        ' loop.
        Assert.True(DirectCast(SharedField(service, "thdUdp"), Thread).Join(5000), "listener still running")
    End Sub

    <Fact>
    Public Sub APortInUseIsTriedAgainOnTheNextPass()
        Dim port As Integer = FreePort()
        Db.WriteSettings(port)
        Dim service As New Global.dorveLia.dorveLia()
        ' Mono's sockets share a port through SO_REUSEADDR, so the holder binds without it.
        Dim holder As New UdpClient()
        holder.Client.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, False)
        holder.Client.Bind(New IPEndPoint(IPAddress.Any, port))
        ServiceDatabase.Invoke(service, "tmrMain_Elapsed", Nothing, Nothing)
        holder.Close()
        ServiceDatabase.Invoke(service, "tmrMain_Elapsed", Nothing, Nothing)
        Try
            Assert.Equal(port, CType(DirectCast(SharedField(service, "UDP_Listener"), UdpClient).Client.LocalEndPoint, IPEndPoint).Port)
        Finally
            ServiceDatabase.Invoke(service, "OnStop")
        End Try
    End Sub

    Private Shared Function SharedField(ByVal service As Object, ByVal name As String) As Object
        ' These are Shared fields, so values left by an earlier test stay until a later service
        ' overwrites them.
        Return service.GetType().GetField(name, Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic).GetValue(Nothing)
    End Function

    <Fact>
    Public Sub PortIs514WhenSyslogPortIsAbsent()
        ' Nothing makes WriteSettings delete SyslogPort, so GetPort falls back to 514.
        Db.WriteSettings(Nothing)
        Assert.Equal(514, CInt(ServiceDatabase.Invoke(New Global.dorveLia.dorveLia(), "GetPort")))
    End Sub

    <Fact>
    Public Sub PRIProcessStoresHeaderlessTextAsUnspecifiedAndAsksTargetFilterAfterClientFilter()
        ' PRI 34 is facility 4, priority 2 (4 × 8 + 2), matching the filter's type path for host
        ' fw9.
        Db.Scalar("insert into lfEvents.lfFilter (ID, Type, ClientFilter, TargetFilter) values (201, @p0, 'debug', 'alarm')", "Syslog\fw9\4\2")
        Dim service As Global.dorveLia.dorveLia = ServiceWithConnections()

        ' The first datagram has no header, so it lands in lfEventsSyslog under host Unspecified.
        ServiceDatabase.Invoke(service, "PRIProcess", "<34>no header here")
        ' This one matches TargetFilter "alarm" and so goes to the archive.
        ServiceDatabase.Invoke(service, "PRIProcess", "<34>Dec 15 01:02:03 fw9 fire alarm")
        ' This one contains both "debug" and "alarm". Finding it nowhere shows that ClientFilter
        ' is checked first and drops it.
        ServiceDatabase.Invoke(service, "PRIProcess", "<34>Dec 15 01:02:04 fw9 debug alarm")

        Assert.Equal(1L, Db.SyslogRows("lfEventsSyslog", "Unspecified", 4, 2, "no header here"))
        Assert.Equal(1L, Db.SyslogRows("lfEventsArchive", "fw9", 4, 2, "fire alarm"))
        Assert.Equal(0L, Db.Scalar("select count(*) from lfEventsArchive.lfMessageNS where String = 'debug alarm'"))
    End Sub

    ''' <summary>A service that begins behind the setup pass, with both connection strings set.</summary>
    Private Shared Function ServiceWithConnections() As Global.dorveLia.dorveLia
        Dim service As New Global.dorveLia.dorveLia()
        For Each name As String In {"DSN", "DSN5"}
            ' DSN holds the lfEvents connection and DSN5 the archive. Setting them by reflection
            ' stands in for the setup pass that would otherwise read them from the registry.
            service.GetType().GetField(name, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).SetValue(service, ServiceDatabase.Dsn(If(name = "DSN", "lfEvents", "lfEventsArchive")))
        Next
        Return service
    End Function

    <Fact>
    Public Sub UpdateLicenseAlertsOnceWhenUnlicensedWithMoreThanTenHosts()
        Dim service As Global.dorveLia.dorveLia = ServiceWithConnections()
        ' Truncating first makes exactly eleven hosts count, whatever earlier tests stored.
        Db.Scalar("truncate lfEventsSyslog.lfSyslog, lfEventsSyslog.lfString")
        Db.Scalar("insert into lfEventsSyslog.lfString (String) select 'host' || g from generate_series(1, 11) g")
        ' One lfSyslog row per host string, in ID order, so host11 is the eleventh host.
        Db.Scalar("insert into lfEventsSyslog.lfSyslog (Host) select ID from lfEventsSyslog.lfString order by ID")
        Db.Scalar("insert into lfEvents.lfUsers (Username) values ('syslog')")
        Try
            service.UpdateLicense()
            ' The second call checks that the alert is not sent again.
            service.UpdateLicense()

            ' One alert, to user 1 and to the 'syslog' user, naming the eleventh host as refused.
            Assert.Equal(2L, Db.Scalar("select count(*) from lfEvents.lfMessages where Subject = 'LogClarity Syslog Server License Limit Exceeded'"))
            ' Both recipients share one VKey, so the two rows come from a single alert.
            Assert.Equal(1L, Db.Scalar("select count(distinct VKey) from lfEvents.lfMessages where OwnerID in (1, (select ID from lfEvents.lfUsers where Username = 'syslog'))"))
            Dim text As String = CStr(Db.Scalar("select Message from lfEvents.lfMessages where OwnerID = 1"))
            ' IndexOf + 6 cuts the text just after "host11", so whatever follows it is ignored.
            ' host10 is the last host accepted, within the limit of ten.
            Assert.EndsWith("host10" & vbCrLf & vbCrLf & "LogClarity will not collect logs from:" & vbCrLf & "host11", text.Substring(0, text.IndexOf("host11") + 6))
        Finally
            Db.Scalar("truncate lfEventsSyslog.lfSyslog, lfEventsSyslog.lfString, lfEvents.lfMessages, lfEvents.lfUsers")
        End Try
    End Sub

    <Fact>
    Public Sub InstallerWritesTheServiceSettings()
        Dim installer As New Global.dorveLia.ProjectInstaller()
        ' EDITA1 and EDITA2 stand for the server and syslog port entered in the installer.
        ' InstPath gives the executable's path.
        installer.Context = New InstallContext(Nothing, {"InstPath=/opt/dorveLia/dorveLia.exe", "EDITA1=sql.example.test", "EDITA2=5514"})
        Dim state As New Hashtable()
        installer.Install(state)
        Try
            installer.Commit(state)
        Catch ex As NotImplementedException
            ' Mono's ServiceController cannot start a service; the settings are written before.
        End Try

        Dim key As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\CalriVel")
        ' Comparing with the Integer 5514 only passes if the port was stored as a number, not as
        ' text.
        Assert.Equal(5514, key.GetValue("SyslogPort"))
        Dim tokens = {"Token1", "Token2", "Token3", "Token4", "Token5", "Token6", "Token7", "Token8", "Token9", "Token0"}.Select(Function(name) CStr(key.GetValue(name))).ToArray()
        ' The pattern has no "=", so a padded base64 value would fail it.
        Assert.All(tokens, Sub(token) Assert.Matches("^[A-Za-z0-9+/]+$", token))
        ' The two connections differ only in the database name.
        Assert.NotEqual(tokens(4), tokens(9))
    End Sub

    ''' <summary>
    ''' The service as mono-service starts it: the first pass comes 30 s after OnStart, then datagrams are
    ''' stored, routed to the archive by a TargetFilter term, or dropped by a ClientFilter term; SIGTERM ends it.
    ''' </summary>
    <Fact>
    Public Sub ServiceStoresRoutesAndDropsSyslogAndStopsOnRequest()
        ' Filter 101 sends gate1 lines containing "secret" to the archive. Filter 102 drops noisy1
        ' lines containing "debug".
        Db.Scalar("insert into lfEvents.lfFilter (ID, Type, ClientFilter, TargetFilter) values (101, @p0, '', 'secret'), (102, @p1, 'debug', '')", "Syslog\gate1\16\6", "Syslog\noisy1\16\6")
        Dim port As Integer = FreePort()
        Db.WriteSettings(port)
        Dim bin As String = AppDomain.CurrentDomain.BaseDirectory
        ' The lock file is kept in the fixture's temporary directory, which Dispose deletes. -d
        ' makes the test output directory the service's working directory.
        Dim start As New ProcessStartInfo("mono-service", "--debug -l:" & Path.Combine(Db.RegistryPath, "dorveLia.lock") & " -d:" & bin & " dorveLia.exe") With {.UseShellExecute = False}
        Dim service As Process = Process.Start(start)
        Dim sender As New UdpClient()
        Dim send = Sub(datagram As String)
                       Dim bytes() As Byte = Text.Encoding.ASCII.GetBytes(datagram)
                       sender.Send(bytes, bytes.Length, "127.0.0.1", port)
                   End Sub
        Try
            ' One 90-second deadline covers both waits, leaving room for the first pass, which
            ' comes 30 s after start.
            Dim deadline As Date = Now.AddSeconds(90)
            ' UDP datagrams sent before the listener binds are lost, so this one is resent each
            ' second until a row shows up. The extra copies do not matter, since only zero is
            ' tested.
            While Db.SyslogRows("lfEventsSyslog", "web1", 16, 6, "hello world") = 0
                Assert.True(Now < deadline, "no row stored")
                send("<134>Dec 15 01:02:03 web1 hello world")
                Thread.Sleep(1000)
            End While
            ' PRI 134 is facility 16, priority 6 (16 × 8 + 6).
            send("<134>Dec 15 01:02:04 noisy1 a debug line")
            send("<134>Dec 15 01:02:05 gate1 the secret word")
            ' PRI 11 is facility 1, priority 3. The checks after the wait assume the two earlier
            ' datagrams were handled by the time this one is stored.
            send("<11>Dec 15 01:02:06 web1 last")
            While Db.SyslogRows("lfEventsSyslog", "web1", 1, 3, "last") = 0
                Assert.True(Now < deadline, "last row not stored")
                Thread.Sleep(200)
            End While
            Assert.Equal(1L, Db.SyslogRows("lfEventsArchive", "gate1", 16, 6, "the secret word"))
            ' gate1 was routed to the archive and noisy1 was dropped, so neither host name reached
            ' lfEventsSyslog.
            Assert.Equal(0L, Db.Scalar("select count(*) from lfEventsSyslog.lfString where String in ('gate1', 'noisy1')"))
            Assert.Equal(0L, Db.Scalar("select count(*) from lfEventsArchive.lfString where String = 'noisy1'"))

            kill(service.Id, 15) ' SIGTERM, as "kill `cat <lock file>`" ends a mono-service
            Assert.True(service.WaitForExit(20000), "service did not stop")
        Finally
            ' Kill only as a fallback, so no service process outlives a failed test.
            If Not service.HasExited Then service.Kill()
            sender.Close()
        End Try
    End Sub
End Class
