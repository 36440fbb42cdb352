' Purges rows from the logging database according to the Agent row of lfFilter, then removes logs
' whose agent is no longer known. DeleteByFilter reads seven comma-separated filter lists, and for
' each entry it repeatedly runs a matching stored procedure until that procedure reports a time
' later than now. Entries containing a backslash are split into domain and user parts before being
' passed on. One late-bound ADODB connection and one recordset serve every call, so each Open must
' be closed before the next one.
Option Strict Off
Option Explicit On

Imports lfController.MainModule
Imports Microsoft.Win32
Imports System.Security.Cryptography
Imports System.Data.SqlClient

Partial Public Class lfController
    Inherits System.ServiceProcess.ServiceBase

    ''' <summary>
    ''' The result is tomorrow's date without its time part: the text before the first space of Now
    ''' plus one day, converted back to Date.
    ''' </summary>
    Private Function DeleteByFilter() As Date
        Dim cn, rsf As Object
        Dim StartTime As Date
        Dim EventIDFilter, AttributeFilter, ComputerFilter, ClientFilter, TargetFilter, ClientLoginFilter, IPAddressFilter As String
        Dim domain, username As String
        Dim tz As TimeZone = TimeZone.CurrentTimeZone
        cn = CreateObject("ADODB.Connection")
        cn.Open(DSN)
        rsf = CreateObject("ADODB.Recordset")
        ' If the query finds no Agent row, the filters stay Nothing. Split then returns one empty
        ' element, so each procedure below still runs once with an empty argument.
        rsf.Open("SELECT EventIDFilter,ClientFilter,TargetFilter,ClientLoginFilter,ComputerFilter,IPAddressFilter,AttributeFilter FROM lfFilter WHERE Type = 'Agent'", cn)
        If rsf.BOF = False And rsf.EOF = False Then
            EventIDFilter = rsf.Fields(0).Value
            ClientFilter = rsf.Fields(1).Value
            TargetFilter = rsf.Fields(2).Value
            ClientLoginFilter = rsf.Fields(3).Value
            ' Dollar signs are stripped from the computer list, so its entries reach
            ' lfdeleteloginsbycomputer without them.
            ComputerFilter = Replace(rsf.Fields(4).Value, "$", "")
            IPAddressFilter = rsf.Fields(5).Value
            AttributeFilter = rsf.Fields(6).Value
        End If
        rsf.Close()
        ' Delete messages by EventID
        Dim idArray() As String = Split(EventIDFilter, ",")
        Dim z As Integer
        For z = 0 To UBound(idArray)
            StartTime = Date.Now
            ' StartTime starts at Now, so the loop runs at least once. Field 0 of each result is
            ' treated as UTC and converted to local time. The call repeats until that time is in
            ' the future.
            Do While StartTime <= Date.Now
                ' Single quotes are doubled so the entry stays inside the SQL string literal.
                rsf.Open("EXEC lfdeleteeventbyid '" & Replace(idArray(z), "'", "''") & "'", cn)
                StartTime = tz.ToLocalTime(rsf.Fields(0).Value)
                rsf.Close()
            Loop
            StartTime = Date.Now
            Do While StartTime <= Date.Now
                ' The same event ID list also drives login deletion, in a separate loop with its
                ' own StartTime reset.
                rsf.Open("EXEC lfdeleteloginsbyid '" & Replace(idArray(z), "'", "''") & "'", cn)
                StartTime = tz.ToLocalTime(rsf.Fields(0).Value)
                rsf.Close()
            Loop
        Next
        ' Delete messages by Client
        idArray = Nothing
        idArray = Split(ClientFilter, ",")
        For z = 0 To UBound(idArray)
            If InStr(idArray(z), "\") > 0 Then
                domain = Left(idArray(z), InStr(idArray(z), "\") - 1)
                username = Right(idArray(z), Len(idArray(z)) - InStr(idArray(z), "\"))
            Else
                domain = idArray(z)
                username = ""
            End If
            StartTime = Date.Now
            Do While StartTime <= Date.Now
                ' Both parts are quote-escaped and passed as two string arguments.
                rsf.Open("EXEC lfdeleteeventbyclient '" & Replace(domain, "'", "''") & "','" & Replace(username, "'", "''") & "'", cn)
                StartTime = tz.ToLocalTime(rsf.Fields(0).Value)
                rsf.Close()
            Loop
        Next
        ' Delete messages by Computer
        idArray = Nothing
        idArray = Split(TargetFilter, ",")
        For z = 0 To UBound(idArray)
            ' Target entries use the same domain and user split as client entries.
            If InStr(idArray(z), "\") > 0 Then
                domain = Left(idArray(z), InStr(idArray(z), "\") - 1)
                username = Right(idArray(z), Len(idArray(z)) - InStr(idArray(z), "\"))
            Else
                domain = idArray(z)
                username = ""
            End If
            StartTime = Date.Now
            Do While StartTime <= Date.Now
                rsf.Open("EXEC lfdeleteeventbytarget '" & Replace(domain, "'", "''") & "','" & Replace(username, "'", "''") & "'", cn)
                StartTime = tz.ToLocalTime(rsf.Fields(0).Value)
                rsf.Close()
            Loop
        Next
        ' Delete messages by Attribute
        idArray = Nothing
        idArray = Split(AttributeFilter, ",")
        For z = 0 To UBound(idArray)
            StartTime = Date.Now
            Do While StartTime <= Date.Now
                ' Attribute entries are passed whole, without a backslash split.
                rsf.Open("EXEC lfdeleteeventbyattribute '" & Replace(idArray(z), "'", "''") & "'", cn)
                StartTime = tz.ToLocalTime(rsf.Fields(0).Value)
                rsf.Close()
            Loop
        Next
        ' Delete logins by Client
        idArray = Nothing
        idArray = Split(ClientLoginFilter, ",")
        For z = 0 To UBound(idArray)
            ' Client login entries use the same domain and user split as client event entries.
            If InStr(idArray(z), "\") > 0 Then
                domain = Left(idArray(z), InStr(idArray(z), "\") - 1)
                username = Right(idArray(z), Len(idArray(z)) - InStr(idArray(z), "\"))
            Else
                domain = idArray(z)
                username = ""
            End If
            StartTime = Date.Now
            Do While StartTime <= Date.Now
                rsf.Open("EXEC lfdeleteloginsbyclient '" & Replace(domain, "'", "''") & "','" & Replace(username, "'", "''") & "'", cn)
                StartTime = tz.ToLocalTime(rsf.Fields(0).Value)
                rsf.Close()
            Loop
        Next
        ' Delete logins by Computer
        idArray = Nothing
        idArray = Split(ComputerFilter, ",")
        For z = 0 To UBound(idArray)
            ' Computer entries have already lost their dollar signs, so only the backslash split
            ' applies here.
            If InStr(idArray(z), "\") > 0 Then
                domain = Left(idArray(z), InStr(idArray(z), "\") - 1)
                username = Right(idArray(z), Len(idArray(z)) - InStr(idArray(z), "\"))
            Else
                domain = idArray(z)
                username = ""
            End If
            StartTime = Date.Now
            Do While StartTime <= Date.Now
                rsf.Open("EXEC lfdeleteloginsbycomputer '" & Replace(domain, "'", "''") & "','" & Replace(username, "'", "''") & "'", cn)
                StartTime = tz.ToLocalTime(rsf.Fields(0).Value)
                rsf.Close()
            Loop
        Next
        ' Delete logins by IPAddress
        idArray = Nothing
        idArray = Split(IPAddressFilter, ",")
        For z = 0 To UBound(idArray)
            StartTime = Date.Now
            Do While StartTime <= Date.Now
                ' IP address entries are passed whole.
                rsf.Open("EXEC lfdeleteloginsbyipaddress '" & Replace(idArray(z), "'", "''") & "'", cn)
                StartTime = tz.ToLocalTime(rsf.Fields(0).Value)
                rsf.Close()
            Loop
        Next
        ' Delete logs without agent reference
        idArray = Nothing
        ' GROUP BY yields each distinct Agent value in lfLogs once, so each agent is checked only
        ' once.
        rsf.Open("select Agent from lfLogs group by Agent", cn)
        Do While (Not rsf.EOF) And (Not rsf.BOF)
            ' Logs are deleted only when AgentExists returns exactly 0.
            If AgentExists(rsf.Fields(0).Value) = 0 Then
                DeleteLogsWithoutAgents(rsf.Fields(0).Value)
            End If
            ' MoveNext advances until EOF ends the loop. Deleting through other calls does not
            ' change this already-open recordset.
            rsf.MoveNext()
        Loop
        rsf = Nothing
        ' The connection is closed only after every procedure call and the agent scan have
        ' finished.
        cn.Close()
        cn = Nothing
        DeleteByFilter = Left(DateAdd("d", 1, Now), InStr(DateAdd("d", 1, Now), " ") - 1)
    End Function

End Class
