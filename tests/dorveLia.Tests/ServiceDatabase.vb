Imports System.IO
Imports System.Reflection
Imports Microsoft.Win32
Imports Npgsql

''' <summary>
''' A fresh PostgreSQL database (dorvelia_tests) holding lfEvents, lfEventsArchive and lfEventsSyslog, made
''' through the SQL Server stand-in's CREATE DATABASE, and a registry of its own (MONO_REGISTRY_PATH) for
''' the service's settings. Needs the server and roles that stubs/ADODB/pg-setup.sh makes.
''' </summary>
Public Class ServiceDatabase
    Implements IDisposable

    Public Const Server As String = "127.0.0.1"
    Public ReadOnly RegistryPath As String = Path.Combine(Path.GetTempPath(), "dorveLia.Tests." & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", RegistryPath)
        Environment.SetEnvironmentVariable("ADODB_PGDATABASE", "dorvelia_tests")
        Using admin As New NpgsqlConnection("Host=" & Server & ";Username=sa;Password=" & If(Environment.GetEnvironmentVariable("SA_PASSWORD"), "sa") & ";Database=postgres;Pooling=false")
            admin.Open()
            For Each statement As String In {"DROP DATABASE IF EXISTS dorvelia_tests WITH (FORCE)", "CREATE DATABASE dorvelia_tests OWNER lfsa"}
                Using cmd As New NpgsqlCommand(statement, admin)
                    cmd.ExecuteNonQuery()
                End Using
            Next
        End Using
        Dim conn As Object = CreateObject("ADODB.Connection")
        conn.Open(Dsn("master"))
        For Each database As String In {"lfEvents", "lfEventsArchive", "lfEventsSyslog"}
            CreateObject("ADODB.Recordset").Open("CREATE DATABASE " & database, conn)
        Next
        conn.Close()
    End Sub

    ''' <summary>The connection string the service's installer would store for this machine.</summary>
    Public Shared Function Dsn(ByVal database As String) As String
        Return String.Join(";", DsnParts(database))
    End Function

    Private Shared Function DsnParts(ByVal database As String) As String()
        Return {"DRIVER={SQL Server}", "SERVER=" & Server, "UID=lfsa", "PWD=" & Global.dorveLia.dorveLia.GenerateHash(Server), "DATABASE=" & database}
    End Function

    ''' <summary>
    ''' Writes HKLM\SOFTWARE\CalriVel as the service reads it: Token1..5 (lfEvents) and Token6..9,0
    ''' (lfEventsArchive), RC4 with the service's keys through its own EnDeCrypt, then base64; and SyslogPort,
    ''' left out when port is Nothing.
    ''' </summary>
    Public Sub WriteSettings(ByVal port As Integer?)
        Dim service As New Global.dorveLia.dorveLia()
        Dim key As RegistryKey = Registry.LocalMachine.CreateSubKey("SOFTWARE\CalriVel")
        Dim names() As String = {"driver", "server", "uid", "pwd", "dbase"}
        Dim values() As String = {"Token1", "Token2", "Token3", "Token4", "Token5", "Token6", "Token7", "Token8", "Token9", "Token0"}
        For connection As Integer = 1 To 2
            Dim parts() As String = DsnParts(If(connection = 1, "lfEvents", "lfEventsArchive"))
            For i As Integer = 0 To 4
                Dim cipher As String = service.EnDeCrypt(parts(i), "wfmdity" & names(i) & connection)
                key.SetValue(values((connection - 1) * 5 + i), Convert.ToBase64String(cipher.Select(Function(c) CByte(Asc(c))).ToArray()))
            Next
        Next
        If port.HasValue Then key.SetValue("SyslogPort", port.Value) Else key.DeleteValue("SyslogPort", False)
        key.Close()
    End Sub

    Public Function Scalar(ByVal sql As String, ByVal ParamArray values() As Object) As Object
        Using conn As New NpgsqlConnection("Host=" & Server & ";Username=lfsa;Password=" & Global.dorveLia.dorveLia.GenerateHash(Server) & ";Database=dorvelia_tests")
            conn.Open()
            Using cmd As New NpgsqlCommand(sql, conn)
                For i As Integer = 0 To values.Length - 1
                    cmd.Parameters.AddWithValue("p" & i, values(i))
                Next
                Return cmd.ExecuteScalar()
            End Using
        End Using
    End Function

    ''' <summary>Rows of lfSyslog in a schema with this host, facility, priority and text.</summary>
    Public Function SyslogRows(ByVal schema As String, ByVal host As String, ByVal facility As Integer, ByVal priority As Integer, ByVal text As String) As Long
        Return CLng(Scalar("select count(*) from " & schema & ".lfSyslog a join " & schema & ".lfString b on b.ID = a.Host join " & schema & ".lfMessageNS c on c.ID = a.Message" &
                           " where b.String = @p0 and a.Facility = @p1 and a.Priority = @p2 and c.String = @p3", host, facility, priority, text))
    End Function

    Public Shared Function Invoke(ByVal target As Object, ByVal name As String, ByVal ParamArray args() As Object) As Object
        Return target.GetType().GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).Invoke(target, args)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If Directory.Exists(RegistryPath) Then Directory.Delete(RegistryPath, True)
    End Sub
End Class
