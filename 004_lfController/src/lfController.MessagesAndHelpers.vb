' Helpers for a Windows service class that mostly read and write a SQL Server database through
' late-bound ADODB objects, each opening and closing its own connection from the shared DSN.
' Messages stores an alert row and hands back its generated key, Debug2 logs a string,
' GetAdvancedQuery reads a stored string by numeric ID and SQLDBCheck reports whether a named
' database exists. MakeQuery rewrites SQL text to carry a new lower time bound and an optional row
' limit. GetIPAddress builds an address from registry settings and a web response, which RefreshIP
' writes to lfSystem, while StopGrooming moves the shared dtStep fields to the next midnight.
Imports System.IO
Imports System.ServiceProcess
Imports System.Configuration.Install
Imports microsoft.win32
Imports System.Runtime.InteropServices
Imports System.Data
Imports System.Data.Odbc
Imports System.Data.SqlClient

Partial Public Class lfController
	Inherits System.ServiceProcess.ServiceBase

    ''' <summary>
    ''' Inserts one alert row and returns a GUID-based key stored in its VKey column. The incoming
    ''' intAlertID is written as the Acknowledged value, and on return it holds the highest ID in
    ''' lfMessages, or its input value if that table is empty.
    ''' </summary>
    Private Function Messages(ByVal intTo As Integer, ByVal strSubject As String, ByVal strBody As String, ByRef intSeverity As Short, ByRef strAlertCategory As String, ByRef strColor As String, ByRef intAlertID As Integer) As String

        Dim cnn As Object
        cnn = CreateObject("ADODB.Connection")
        cnn.Open(DSN)
        Dim rs As Object
        rs = CreateObject("ADODB.Recordset")
        Dim SQLString As Object
        Dim vHash As Object
        SQLString = "select NEWID()"
        rs.Open(SQLString, cnn)
        ' NEWID yields a GUID; any braces are stripped so the key is the bare hyphenated text.
        vHash = Replace(Replace(rs.Fields(0).Value, "{", ""), "}", "")
        rs.Close()
        ' The body is cut to 4000 characters before quotes are doubled.
        strBody = Left(strBody, 4000)

        ' An Acknowledged value of 10 replaces earlier rows with the same subject and category
        ' that also carry 10, so a repeat alert leaves one row instead of piling up.
        If intAlertID = 10 Then
            SQLString = "delete from lfmessages where Subject = '" & Replace(strSubject, "'", "''") & "' and AlertCategory = '" & Replace(strAlertCategory, "'", "''") & "' and Acknowledged = 10"
            rs.Open(SQLString, cnn)
        End If

        ' Text values have single quotes doubled for the SQL literal; AcknowledgedTS,
        ' AcknowledgedBy and EmailSend start at 0, and the timestamp is taken in UTC on the
        ' server.
        SQLString = "INSERT INTO lfMessages(OwnerID,TimeStamp,Subject,Message,VKey,Acknowledged,AcknowledgedTS,AcknowledgedBy,Severity,AlertCategory,Color,EmailSend) VALUES(" & intTo & ",GETUTCDATE(),'" & Replace(strSubject, "'", "''") & "','" & Replace(strBody, "'", "''") & "','" & vHash & "'," & intAlertID & ",0,0," & intSeverity & ",'" & Replace(strAlertCategory, "'", "''") & "','" & Replace(strColor, "'", "''") & "',0)"
        rs.Open(SQLString, cnn)

        SQLString = "select top 1 ID from lfMessages order by ID desc"
        rs.Open(SQLString, cnn)

        If Not rs.BOF And Not rs.EOF Then
            intAlertID = rs.Fields(0).Value
        End If

        rs.Close()
        rs = Nothing
        cnn.Close()
        cnn = Nothing
        Messages = vHash

    End Function

    ''' <summary>
    ''' Writes one row to the Debug table per call; nothing is returned.
    ''' </summary>
    Private Function Debug2(ByVal strString As String)

        Dim cnn As Object
        cnn = CreateObject("ADODB.Connection")
        Dim strDSN As String
        strDSN = DSN
        cnn.Open(strDSN)
        Dim rs As Object
        rs = CreateObject("ADODB.Recordset")
        rs.Open("INSERT INTO Debug (string) values('" & Replace(strString, "'", "''") & "')", cnn)

        cnn.Close()
        rs = Nothing
        cnn = Nothing

    End Function

    Private Function GetAdvancedQuery(ByVal strString As String) As String
        Dim cnn As Object
        cnn = CreateObject("ADODB.Connection")
        Dim strDSN As String
        strDSN = DSN
        cnn.Open(strDSN)
        Dim rs As Object
        Dim strSQL As String
        Dim strReturn As String
        rs = CreateObject("ADODB.Recordset")
        ' Val reads the leading number of the text, so "12abc" looks up ID 12 and non-numeric text
        ' looks up ID 0.
        rs.Open("select String from lfMessage where ID = " & Val(strString), cnn)
        strReturn = rs.Fields(0).Value

        rs.Close()
        cnn.Close()
        rs = Nothing
        cnn = Nothing
        GetAdvancedQuery = strReturn
    End Function

    ''' <summary>
    ''' Points a stored query at a new start time: an existing lower bound gets its value replaced,
    ''' otherwise one is inserted, any upper bound is dropped, and a nonzero strMaxResults adds a
    ''' TOP limit.
    ''' </summary>
    Public Function MakeQuery(ByVal strQuery As String, ByVal strNewTime As String, ByVal strMaxResults As String) As String
        Dim strReturnString As String
        strReturnString = strQuery
        ' Check to see if there is a time clause in the query                          
        ' Example:      where (a.[TimeGenerated] >= '<< TimeCriteria >>' and e.Name = 'Application') and (h.InsertionString like 'Unable to share files%')
        ' It is necessary to get rid of everything before and including a.[TimeGenerated] >= '  
        Dim strTemp As String

        If InStr(strQuery, "a.[TimeGenerated] >= '") > 0 Then
            ' The marker is 22 characters long, so adding 21 to its position keeps everything
            ' through its opening quote.
            strTemp = Left(strQuery, InStr(strQuery, "a.[TimeGenerated] >= '") + 21)
            strQuery = Right(strQuery, Len(strQuery) - Len(strTemp))
            ' Drops the old value up to, but not including, its closing quote; for example
            ' "a.[TimeGenerated] >= '<< TimeCriteria >>' and" with new time T becomes
            ' "a.[TimeGenerated] >= 'T' and".
            strQuery = Right(strQuery, Len(strQuery) - InStr(strQuery, "'") + 1) 'removes 
            strQuery = strTemp & strNewTime & strQuery

        ElseIf InStr(strQuery, " where ") > 0 Then
            ' Replace touches every " where " in the text, so each one gains the time condition.
            strQuery = Replace(strQuery, " where ", " where a.[TimeGenerated] >= '" & strNewTime & "' and ")
        Else
            ' With neither a time clause, " where " nor " order by ", this Replace finds nothing
            ' and the query keeps no time bound.
            strQuery = Replace(strQuery, " order by ", " where a.[TimeGenerated] >= '" & strNewTime & "' order by ")
        End If

        ' Check to see if there is a "time later than" clause in the query
        If InStr(strQuery, " and a.[TimeGenerated] <= '") > 0 Then
            ' strTemp keeps the text before the 27-character upper-bound marker; the next two
            ' steps cut the marker and its quoted value, so the bound is removed entirely.
            strTemp = Left(strQuery, InStr(strQuery, " and a.[TimeGenerated] <= '") - 1)
            ' Get rid of anything in the variable (now at the beginning of the SQL String) except for the "and a.[TimeGenerated] <= '" clause
            strQuery = Right(strQuery, Len(strQuery) - Len(strTemp) - 27)
            strQuery = Right(strQuery, Len(strQuery) - InStr(strQuery, "'"))
            strQuery = strTemp & strQuery
        End If

        If strMaxResults <> "" And strMaxResults <> "0" Then
            ' Assumes the query starts with the 7 characters "select ", so "select a.x ..." with
            ' "50" becomes "select top 50 a.x ...".
            MakeQuery = "select top " & strMaxResults & " " & Right(strQuery, Len(strQuery) - 7)
        Else
            MakeQuery = strQuery
        End If

    End Function

    ''' <summary>
    ''' Returns 1 when db_id finds the named database and 0 otherwise, including when no row comes
    ''' back.
    ''' </summary>
    Public Function SQLDBCheck(ByVal strDB As String) As Short
        Dim cnn As Object
        Dim rs As Object
        Dim strVerifyDBSQL As String
        'First Verify the database actually exists.
        cnn = CreateObject("ADODB.Connection")
        Dim strDSN As String
        strDSN = DSN
        cnn.Open(strDSN)
        rs = CreateObject("ADODB.Recordset")
        rs.Open("if db_id('" & Replace(strDB, "'", "''") & "') is null select 0 else select 1", cnn)
        If Not rs.BOF And Not rs.EOF Then
            SQLDBCheck = rs.Fields(0).Value
        Else
            SQLDBCheck = 0
        End If
        rs.Close()
        cnn.Close()
        rs = Nothing
        cnn = Nothing

    End Function

    Private Function GetIPAddress() As String
        Dim IPAddress As String
        Dim Reg As Microsoft.Win32.RegistryKey
        Try
            ' A failed open leaves Reg as Nothing, which skips the registry reads below.
            Reg = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\Log Fidelity", True)
        Catch excep As Exception
            'Subkey doesn't exist if installed via VB
        End Try

        Dim VarOptional As String
        Dim VarScheme As String
        Dim VarPort As String
        Dim VarPageLoad As String
        If Not IsNothing(Reg) Then
            Try
                VarOptional = Reg.GetValue("Ping")
                VarScheme = Reg.GetValue("Https")
                VarPort = Reg.GetValue("Port")
            Catch excep As Exception
            End Try
            Reg.Close()
            Reg = Nothing
        End If

        If VarOptional <> "" Then
            Try
                Dim urlRequest As System.Net.WebRequest = System.Net.WebRequest.Create(VarOptional)
                Dim urlResponse As System.Net.WebResponse = urlRequest.GetResponse()
                Dim sr As New System.IO.StreamReader(urlResponse.GetResponseStream())
                VarPageLoad = sr.ReadToEnd
                urlRequest = Nothing
                urlResponse = Nothing
                sr = Nothing
            Catch excep As System.UriFormatException
                Dim x As System.UriFormatException = CType(excep, System.UriFormatException)
                VarPageLoad = "Error"
            Catch excep As System.Net.WebException
                Dim e As System.Net.WebException = CType(excep, System.Net.WebException)
                VarPageLoad = "Error"
            Catch excep As Exception
                Dim e As Exception = excep
                VarPageLoad = "Error"
            Finally
                If VarPageLoad <> "Error" Then
                    IPAddress = VarPageLoad
                End If
            End Try

            If VarScheme <> "" Then
                IPAddress = VarScheme & IPAddress
            End If

            If VarPort <> "" Then
                IPAddress = IPAddress & ":" & VarPort
            End If
        End If


        Return IPAddress
    End Function

    ''' <summary>
    ''' Every dtStep field is set to midnight at the start of the next day, so no step is due before
    ''' then.
    ''' </summary>
    Private Function StopGrooming()

        'Set the initial run so the services don't start immediately after.
        dtStepA = DateAdd(DateInterval.Day, 1, Now).Date
        dtStepA2 = DateAdd(DateInterval.Day, 1, Now).Date
        dtStepB = DateAdd(DateInterval.Day, 1, Now).Date
        dtStepC = DateAdd(DateInterval.Day, 1, Now).Date
        dtStepD = DateAdd(DateInterval.Day, 1, Now).Date
        dtStep1 = DateAdd(DateInterval.Day, 1, Now).Date
        dtStep2 = DateAdd(DateInterval.Day, 1, Now).Date
        dtStep3 = DateAdd(DateInterval.Day, 1, Now).Date
        dtStep4 = DateAdd(DateInterval.Day, 1, Now).Date
        dtStep5 = DateAdd(DateInterval.Day, 1, Now).Date
        dtStep6 = DateAdd(DateInterval.Day, 1, Now).Date
        dtStep6B = DateAdd(DateInterval.Day, 1, Now).Date
        dtStep7 = DateAdd(DateInterval.Day, 1, Now).Date
        dtStep8 = DateAdd(DateInterval.Day, 1, Now).Date
        dtStep9 = DateAdd(DateInterval.Day, 1, Now).Date

    End Function

    Private Function RefreshIP() As Date
        Dim IPAddress As String = GetIPAddress()
        Dim cnn As Object
        Dim rs As Object

        ' The update has no WHERE clause, so every lfSystem row gets the same WebServer value; an
        ' empty address leaves the table untouched.
        If IPAddress <> "" Then
            Dim strSQL As String

            cnn = CreateObject("ADODB.Connection")
            cnn.Open(DSN)
            rs = CreateObject("ADODB.Recordset")
            strSQL = "update lfSystem set WebServer = '" & Replace(IPAddress, "'", "''") & "'"
            rs.Open(strSQL, cnn)
            cnn.Close()

        End If
        rs = Nothing
        cnn = Nothing
        ' The result is always five minutes ahead of now, whether or not the update ran.
        Return DateAdd(DateInterval.Minute, 5, Now)
    End Function

End Class
