Imports System.Windows.Forms
Imports Npgsql
Imports Xunit

''' <summary>
''' The Create job against the SQL Server stand-in, in a PostgreSQL database of its own (dbsetup_tests) that holds
''' only master, as a fresh server does. Needs the server and roles that stubs/ADODB/pg-setup.sh makes.
''' </summary>
Public Class CreateTests

    ''' <summary>
    ''' Server is both the address typed into the wizard and the name whose MD5 hash gives the
    ''' service login's password.
    ''' </summary>
    Private Const Server As String = "127.0.0.1"
    ''' <summary>
    ''' SA_PASSWORD, when set, replaces the default "sa". The same value is used for the direct
    ''' PostgreSQL superuser connection and for the SA login typed into the wizard.
    ''' </summary>
    Private Shared ReadOnly SaPassword As String = If(Environment.GetEnvironmentVariable("SA_PASSWORD"), "sa")

    Public Sub New()
        Environment.SetEnvironmentVariable("ADODB_PGDATABASE", "dbsetup_tests")
        ' This runs from the postgres database, because PostgreSQL cannot drop the database a
        ' session is connected to. FORCE ends sessions still holding dbsetup_tests from an earlier
        ' run, which would otherwise block the drop.
        Scalar("DROP DATABASE IF EXISTS dbsetup_tests WITH (FORCE)", "postgres")
        Scalar("CREATE DATABASE dbsetup_tests OWNER lfsa", "postgres")
        ' The forced drop ended any pooled sessions to the old database. Clearing the pools keeps
        ' them from being handed out again.
        NpgsqlConnection.ClearAllPools()
        Dim conn As Object = CreateObject("ADODB.Connection")
        conn.Open("DRIVER={SQL Server};SERVER=" & Server & ";UID=sa;PWD=" & SaPassword & ";DATABASE=master")
        ' The master database has to exist before the wizard connects to DATABASE=master, as on a
        ' real server.
        CreateObject("ADODB.Recordset").Open("CREATE DATABASE master", conn)
        conn.Close()
    End Sub

    ''' <summary>The wizard as a user fills it in: this server, the SA login, and which databases to create.</summary>
    Private Shared Function Wizard(ByVal server As String, ByVal ParamArray databases() As String) As DBSETUP.Form1
        Dim f As New DBSETUP.Form1()
        Form1Tests.Find(Of TextBox)(f, "TextBox1").Text = server
        Form1Tests.Find(Of TextBox)(f, "TextBox11").Text = SaPassword
        For Each box As String In {"CheckBox3", "CheckBox4", "CheckBox5", "CheckBox6"}
            ' Every box is set, not just the wanted ones, so whatever the form checks by default
            ' does not matter. Names are matched to the box captions exactly, case included.
            Form1Tests.Find(Of CheckBox)(f, box).Checked = databases.Contains(Form1Tests.Find(Of CheckBox)(f, box).Text)
        Next
        Return f
    End Function

    Private Shared Function Scalar(ByVal sql As String, Optional ByVal database As String = "dbsetup_tests") As Object
        Using conn As New NpgsqlConnection("Host=" & Server & ";Username=sa;Password=" & SaPassword & ";Database=" & database & ";Pooling=false")
            conn.Open()
            Using cmd As New NpgsqlCommand(sql, conn)
                Return cmd.ExecuteScalar()
            End Using
        End Using
    End Function

    <Fact>
    Public Sub CreateBuildsTheSelectedDatabasesForTheServiceLogin()
        Using f = Wizard(Server, "Operational", "Archive", "Syslog")
            Dim message As String = f.CreateDatabases()
            Assert.StartsWith("Database creation complete.", message)
            ' A full progress bar shows that the creation ran every step rather than stopping
            ' early.
            Assert.Equal(Form1Tests.Find(Of ProgressBar)(f, "ProgressBar1").Maximum, Form1Tests.Find(Of ProgressBar)(f, "ProgressBar1").Value)
        End Using
        ' PostgreSQL folds unquoted names to lower case, so lfEvents appears as lfevents. The
        ' ordered string_agg turns the three schemas into one string that can be compared.
        Assert.Equal("lfevents lfeventsarchive lfeventssyslog", Scalar("select string_agg(nspname, ' ' order by nspname) from pg_namespace where nspname like 'lf%'"))
        ' Each created schema holds one index of this name, so 3 means all three databases got
        ' their full tables.
        Assert.Equal(3L, Scalar("select count(*) from pg_indexes where indexname = 'lfmessagens_string_ft'"))

        ' The service's login, with the password its installer derives from the server's name, owns them: it may alter
        ' a table, as the service's 4.5 upgrade does.
        Dim conn As Object = CreateObject("ADODB.Connection")
        ' MD5 gives 16 bytes, and base64 of 16 bytes is always 24 characters ending in "==".
        conn.Open("DRIVER={SQL Server};SERVER=" & Server & ";UID=lfsa;PWD=" & Convert.ToBase64String(Security.Cryptography.MD5.Create().ComputeHash(Text.Encoding.ASCII.GetBytes(Server))) & ";DATABASE=lfEvents")
        Dim rs As Object = CreateObject("ADODB.Recordset")
        ' Dropping a constraint needs ownership of the table, so this fails unless lfsa owns the
        ' schema.
        rs.Open("ALTER TABLE lfFilter DROP CONSTRAINT PK_lfFilter", conn)
        conn.Close()
        ' A null result means no matching row, so the constraint really was dropped. The
        ' lower-case name is again due to identifier folding.
        Assert.Null(Scalar("select conname from pg_constraint where conname = 'pk_lffilter' and connamespace = 'lfevents'::regnamespace"))
    End Sub

    <Fact>
    Public Sub AnExistingDatabaseIsKeptUnlessOverwriteIsChosen()
        Using f = Wizard(Server, "Operational")
            f.CreateDatabases()
            Scalar("insert into lfevents.lfUsers (Username) values ('admin')")

            ' With the default choice a second run keeps the existing database, and the inserted
            ' row survives. count(*) is bigint, hence 1L.
            Assert.Contains("Kept: lfEvents", f.CreateDatabases())
            Assert.Equal(1L, Scalar("select count(*) from lfevents.lfUsers"))

            ' RadioButton2 is the overwrite choice. The database is then made again, empty.
            Form1Tests.Find(Of RadioButton)(f, "RadioButton2").Checked = True
            Assert.Contains("Created: lfEvents", f.CreateDatabases())
            Assert.Equal(0L, Scalar("select count(*) from lfevents.lfUsers"))
        End Using
    End Sub

    <Fact>
    Public Sub AMissingOrUnreachableServerIsReported()
        Using f = Wizard("", "Operational")
            ' An empty address is refused before any connection is tried.
            Assert.Equal("Please enter the SQL Server address.", f.CreateDatabases())
        End Using
        ' "host,port" is SQL Server's port syntax. Port 1 has nothing listening, and the message
        ' repeats the address as typed.
        Using f = Wizard(Server & ",1", "Operational")
            Assert.StartsWith("Could not connect to the SQL Server 127.0.0.1,1: ", f.CreateDatabases())
        End Using
        ' A failed connection must leave nothing created.
        Assert.Null(Scalar("select nspname from pg_namespace where nspname = 'lfevents'"))
    End Sub

End Class
