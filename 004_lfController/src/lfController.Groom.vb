' Housekeeping for a database of events and logins: each function opens its own late-bound ADODB
' connection, runs one stored procedure or query built from a day count, an archive database name
' or a BaseDN, reads at most the first returned row, and closes what it opened before returning.
' Functions opened with DSN work on the current database and those opened with DSN5 on the archive
' one, while the groom functions pass strDBArchiveName so the procedure can move rows there. Each
' date-returning function yields either the first column of the first row converted to local time
' or midnight of tomorrow.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Runtime.InteropServices
Imports System.ServiceProcess
Imports Microsoft.Win32
Partial Public Class lfController
    Inherits System.ServiceProcess.ServiceBase
    'deletes current events older than days specified and returns last event date in local time
    Private Function DeleteCurrentEvents(ByVal intDays As Integer) As Date
        Dim objDelete As Object
        Dim objRS As Object
        Dim strStoredProc As Object, objtz As TimeZone
        ' TimeZone.ToLocalTime treats a value whose kind is not local as UTC, so the date read
        ' from the database is shifted by the machine's current offset.
        objtz = TimeZone.CurrentTimeZone()
        objDelete = CreateObject("ADODB.Connection")
        objDelete.Open(DSN)
        objRS = CreateObject("ADODB.Recordset")
        ' intDays is an Integer, so concatenation can only put digits and an optional minus sign
        ' into the command text.
        strStoredProc = "exec lfdeleteevent " & intDays
        objRS.Open(strStoredProc, objDelete)
        ' A freshly opened recordset has both EOF and BOF true only when it holds no rows, so this
        ' test means at least one row came back.
        If Not objRS.EOF And Not objRS.BOF Then
            DeleteCurrentEvents = objtz.ToLocalTime(objRS.Fields(0).Value)
        Else
            'no event
            DeleteCurrentEvents = CDate(VB.Left(DateAdd("d", 1, Now), InStr(DateAdd("d", 1, Now), " ") - 1))
        End If
        ' Closing comes only after the return value is assigned, so a new connection is opened and
        ' torn down on each call.
        objRS.Close()
        objRS = Nothing
        objDelete.Close()
        objDelete = Nothing
    End Function
    'deletes current logins older than number of days specified and returns last login date in local time
    Private Function DeleteCurrentLogins(ByVal intDays As Integer) As Date
        Dim objDelete As Object
        Dim objRS As Object
        Dim strStoredProc As Object
        Dim objtz As TimeZone
        objtz = TimeZone.CurrentTimeZone()
        objDelete = CreateObject("ADODB.Connection")
        objDelete.Open(DSN)
        objRS = CreateObject("ADODB.Recordset")
        strStoredProc = "exec lfdeletelogins " & intDays
        objRS.Open(strStoredProc, objDelete)
        If Not objRS.EOF And Not objRS.BOF Then
            DeleteCurrentLogins = objtz.ToLocalTime(objRS.Fields(0).Value)
        Else
            DeleteCurrentLogins = CDate(VB.Left(DateAdd("d", 1, Now), InStr(DateAdd("d", 1, Now), " ") - 1))
        End If
        objRS.Close()
        objRS = Nothing
        objDelete.Close()
        objDelete = Nothing
    End Function
    'deletes archive events older than days specified and returns last event date in local time
    Private Function DeleteArchiveEvents(ByVal intDays As Integer) As Date
        Dim objDelete As Object
        Dim objtz As TimeZone
        Dim objRS As Object
        Dim strStoredProc As Object
        objtz = TimeZone.CurrentTimeZone()
        objDelete = CreateObject("ADODB.Connection")
        'opens archive database connection
        objDelete.Open(DSN5)
        objRS = CreateObject("ADODB.Recordset")
        strStoredProc = "exec lfdeleteevent " & intDays
        'delete events older than number of days specfied from archive table
        objRS.Open(strStoredProc, objDelete)
        If Not objRS.EOF And Not objRS.BOF Then
            DeleteArchiveEvents = objtz.ToLocalTime(objRS.Fields(0).Value)
        Else
            DeleteArchiveEvents = CDate(VB.Left(DateAdd("d", 1, Now), InStr(DateAdd("d", 1, Now), " ") - 1))
        End If
        objRS.Close()
        objRS = Nothing
        objDelete.Close()
        objDelete = Nothing
    End Function
    'deletes archive logins older than number of days specified and returns last login date in local time
    Private Function DeleteArchiveLogins(ByVal intDays As Integer) As Date
        Dim objDelete As Object
        Dim objtz As TimeZone
        Dim objRS As Object
        Dim strStoredProc As Object
        objtz = TimeZone.CurrentTimeZone()
        objDelete = CreateObject("ADODB.Connection")
        ' DSN5 makes this the archive counterpart of DeleteCurrentLogins, issuing the same
        ' lfdeletelogins call.
        objDelete.Open(DSN5)
        objRS = CreateObject("ADODB.Recordset")
        strStoredProc = "exec lfdeletelogins " & intDays
        objRS.Open(strStoredProc, objDelete)
        If Not objRS.EOF And Not objRS.BOF Then
            DeleteArchiveLogins = objtz.ToLocalTime(objRS.Fields(0).Value)
        Else
            DeleteArchiveLogins = CDate(VB.Left(DateAdd("d", 1, Now), InStr(DateAdd("d", 1, Now), " ") - 1))
        End If
        objRS.Close()
        objRS = Nothing
        objDelete.Close()
        objDelete = Nothing
    End Function
    'moves older events from the current database to the archive database
    Private Function GroomEvents(ByVal intDays As Integer) As Date
        Dim objGroom As Object, objtz As TimeZone
        Dim objRS As Object
        Dim strStoredProc As Object
        objtz = TimeZone.CurrentTimeZone
        objGroom = CreateObject("ADODB.Connection")
        objGroom.Open(DSN)
        objRS = CreateObject("ADODB.Recordset")
        ' Doubling each single quote keeps the archive name inside one SQL string literal, passed
        ' as the second argument after the day count.
        strStoredProc = "exec lfgroomevent " & intDays & ", '" & Replace(strDBArchiveName, "'", "''") & "'"
        objRS.Open(strStoredProc, objGroom)
        If Not objRS.EOF And Not objRS.BOF Then
            GroomEvents = objtz.ToLocalTime(objRS.Fields(0).Value)
        Else
            GroomEvents = CDate(VB.Left(DateAdd("d", 1, Now), InStr(DateAdd("d", 1, Now), " ") - 1))
        End If
        objRS.Close()
        objRS = Nothing
        objGroom.Close()
        objGroom = Nothing
    End Function

    'moves older logins from the current database to the archive database
    Private Function GroomLogins(ByVal intDays As Integer) As Date
        Dim objGroom As Object, objtz As TimeZone
        Dim objRS As Object
        Dim strStoredProc As Object
        objtz = TimeZone.CurrentTimeZone
        objGroom = CreateObject("ADODB.Connection")
        objGroom.Open(DSN)
        objRS = CreateObject("ADODB.Recordset")
        ' Same quoting as GroomEvents; the procedure receives the days first, then the archive
        ' name.
        strStoredProc = "exec lfgroomlogins " & intDays & ", '" & Replace(strDBArchiveName, "'", "''") & "'"
        objRS.Open(strStoredProc, objGroom)
        If Not objRS.EOF And Not objRS.BOF Then
            GroomLogins = objtz.ToLocalTime(objRS.Fields(0).Value)
        Else
            GroomLogins = CDate(VB.Left(DateAdd("d", 1, Now), InStr(DateAdd("d", 1, Now), " ") - 1))
        End If
        objRS.Close()
        objRS = Nothing
        objGroom.Close()
        objGroom = Nothing
    End Function
    'generates stats for each base dn
    Private Function GenerateStats() As Date
        Dim objStats As Object
        Dim objRS As Object
        Dim strStats As Object
        objStats = CreateObject("ADODB.Connection")
        objStats.Open(DSN)
        objRS = CreateObject("ADODB.Recordset")
        ' Grouping by BaseDN yields one row per distinct value, so GenerateStats2 runs once per
        ' base DN.
        strStats = "select BaseDN from lfUsers group by BaseDN"
        objRS.Open(strStats, objStats)
        Do While Not objRS.Bof And Not objRS.eof
            ' Each call opens a separate connection inside GenerateStats2 while this connection
            ' and recordset stay open.
            GenerateStats2(objRS.Fields(0).Value)
            objRS.MoveNext()
        Loop
        objRS.Close()
        objRS = Nothing
        objStats.Close()
        objStats = Nothing
        ' No date is read from the stats run, so the result is always tomorrow at midnight,
        ' computed as in the delete functions.
        GenerateStats = CDate(VB.Left(DateAdd("d", 1, Now), InStr(DateAdd("d", 1, Now), " ") - 1))
    End Function
    'generates stats
    Private Function GenerateStats2(ByVal strBaseDN As String)
        Dim objRS, strStoredProc, objStoredProc As Object
        ' Removing every "--" before doubling quotes keeps the BaseDN as one quoted argument; a
        ' value that contained "--" reaches lfGenerateStats without it.
        strBaseDN = Replace(strBaseDN, "--", "")
        objStoredProc = CreateObject("ADODB.Connection")
        objStoredProc.Open(DSN)
        objRS = CreateObject("ADODB.Recordset")
        strStoredProc = "exec lfGenerateStats '" & Replace(strBaseDN, "'", "''") & "'"
        objRS.Open(strStoredProc, objStoredProc)
        ' The recordset returned by the procedure is released without its rows being read.
        objRS = Nothing
        objStoredProc.Close()
        objStoredProc = Nothing
    End Function

End Class
