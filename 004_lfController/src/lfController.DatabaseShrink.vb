' Maintains the service's SQL Server databases through late-bound ADO connections built from the
' DSN string. CheckShrinked measures log files and ShrinkDatabases truncates them. Both walk the
' same list of databases: lfEvents, lfEventsArchive, lfEventsSyslog, and lfEventsSQL when
' SQLDBCheck returns 1. The intRunOnce flag limits the recovery-mode change to the first pass that
' completes. Smaller helpers delete the restart option, log debug text and read one user column.
Imports System.ServiceProcess
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic
Imports System.Data.ODBC

Partial Public Class lfController
    Inherits System.ServiceProcess.ServiceBase

#Region "Declarations"

#End Region

#Region "Service Functions"

#Region "Misc Functions"

    'This function deletes the config option to restart the controller
    Private Function DeleteNextGetStats()
        Dim cnDB, rsSQL
        cnDB = CreateObject("ADODB.Connection")
        cnDB.Open(DSN)
        rsSQL = CreateObject("ADODB.Recordset")
        ' Recordset.Open runs the DELETE as a command that returns no rows, so the recordset is
        ' released without calling Close.
        rsSQL.Open("delete from lfConfig where Name = 'RestartController'", cnDB)
        rsSQL = Nothing
        cnDB.Close()
        cnDB = Nothing
    End Function

    'writes debug strings to the Debug table
    Private Function Debug(ByVal strString As String)
        ' The local DSN hides the class-level one, so debug rows go to the database named in this
        ' method's own connection string.
        Dim cnDB, rsSQL, DSN
        cnDB = CreateObject("ADODB.Connection")
        DSN = "DRIVER={SQL Server};SERVER=dbhost.example;UID=YOUR_USER;PWD=YOUR_PASSWORD;DATABASE=DB_296612_lfdb"
        cnDB.Open(DSN)
        rsSQL = CreateObject("ADODB.Recordset")
        ' Single quotes are doubled so that text such as it's is stored as it''s instead of ending
        ' the SQL literal early.
        rsSQL.Open("INSERT INTO Debug (string) values('" & Replace(strString, "'", "''") & "')", cnDB)
        cnDB.Close()
        rsSQL = Nothing
        cnDB = Nothing
    End Function

    'description: get a field of the account info for a user
    Private Function GetAccountInfo(ByVal intUserID As Integer, ByVal strFieldName As String)
        'connect to db
        Dim cnDB, rsSQL, strSQL
        cnDB = CreateObject("ADODB.Connection")
        cnDB.Open(DSN)
        rsSQL = CreateObject("ADODB.Recordset")

        ' strFieldName is placed into the SQL as written, so it can be any select expression; only
        ' the first column of the row is returned.
        strSQL = "select top 1 " & strFieldName & " from lfUsers a where a.[ID] = " & intUserID
        rsSQL.Open(strSQL, cnDB)


        ' Both flags are tested so that an empty result gives "" instead of reading Fields(0) when
        ' there is no current row.
        If Not rsSQL.EOF And Not rsSQL.BOF Then
            GetAccountInfo = rsSQL.Fields(0).Value
        Else
            'return nothing cause we didn't find anything
            GetAccountInfo = ""
        End If

        rsSQL.Close()
        rsSQL = Nothing
        cnDB.Close()
        cnDB = Nothing

    End Function

    'description: shrinks databases
    Private Function ShrinkDatabases()
        Dim cnDB, rsSQL

        Try

            'database connection 
            cnDB = CreateObject("ADODB.Connection")
            rsSQL = CreateObject("ADODB.Recordset")
            cnDB.Open(DSN)

            'make our simple recovery call
            If intRunOnce = 0 Then
                ' Recovery is set to simple only while intRunOnce is 0, so later passes go
                ' straight to the checkpoint and shrink.
                rsSQL.Open("ALTER DATABASE lfEvents SET RECOVERY SIMPLE", cnDB)
            End If

            ' Under simple recovery, a checkpoint frees the inactive log, which lets the
            ' TRUNCATEONLY shrink release the unused space at the end of lf_log; TRUNCATEONLY
            ' ignores the target of 1.
            rsSQL.Open("checkpoint", cnDB)
            rsSQL.Open("dbcc shrinkfile('lf_log',1,TRUNCATEONLY)", cnDB)
            cnDB.Close()
            '---------------------------------------------------------------
            cnDB.Open(Replace(DSN, "DATABASE=lfEvents", "DATABASE=lfEventsArchive"))

            'make our simple recovery call
            If intRunOnce = 0 Then
                rsSQL.Open("ALTER DATABASE lfEventsArchive SET RECOVERY SIMPLE", cnDB)
            End If

            rsSQL.Open("checkpoint", cnDB)
            rsSQL.Open("dbcc shrinkfile('lf_log',1,TRUNCATEONLY)", cnDB)
            cnDB.Close()

            If SQLDBCheck("lfEventsSQL") = 1 Then
                '---------------------------------------------------------------
                cnDB.Open(Replace(DSN, "DATABASE=lfEvents", "DATABASE=lfEventsSQL"))

                'make our simple recovery call
                If intRunOnce = 0 Then
                    rsSQL.Open("ALTER DATABASE lfEventsSQL SET RECOVERY SIMPLE", cnDB)
                End If

                rsSQL.Open("checkpoint", cnDB)
                rsSQL.Open("dbcc shrinkfile('lf_log',1,TRUNCATEONLY)", cnDB)
                cnDB.Close()
            End If

            '---------------------------------------------------------------
            cnDB.Open(Replace(DSN, "DATABASE=lfEvents", "DATABASE=lfEventsSyslog"))

            'make our simple recovery call
            If intRunOnce = 0 Then
                rsSQL.Open("ALTER DATABASE lfEventsSyslog SET RECOVERY SIMPLE", cnDB)
            End If

            rsSQL.Open("checkpoint", cnDB)
            rsSQL.Open("dbcc shrinkfile('lf_log',1,TRUNCATEONLY)", cnDB)
            cnDB.Close()

            rsSQL = Nothing
            cnDB = Nothing

            ' This line is reached only after every database has finished. A failure earlier
            ' leaves the flag at 0, so the next call repeats the ALTER statements.
            intRunOnce = 1
        Catch ex As Exception
            ' State bit 1 means the connection is open. The connection is closed before the error
            ' is logged and StopGrooming is called.
            If Not cnDB Is Nothing AndAlso (cnDB.State And 1) = 1 Then cnDB.Close()
            WriteAppLog("Grooming error has occurred with the following message: " & ex.Message)
            StopGrooming()
        End Try

    End Function

    'function to check if we've shrinked
    Private Function CheckShrinked() As Integer
        ' Returns 500 when any checked log file exceeds 12800 pages and 0 otherwise. sysfiles
        ' counts 8 KB pages, so the limit is 100 MB: a 12801-page log gives 500, and a 12800-page
        ' log leaves 0.
        Dim cnDB, rsSQL
        Dim strSQL As String
        Try
            'database connection 
            CheckShrinked = 0

            cnDB = CreateObject("ADODB.Connection")
            rsSQL = CreateObject("ADODB.Recordset")
            cnDB.Open(DSN)

            strSQL = "select size from sysfiles where groupid = 0"

            rsSQL.Open(strSQL, cnDB)

            ' Only the current row is compared, and a query with no rows raises an error that goes
            ' to the Catch.
            If rsSQL.Fields(0).Value > 12800 Then
                CheckShrinked = 500
            End If

            rsSQL.Close()
            cnDB.Close()

            ' Once 500 is set, the remaining databases are still queried but cannot reset the
            ' result to 0.
            cnDB.Open(Replace(DSN, "DATABASE=lfEvents", "DATABASE=lfEventsArchive"))

            strSQL = "select size from sysfiles where groupid = 0"

            rsSQL.Open(strSQL, cnDB)

            If rsSQL.Fields(0).Value > 12800 Then
                CheckShrinked = 500
            End If

            rsSQL.Close()
            cnDB.Close()

            If SQLDBCheck("lfEventsSQL") = 1 Then
                '---------------------------------------------------------------
                cnDB.Open(Replace(DSN, "DATABASE=lfEvents", "DATABASE=lfEventsSQL"))

                strSQL = "select size from sysfiles where groupid = 0"

                rsSQL.Open(strSQL, cnDB)

                If rsSQL.Fields(0).Value > 12800 Then
                    CheckShrinked = 500
                End If

                rsSQL.Close()
                cnDB.Close()
            End If

            '---------------------------------------------------------------
            cnDB.Open(Replace(DSN, "DATABASE=lfEvents", "DATABASE=lfEventsSyslog"))

            strSQL = "select size from sysfiles where groupid = 0"

            rsSQL.Open(strSQL, cnDB)

            If rsSQL.Fields(0).Value > 12800 Then
                CheckShrinked = 500
            End If

            rsSQL.Close()
            cnDB.Close()

            rsSQL = Nothing
            cnDB = Nothing

        Catch ex As Exception
            If Not rsSQL Is Nothing AndAlso (rsSQL.State And 1) = 1 Then rsSQL.Close()
            If Not cnDB Is Nothing AndAlso (cnDB.State And 1) = 1 Then cnDB.Close()
            StopGrooming()
            ' A failed check returns 500, the same result as an oversized log.
            CheckShrinked = 500
        End Try

    End Function

#End Region

#End Region


End Class
