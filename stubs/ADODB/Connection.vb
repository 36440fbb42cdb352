' Stand-in for the ADO Connection of SQL Server (CreateObject("ADODB.Connection")). SQL Server can't be had
' here: the SQL goes on to PostgreSQL through Npgsql. Each SQL Server database is one schema of one
' PostgreSQL database (ADODB_PGDATABASE, default "sqlserver"); the connection string's DATABASE= picks it.
Imports Npgsql

Public Class Connection
    Public Provider As String
    Public CommandTimeout As Integer = 30
    Public ConnectionString As String
    Friend Db As NpgsqlConnection

    ''' <summary>
    ''' Opens an ODBC-style string such as "DRIVER={SQL Server};SERVER=127.0.0.1;UID=lfsa;PWD=p;DATABASE=lfEvents".
    ''' Key names are read in any case. SERVER may carry a port as "host,port". Trusted_Connection=yes (Windows
    ''' authentication) logs in as the OS user, through PostgreSQL's local socket when SERVER is this machine.
    ''' </summary>
    Public Sub Open(Optional ByVal ConnectionString As String = Nothing, Optional ByVal UserID As Object = Nothing, Optional ByVal Password As Object = Nothing, Optional ByVal Options As Object = Nothing)
        If ConnectionString IsNot Nothing Then Me.ConnectionString = ConnectionString
        Dim b As New NpgsqlConnectionStringBuilder()
        Dim database As String = "master"
        Dim trusted As Boolean
        b.Database = If(Environment.GetEnvironmentVariable("ADODB_PGDATABASE"), "sqlserver")
        For Each part As String In Me.ConnectionString.Split(";"c)
            Dim i As Integer = part.IndexOf("="c)
            If i < 0 Then Continue For
            Dim value As String = part.Substring(i + 1).Trim()
            Select Case part.Substring(0, i).Trim().ToUpperInvariant()
                Case "SERVER", "DATA SOURCE"
                    Dim hostPort() As String = value.Split(","c)
                    b.Host = hostPort(0)
                    If hostPort.Length > 1 Then b.Port = CInt(hostPort(1))
                Case "UID", "USER ID" : b.Username = value
                Case "PWD", "PASSWORD" : b.Password = value
                Case "DATABASE", "INITIAL CATALOG" : database = value
                Case "TRUSTED_CONNECTION" : trusted = value.ToLowerInvariant() = "yes"
            End Select
        Next
        If UserID IsNot Nothing Then b.Username = CStr(UserID)
        If Password IsNot Nothing Then b.Password = CStr(Password)
        If trusted Then
            b.Username = Environment.UserName
            b.Password = Nothing
            If {"127.0.0.1", "localhost", ".", "(local)", Environment.MachineName.ToLowerInvariant()}.Contains(If(b.Host, "").ToLowerInvariant()) Then b.Host = "/var/run/postgresql"
        End If
        Db = New NpgsqlConnection(b.ConnectionString)
        Db.Open()
        ' Dates come as text in the client's culture; names resolve in the database's schema first.
        Dim order As String = If(Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern.ToLowerInvariant().StartsWith("d"), "ISO, DMY", "ISO, MDY")
        Using cmd As New NpgsqlCommand("select set_config('search_path', @s, false), set_config('DateStyle', @d, false), set_config('TimeZone', @z, false)", Db)
            cmd.Parameters.AddWithValue("s", database.ToLowerInvariant() & ", public")
            cmd.Parameters.AddWithValue("d", order)
            cmd.Parameters.AddWithValue("z", TimeZoneName())
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    Private Shared Function TimeZoneName() As String
        Dim id As String = TimeZoneInfo.Local.Id
        If id.Contains("/") OrElse id = "UTC" Then Return id
        Dim offset As TimeSpan = TimeZoneInfo.Local.BaseUtcOffset
        Return If(offset < TimeSpan.Zero, "-", "+") & offset.Duration().ToString("hh\:mm")
    End Function

    Public Sub Close()
        If Db IsNot Nothing Then Db.Close()
        Db = Nothing
    End Sub

    ''' <summary>1 (adStateOpen) while the connection is open, else 0.</summary>
    Public ReadOnly Property State As Integer
        Get
            Return If(Db IsNot Nothing AndAlso Db.State = System.Data.ConnectionState.Open, 1, 0)
        End Get
    End Property

    ''' <summary>Runs one statement, rewritten from T-SQL. Returns the rows, or Nothing when it gives none.</summary>
    Friend Function Run(ByVal sql As String, ByRef names() As String) As List(Of Object())
        If Db Is Nothing Then Throw New InvalidOperationException("Operation is not allowed when the object is closed.")
        Dim createsDatabase As Boolean
        Try
            Return Read(sql, names, createsDatabase)
        Finally
            ' A new database may bring types (citext) that the open connections have not seen.
            If createsDatabase Then Db.ReloadTypes()
        End Try
    End Function

    Private Function Read(ByVal sql As String, ByRef names() As String, ByRef createsDatabase As Boolean) As List(Of Object())
        Using cmd As New NpgsqlCommand(TSql.Rewrite(sql, createsDatabase), Db)
            cmd.CommandTimeout = CommandTimeout
            Using reader As NpgsqlDataReader = cmd.ExecuteReader()
                If reader.FieldCount = 0 OrElse reader.GetDataTypeName(0) = "void" OrElse createsDatabase Then
                    ' Statements after the first still run here, and their errors surface.
                    While reader.NextResult()
                    End While
                    Return Nothing
                End If
                ReDim names(reader.FieldCount - 1)
                For i As Integer = 0 To reader.FieldCount - 1
                    names(i) = ColumnNames.Spelled(sql, reader.GetName(i))
                Next
                Dim rows As New List(Of Object())
                While reader.Read()
                    Dim row(reader.FieldCount - 1) As Object
                    reader.GetValues(row)
                    rows.Add(row)
                End While
                Return rows
            End Using
        End Using
    End Function
End Class
