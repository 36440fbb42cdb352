' Part of the SQL Server stand-in: CREATE DATABASE runs the common part of schema.sql (embedded) and
' the section headed "-- DATABASE <name>", or else makes an empty schema of that name. The new database
' belongs to the owner of the PostgreSQL database (lfsa, as pg-setup.sh makes it), as the service's login
' owns its databases on SQL Server, whoever creates it.
Imports System.IO
Imports System.Text.RegularExpressions

Friend Module SchemaScript
    Friend Function ForDatabase(ByVal name As String) As String
        ' The connection keeps its own database and login once the script has set others.
        Return "SELECT set_config('adodb.db', current_setting('search_path'), false);" &
            "SELECT set_config('role', pg_get_userbyid(datdba), false) FROM pg_database WHERE datname = current_database();" &
            Script(name) & ";SELECT set_config('search_path', current_setting('adodb.db'), false);RESET ROLE"
    End Function

    Private Function Script(ByVal name As String) As String
        Dim text As String
        Using reader As New StreamReader(GetType(SchemaScript).Assembly.GetManifestResourceStream("ADODB.schema.sql"))
            text = reader.ReadToEnd()
        End Using
        Dim parts() As String = Regex.Split(text, "^-- DATABASE ", RegexOptions.Multiline)
        For Each section As String In parts.Skip(1)
            If section.StartsWith(name & vbLf, StringComparison.OrdinalIgnoreCase) Then Return parts(0) & section.Substring(name.Length)
        Next
        Return parts(0) & "CREATE SCHEMA " & name & "; SET search_path = " & name & ", public; SELECT sqlserver_sysviews();"
    End Function
End Module
