Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports System.Runtime.Serialization
Imports System.Threading
Imports Microsoft.Win32
Imports Npgsql
Imports SolvoTro.IxsaVex.Charting

<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' What the controller runs against, all on this machine: a fresh PostgreSQL database (lfcontroller_tests)
''' holding lfEvents, lfEventsArchive, lfEventsSQL and lfEventsSyslog, made through the SQL Server stand-in's
''' CREATE DATABASE; a registry of its own (MONO_REGISTRY_PATH) with the connection tokens and the address
''' page; an SMTP sink and an HTTP page on 127.0.0.1; a folder for the charts. Needs the server and roles
''' that stubs/ADODB/pg-setup.sh makes.
''' </summary>
Public Class ControllerHost
    Implements IDisposable

    Public Const Server As String = "127.0.0.1"
    Public ReadOnly Root As String = Path.Combine(Path.GetTempPath(), "lfController.Tests." & Guid.NewGuid().ToString("N"))
    Public ReadOnly GraphFolder As String = Path.Combine(Root, "graphs") & Path.DirectorySeparatorChar
    Public ReadOnly Mails As New List(Of String)
    Public ReadOnly AddressPage As String = "lfc.example.test"
    Private ReadOnly smtp As New TcpListener(IPAddress.Loopback, 0)
    Private ReadOnly web As New HttpListener()

    Public Sub New()
        Directory.CreateDirectory(GraphFolder)
        Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", Path.Combine(Root, "registry"))
        Environment.SetEnvironmentVariable("ADODB_PGDATABASE", "lfcontroller_tests")
        Using admin As New NpgsqlConnection("Host=" & Server & ";Username=sa;Password=" & If(Environment.GetEnvironmentVariable("SA_PASSWORD"), "sa") & ";Database=postgres;Pooling=false")
            admin.Open()
            For Each statement As String In {"DROP DATABASE IF EXISTS lfcontroller_tests WITH (FORCE)", "CREATE DATABASE lfcontroller_tests OWNER lfsa"}
                Using cmd As New NpgsqlCommand(statement, admin)
                    cmd.ExecuteNonQuery()
                End Using
            Next
        End Using
        Dim conn As Object = CreateObject("ADODB.Connection")
        conn.Open(Dsn("master"))
        For Each database As String In {"master", "lfEvents", "lfEventsArchive", "lfEventsSQL", "lfEventsSyslog"}
            CreateObject("ADODB.Recordset").Open("CREATE DATABASE " & database, conn)
        Next
        conn.Close()

        smtp.Start()
        Dim sink As New Thread(AddressOf ServeSmtp) With {.IsBackground = True}
        sink.Start()
        Dim port As Integer = FreePort()
        web.Prefixes.Add("http://" & Server & ":" & port & "/")
        web.Start()
        web.BeginGetContext(AddressOf ServePage, Nothing)

        Dim key As RegistryKey = Registry.LocalMachine.CreateSubKey("SOFTWARE\CalriVel")
        Dim service As Global.lfController.lfController = NewService()
        Dim names() As String = {"CToken1", "CToken2", "CToken3", "CToken4", "CToken5", "CToken6", "CToken7", "CToken8", "CToken9", "CToken0"}
        For connection As Integer = 1 To 2
            Dim parts() As String = Dsn(If(connection = 1, "lfEvents", "lfEventsArchive")).Split(";"c)
            For i As Integer = 0 To 4
                Dim cipher As String = CStr(Invoke(service, "EnDeCrypt", parts(i), "whmdify"))
                key.SetValue(names((connection - 1) * 5 + i), Convert.ToBase64String(cipher.Select(Function(c) CByte(Asc(c))).ToArray()))
            Next
        Next
        key.Close()
        key = Registry.LocalMachine.CreateSubKey("SOFTWARE\Log Fidelity")
        key.SetValue("Ping", "http://" & Server & ":" & port & "/ip")
        key.SetValue("Https", "https://")
        key.SetValue("Port", "8443")
        key.Close()

        Execute("insert into lfEvents.lfSystem (WebServer, LogClarityLocation, GraphLocation, GraphLocationWeb, Server, EMail, Username, Password, SMTPPort, UseSSL, DeleteLogs, DeleteArchiveLogs, ArchiveLogs)" &
                " values ('lf.example.test', '/logclarity4.0/', @p0, '/logclarity4.0/graphs/', @p1, 'controller@example.test', '', '', @p2, 0, 0, 0, 0)",
                GraphFolder, Server, CType(smtp.LocalEndpoint, IPEndPoint).Port)
        Execute("insert into lfEvents.lfUsers (ID, BaseDN, Control, TimeZone, EMail, Username) values (1, '', 0, 0, 'admin@example.test', 'admin')")
    End Sub

    Private Shared Function FreePort() As Integer
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        FreePort = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
    End Function

    ''' <summary>The connection string the installer would store for this machine.</summary>
    Public Shared Function Dsn(ByVal database As String) As String
        Dim password As String
        Using md5 As System.Security.Cryptography.MD5 = System.Security.Cryptography.MD5.Create()
            password = Convert.ToBase64String(md5.ComputeHash(Text.Encoding.ASCII.GetBytes(Server)))
        End Using
        Return "DRIVER={SQL Server};SERVER=" & Server & ";UID=lfsa;PWD=" & password & ";DATABASE=" & database
    End Function

    ''' <summary>
    ''' The service as its constructor would leave it, begun behind the chart licence check: the fields and
    ''' timer it sets, and the two chart controls holding the Chart that a licensed control would hold.
    ''' </summary>
    Public Shared Function NewService() As Global.lfController.lfController
        Dim service As Global.lfController.lfController = CType(FormatterServices.GetUninitializedObject(GetType(Global.lfController.lfController)), Global.lfController.lfController)
        Dim tomorrow As Date = Now.AddDays(1).Date
        For Each field As FieldInfo In GetType(Global.lfController.lfController).GetFields(BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.DeclaredOnly)
            If field.FieldType Is GetType(Date) Then field.SetValue(service, If(field.Name.StartsWith("dtStep"), tomorrow, Now))
        Next
        SetField(service, "dtNextServiceAccounts", Nothing)
        SetField(service, "strBadAgents", ",")
        SetField(service, "int41", 1S)
        SetField(service, "tmrMain", New Timers.Timer())
        ' As InitializeComponent lays them out: 390 x 260, 3D bars and lines.
        For Each name As String In {"_VbChartWin1", "_VbChartWin3"}
            Dim control As New VBChartWin() With {.Size = New Drawing.Size(390, 260)}
            Dim chart As New Chart() With {.Size = control.Size, .ChartType = If(name = "_VbChartWin1", ChartType.Bar3D, ChartType.Line)}
            GetType(VBChartWin).GetField("theChart", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(control, chart)
            SetField(service, name, control)
        Next
        Return service
    End Function

    Public Shared Sub SetField(ByVal target As Object, ByVal name As String, ByVal value As Object)
        GetType(Global.lfController.lfController).GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(target, value)
    End Sub

    Public Shared Function GetField(ByVal target As Object, ByVal name As String) As Object
        Return GetType(Global.lfController.lfController).GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(target)
    End Function

    Public Shared Function Invoke(ByVal target As Object, ByVal name As String, ByVal ParamArray args() As Object) As Object
        Return GetType(Global.lfController.lfController).GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).Invoke(target, args)
    End Function

    ''' <summary>One timer pass.</summary>
    Public Shared Sub Pass(ByVal service As Global.lfController.lfController)
        Invoke(service, "tmrMain_Elapsed", Nothing, Nothing)
        CType(GetField(service, "tmrMain"), Timers.Timer).Stop()
    End Sub

    Public Function Execute(ByVal sql As String, ByVal ParamArray values() As Object) As Object
        Using conn As New NpgsqlConnection("Host=" & Server & ";Username=lfsa;Password=" & Dsn("").Split(";"c)(3).Substring(4) & ";Database=lfcontroller_tests")
            conn.Open()
            Using cmd As New NpgsqlCommand(sql, conn)
                For i As Integer = 0 To values.Length - 1
                    cmd.Parameters.AddWithValue("p" & i, values(i))
                Next
                Return cmd.ExecuteScalar()
            End Using
        End Using
    End Function

    ''' <summary>A directory-change row in lfLogs of a database, as old as given, through its lfinsertevent.</summary>
    Public Sub LogRow(ByVal database As String, ByVal daysOld As Double, ByVal target As String, Optional ByVal objectClass As String = "user", Optional ByVal targetDN As String = "CN=x,OU=Staff,DC=example,DC=test",
                      Optional ByVal eventID As Integer = 5136, Optional ByVal description As String = "Object modified")
        Execute("select " & database & ".lfinsertevent('S-1-5-21', getutcdate(), 0, 7, 8, @p4, getutcdate() - make_interval(secs => @p0 * 86400), 'dc1.example.test', @p5," &
                " 'alice', 'EXAMPLE', '{A}', 'CN=alice,OU=Staff,DC=example,DC=test', @p1, 'EXAMPLE', '{B}', @p2, @p3, @p2, 'description', 'x', '{C}', 'CN=x')",
                daysOld, target, targetDN, objectClass, eventID, description)
    End Sub

    ''' <summary>A logon row in lfLogins of a database (SorF 8 succeeded, else failed), through its lfinsertlogins.</summary>
    Public Sub LoginRow(ByVal database As String, ByVal daysOld As Double, ByVal client As String, ByVal sorf As Integer, Optional ByVal ipAddress As String = "10.0.0.5")
        Execute("select " & database & ".lfinsertlogins('', '', '', '0x3e7', '{A}', 'CN=' || @p1 || ',OU=Staff,DC=example,DC=test', '{W}', 'CN=ws1,DC=example,DC=test'," &
                " getutcdate(), 0, 9, @p2, 4624, getutcdate() - make_interval(secs => @p0 * 86400), 'dc1.example.test', 'Interactive', @p1, 'EXAMPLE', @p3, 'ws1', 'EXAMPLE')",
                daysOld, client, sorf, ipAddress)
    End Sub

    ''' <summary>An enabled alert of account 1, due now, mailing sec@example.test; assignments set its filter columns.</summary>
    Public Sub AddAlert(ByVal name As String, ByVal type As Integer, ByVal assignments As String)
        Dim id As Object = Execute("insert into lfEvents.lfAlerts (Name, Type, Enabled, Suppression, EMail, LastProcessed, OwnerID, Severity, AlertCategory, Color, LogCount, Command, NextRun," &
                                   " SorF, EventID, Agent, Description, Client, ClientDomain, ClientGUID, ClientDN, Target, TargetDomain, TargetGUID, TargetDN, TargetObjectType, Attribute," &
                                   " Param, ParamGUID, ParamDN, IPAddress, ClientDNCE, TargetDNCE) values (@p0, @p1, 1, 15, 'sec@example.test', 0, 1, 2, 'Security', '#FF0000', 1, ''," &
                                   " getdate() - interval '1 minute', '0', '0', '0', '', '', '', '', '', '', '', '', '', '0', '0', '', '', '', '', '', '') returning ID", name, type)
        Execute("update lfEvents.lfAlerts set " & assignments & " where ID = @p0", id)
    End Sub

    ''' <summary>Mails received whose text holds this part.</summary>
    Public Function MailsWith(ByVal part As String) As List(Of String)
        SyncLock Mails
            Return Mails.Where(Function(m) m.Contains(part)).ToList()
        End SyncLock
    End Function

    Private Sub ServeSmtp()
        Try
            While True
                Using client As TcpClient = smtp.AcceptTcpClient(), stream As NetworkStream = client.GetStream()
                    Dim reader As New StreamReader(stream, Text.Encoding.ASCII)
                    Dim writer As New StreamWriter(stream, Text.Encoding.ASCII) With {.AutoFlush = True, .NewLine = vbCrLf}
                    writer.WriteLine("220 sink")
                    Dim envelope As New Text.StringBuilder()
                    Dim line As String = reader.ReadLine()
                    While line IsNot Nothing
                        Dim verb As String = line.Split(" "c)(0).ToUpperInvariant()
                        If verb = "DATA" Then
                            writer.WriteLine("354 go on")
                            line = reader.ReadLine()
                            While line IsNot Nothing AndAlso line <> "."
                                envelope.AppendLine(line)
                                line = reader.ReadLine()
                            End While
                            SyncLock Mails
                                Mails.Add(envelope.ToString())
                            End SyncLock
                            envelope.Clear()
                            writer.WriteLine("250 queued")
                        ElseIf verb = "QUIT" Then
                            writer.WriteLine("221 bye")
                            Exit While
                        Else
                            If verb = "RCPT" Then envelope.AppendLine(line)
                            writer.WriteLine("250 ok")
                        End If
                        line = reader.ReadLine()
                    End While
                End Using
            End While
        Catch ex As Exception
            ' the listener was stopped
        End Try
    End Sub

    Private Sub ServePage(ByVal result As IAsyncResult)
        Try
            Dim context As HttpListenerContext = web.EndGetContext(result)
            web.BeginGetContext(AddressOf ServePage, Nothing)
            Dim body() As Byte = Text.Encoding.ASCII.GetBytes(AddressPage)
            context.Response.OutputStream.Write(body, 0, body.Length)
            context.Response.Close()
        Catch ex As Exception
            ' the listener was stopped
        End Try
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        smtp.Stop()
        web.Close()
        If Directory.Exists(Root) Then Directory.Delete(Root, True)
    End Sub
End Class
