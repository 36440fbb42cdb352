' Builds the plain-text body of one "top 5" summary for the service's web UI. GetResults reads the
' comma-delimited exclusion lists from the lfFilter row whose Type is Interface. It then writes a
' heading with a "View All" link and runs one statistics query, appending up to five ranked
' "domain\name: count" lines and skipping any name held in the matching exclusion list. One ADO
' connection opened from DSN serves both queries, and one Recordset object is closed after the
' filter read and reopened for the statistics query. The Finally block closes whichever of the two
' is still open if a step throws.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic
Imports System
Imports System.Configuration.Install
Imports System.ServiceProcess
Imports System.Data.OleDb
Imports System.Web
Partial Public Class lfController
    Inherits System.ServiceProcess.ServiceBase

#Region " Data Retreival "

#End Region

#Region " WebUI "

    ''' <summary>
    ''' intType picks both the heading and the query (0 to 13 are handled), and strBaseDN limits
    ''' results to DNs ending in that value. The returned Object is the heading plus ranked lines,
    ''' separated by vbCrLf.
    ''' </summary>
    Private Function GetResults(ByVal intType As Short, ByVal strBaseDN As String) As Object
        Dim adoExHistory As Object
        Dim adoRS As Object
        Dim i As Object
        Dim strOutput As Object
        Dim strEventIDFiltersDB As String
        Dim strMessageFiltersDB As String
        Dim strTargetFiltersDB As String
        Dim strClientLoginsDB As String
        Dim strComputersDB As String
        Dim strIPAddressesDB As String
        Dim strAttributesDB As String
        Dim strSQL As Object
        Dim strServerURL As String

        ' Every "--" is removed from the base DN before it is placed inside the LIKE clause below.
        strBaseDN = Replace(strBaseDN, "--", "")

        strServerURL = GetSystem("WebServer")

        If InStr(1, strServerURL, "https://", vbTextCompare) = False And InStr(1, strServerURL, "http://", vbTextCompare) = False Then
            strServerURL = "http://" & strServerURL
        End If

        adoExHistory = CreateObject("ADODB.Connection")
        Try
        adoExHistory.Open(DSN)
        adoRS = CreateObject("ADODB.Recordset")
        ' Only the first row is read. If several rows have Type = 'Interface', the others are
        ' ignored.
        adoRS.Open("SELECT EventIDFilter,ClientFilter,TargetFilter,ClientLoginFilter,ComputerFilter,IPAddressFilter,AttributeFilter FROM lfFilter WHERE Type = 'Interface'", adoExHistory)
        ' On an empty result, every filter string stays Nothing. InStr on a Nothing string returns
        ' 0, so nothing is excluded later.
        If Not (adoRS.BOF) And Not (adoRS.EOF) Then
            strEventIDFiltersDB = adoRS.Fields(0).Value
            strMessageFiltersDB = adoRS.Fields(1).Value
            strTargetFiltersDB = adoRS.Fields(2).Value
            strClientLoginsDB = adoRS.Fields(3).Value
            ' All "$" characters are stripped from the computer list, so an entry such as "PC01$"
            ' is compared as "PC01" against the statistics names.
            strComputersDB = Replace(adoRS.Fields(4).Value, "$", "")
            strIPAddressesDB = adoRS.Fields(5).Value
            strAttributesDB = adoRS.Fields(6).Value
        End If
        ' The Recordset must be closed here because the same object is reopened with the
        ' statistics query further down.
        adoRS.Close()

        ' Each heading ends with a link built from the server URL, the LogClarityLocation setting
        ' and the same Type number, so list.asp receives the type that produced this summary.
        If intType = 0 Then
            strOutput = "Top 5 Users Editing Objects Last 24 Hours" & vbCrLf & "View All: " & strServerURL & GetSystem("LogClarityLocation") & "list.asp?Type=" & intType & vbCrLf
        ElseIf intType = 1 Then
            strOutput = "Top 5 Users Editing Objects Last 7 Days" & vbCrLf & "View All: " & strServerURL & GetSystem("LogClarityLocation") & "list.asp?Type=" & intType & vbCrLf
        ElseIf intType = 2 Then
            strOutput = "Top 5 Objects Edited Last 24 Hours" & vbCrLf & "View All: " & strServerURL & GetSystem("LogClarityLocation") & "list.asp?Type=" & intType & vbCrLf
        ElseIf intType = 3 Then
            strOutput = "Top 5 Objects Edited Last 7 Days" & vbCrLf & "View All: " & strServerURL & GetSystem("LogClarityLocation") & "list.asp?Type=" & intType & vbCrLf
        ElseIf intType = 4 Then
            strOutput = "Top 5 Account Lockouts Last 24 Hours" & vbCrLf & "View All: " & strServerURL & GetSystem("LogClarityLocation") & "list.asp?Type=" & intType & vbCrLf
        ElseIf intType = 5 Then
            strOutput = "Top 5 Account Lockouts Last 7 Days" & vbCrLf & "View All: " & strServerURL & GetSystem("LogClarityLocation") & "list.asp?Type=" & intType & vbCrLf
        ElseIf intType = 6 Then
            strOutput = "Top 5 Successful Logons By User Last 24 Hours" & vbCrLf & "View All: " & strServerURL & GetSystem("LogClarityLocation") & "list.asp?Type=" & intType & vbCrLf
        ElseIf intType = 7 Then
            strOutput = "Top 5 Successful Logons Last 7 Days" & vbCrLf & "View All: " & strServerURL & GetSystem("LogClarityLocation") & "list.asp?Type=" & intType & vbCrLf
        ElseIf intType = 8 Then
            strOutput = "Top 5 Failed Logons By User Last 24 Hours" & vbCrLf & "View All: " & strServerURL & GetSystem("LogClarityLocation") & "list.asp?Type=" & intType & vbCrLf
        ElseIf intType = 9 Then
            strOutput = "Top 5 Failed Logons By User Last 7 Days" & vbCrLf & "View All: " & strServerURL & GetSystem("LogClarityLocation") & "list.asp?Type=" & intType & vbCrLf
        ElseIf intType = 10 Then
            strOutput = "Top 5 Successful Logons To Computer Last 24 Hours" & vbCrLf & "View All: " & strServerURL & GetSystem("LogClarityLocation") & "list.asp?Type=" & intType & vbCrLf
        ElseIf intType = 11 Then
            strOutput = "Top 5 Successful Logons To Computer Last 7 Days" & vbCrLf & "View All: " & strServerURL & GetSystem("LogClarityLocation") & "list.asp?Type=" & intType & vbCrLf
        ElseIf intType = 12 Then
            strOutput = "Top 5 Failed Logons To Computer Last 24 Hours" & vbCrLf & "View All: " & strServerURL & GetSystem("LogClarityLocation") & "list.asp?Type=" & intType & vbCrLf
        ElseIf intType = 13 Then
            strOutput = "Top 5 Failed Logons To Computer Last 7 Days" & vbCrLf & "View All: " & strServerURL & GetSystem("LogClarityLocation") & "list.asp?Type=" & intType & vbCrLf
        End If

        ' Types 0 to 5 read lfLogStats, and types 6 to 13 read lfLoginStats. Types 6 to 9 resolve
        ' Domain through lfString, while the other ranges use lfLimited. Every query keeps rows
        ' with an empty DNReference and a TStamp later than GETDATE() - 1, ordered by Count
        ' descending.
        If intType < 6 Then
            ' The leading "%" makes this a suffix match: a base DN of "DC=corp,DC=local" matches
            ' "CN=x,OU=y,DC=corp,DC=local". Single quotes are doubled so they stay inside the
            ' string literal.
            strSQL = "select b.[String], c.[String], a.[Count], a.[TStamp] from lfLogStats a inner join lfString b on a.[Name] = b.[ID] inner join lfLimited c on a.[Domain] = c.[ID] inner join lfDN d on a.[DN] = d.[ID] where Type = " & intType & " and a.[DNReference] = '' and d.[String] like '%" & Replace(strBaseDN, "'", "''") & "' and a.[TStamp] > GETDATE() - 1 order by a.[Count] desc"
        ElseIf intType < 10 Then
            strSQL = "select b.[String], c.[String], a.[Count], a.[TStamp] from lfLoginStats a inner join lfString b on a.[Name] = b.[ID] inner join lfString c on a.[Domain] = c.[ID] inner join lfDN d on a.[DN] = d.[ID] where Type = " & intType & " and a.[DNReference] = '' and d.[String] like '%" & Replace(strBaseDN, "'", "''") & "' and a.[TStamp] > GETDATE() - 1 order by a.[Count] desc"
        Else
            strSQL = "select b.[String], c.[String], a.[Count], a.[TStamp] from lfLoginStats a inner join lfString b on a.[Name] = b.[ID] inner join lfLimited c on a.[Domain] = c.[ID] inner join lfDN d on a.[DN] = d.[ID] where Type = " & intType & " and a.[DNReference] = '' and d.[String] like '%" & Replace(strBaseDN, "'", "''") & "' and a.[TStamp] > GETDATE() - 1 order by a.[Count] desc"
        End If


        ' Reuses the Recordset closed above, on the same open connection.
        adoRS.Open(strSQL, adoExHistory)
        ' i is both the printed rank and the stop counter. It starts at 1 and rises only when a
        ' row is written, so skipped rows leave no gap in the numbering.
        i = 1
        If intType < 6 Then
            Do While Not (adoRS.EOF) And Not (adoRS.BOF)
                If intType = 0 Then
                    ' A row is skipped if the filter list contains ",name," or ",domain\name,",
                    ' compared case-insensitively. With a list ",svc1,CORP\admin,", the name
                    ' "admin" in domain CORP is dropped. The first and last entries match only if
                    ' the stored list has a leading and a trailing comma.
                    If InStr(1, strMessageFiltersDB, "," & adoRS.Fields(0).Value & ",", vbTextCompare) = 0 And InStr(1, strMessageFiltersDB, "," & adoRS.Fields(1).Value & "\" & adoRS.Fields(0).Value & ",", vbTextCompare) = 0 Then
                        ' Writes a line in the form "1. CORP\jsmith: 42", using Domain, Name and
                        ' Count from the query.
                        strOutput = strOutput & i & ". " & adoRS.Fields(1).Value & "\" & adoRS.Fields(0).Value & ": " & adoRS.Fields(2).Value & vbCrLf
                        i = i + 1
                    End If
                ElseIf intType = 1 Then 'Editing Objects
                    If InStr(1, strMessageFiltersDB, "," & adoRS.Fields(0).Value & ",", vbTextCompare) = 0 And InStr(1, strMessageFiltersDB, "," & adoRS.Fields(1).Value & "\" & adoRS.Fields(0).Value & ",", vbTextCompare) = 0 Then
                        strOutput = strOutput & i & ". " & adoRS.Fields(1).Value & "\" & adoRS.Fields(0).Value & ": " & adoRS.Fields(2).Value & vbCrLf
                        i = i + 1
                    End If
                ElseIf intType = 2 Then
                    ' Types 2 to 5 check the TargetFilter list, while types 0 and 1 use the
                    ' ClientFilter list held in strMessageFiltersDB.
                    If InStr(1, strTargetFiltersDB, "," & adoRS.Fields(0).Value & ",", vbTextCompare) = 0 And InStr(1, strTargetFiltersDB, "," & adoRS.Fields(1).Value & "\" & adoRS.Fields(0).Value & ",", vbTextCompare) = 0 Then
                        strOutput = strOutput & i & ". " & adoRS.Fields(1).Value & "\" & adoRS.Fields(0).Value & ": " & adoRS.Fields(2).Value & vbCrLf
                        i = i + 1
                    End If
                ElseIf intType = 3 Then 'Editing Objects
                    If InStr(1, strTargetFiltersDB, "," & adoRS.Fields(0).Value & ",", vbTextCompare) = 0 And InStr(1, strTargetFiltersDB, "," & adoRS.Fields(1).Value & "\" & adoRS.Fields(0).Value & ",", vbTextCompare) = 0 Then
                        strOutput = strOutput & i & ". " & adoRS.Fields(1).Value & "\" & adoRS.Fields(0).Value & ": " & adoRS.Fields(2).Value & vbCrLf
                        i = i + 1
                    End If
                ElseIf intType = 4 Then
                    If InStr(1, strTargetFiltersDB, "," & adoRS.Fields(0).Value & ",", vbTextCompare) = 0 And InStr(1, strTargetFiltersDB, "," & adoRS.Fields(1).Value & "\" & adoRS.Fields(0).Value & ",", vbTextCompare) = 0 Then
                        strOutput = strOutput & i & ". " & adoRS.Fields(1).Value & "\" & adoRS.Fields(0).Value & ": " & adoRS.Fields(2).Value & vbCrLf
                        i = i + 1
                    End If
                ElseIf intType = 5 Then
                    If InStr(1, strTargetFiltersDB, "," & adoRS.Fields(0).Value & ",", vbTextCompare) = 0 And InStr(1, strTargetFiltersDB, "," & adoRS.Fields(1).Value & "\" & adoRS.Fields(0).Value & ",", vbTextCompare) = 0 Then
                        strOutput = strOutput & i & ". " & adoRS.Fields(1).Value & "\" & adoRS.Fields(0).Value & ": " & adoRS.Fields(2).Value & vbCrLf
                        i = i + 1
                    End If
                End If
                ' This check runs after every row, written or skipped. Once five lines exist, the
                ' loop ends without moving the cursor, so at most five ranked lines appear.
                If i > 5 Then
                    Exit Do
                End If
                adoRS.MoveNext()
            Loop

        ElseIf intType < 10 Then

            Do While Not (adoRS.EOF) And Not (adoRS.BOF)
                ' Types 6 to 9 share the ClientLoginFilter list with the same ",name," and
                ' ",domain\name," test. All four branches below write the same line format.
                If InStr(1, strClientLoginsDB, "," & adoRS.Fields(0).Value & ",", vbTextCompare) = 0 And InStr(1, strClientLoginsDB, "," & adoRS.Fields(1).Value & "\" & adoRS.Fields(0).Value & ",", vbTextCompare) = 0 Then
                    If intType = 6 Then
                        strOutput = strOutput & i & ". " & adoRS.Fields(1).Value & "\" & adoRS.Fields(0).Value & ": " & adoRS.Fields(2).Value & vbCrLf
                    ElseIf intType = 7 Then
                        strOutput = strOutput & i & ". " & adoRS.Fields(1).Value & "\" & adoRS.Fields(0).Value & ": " & adoRS.Fields(2).Value & vbCrLf
                    ElseIf intType = 8 Then
                        strOutput = strOutput & i & ". " & adoRS.Fields(1).Value & "\" & adoRS.Fields(0).Value & ": " & adoRS.Fields(2).Value & vbCrLf
                    ElseIf intType = 9 Then
                        strOutput = strOutput & i & ". " & adoRS.Fields(1).Value & "\" & adoRS.Fields(0).Value & ": " & adoRS.Fields(2).Value & vbCrLf
                    End If
                    ' The rank advances only inside the filter check, so an excluded user does not
                    ' use up one of the five places.
                    i = i + 1
                End If
                If i > 5 Then
                    Exit Do
                End If
                adoRS.MoveNext()
            Loop

        Else

            Do While Not (adoRS.EOF) And Not (adoRS.BOF)
                ' Types 10 to 13 test against the computer list with "$" already removed. Names
                ' that still contain "$" in the statistics rows therefore do not match entries
                ' that were stored with it.
                If InStr(1, strComputersDB, "," & adoRS.Fields(0).Value & ",", vbTextCompare) = 0 And InStr(1, strComputersDB, "," & adoRS.Fields(1).Value & "\" & adoRS.Fields(0).Value & ",", vbTextCompare) = 0 Then
                    If intType = 10 Then
                        strOutput = strOutput & i & ". " & adoRS.Fields(1).Value & "\" & adoRS.Fields(0).Value & ": " & adoRS.Fields(2).Value & vbCrLf
                    ElseIf intType = 11 Then
                        strOutput = strOutput & i & ". " & adoRS.Fields(1).Value & "\" & adoRS.Fields(0).Value & ": " & adoRS.Fields(2).Value & vbCrLf
                    ElseIf intType = 12 Then
                        strOutput = strOutput & i & ". " & adoRS.Fields(1).Value & "\" & adoRS.Fields(0).Value & ": " & adoRS.Fields(2).Value & vbCrLf
                    ElseIf intType = 13 Then
                        strOutput = strOutput & i & ". " & adoRS.Fields(1).Value & "\" & adoRS.Fields(0).Value & ": " & adoRS.Fields(2).Value & vbCrLf
                    End If
                    i = i + 1
                End If
                If i > 5 Then
                    Exit Do
                End If
                ' The cursor advances only after the five-line check, so the loop stops at EOF or
                ' after the fifth written line, whichever comes first.
                adoRS.MoveNext()

            Loop

        End If
        ' The result is assigned before cleanup, so the text is already set by the time the
        ' objects are closed.
        GetResults = strOutput
        adoRS.Close()
        adoRS = Nothing
        adoExHistory.Close()
        adoExHistory = Nothing
        Finally
            ' State 0 means closed. On the normal path both objects were closed and set to Nothing
            ' above, so these lines act only when an exception left a connection or Recordset
            ' open. If the connection failed to open, adoRS is still Nothing and is skipped.
            If adoRS IsNot Nothing AndAlso adoRS.State <> 0 Then adoRS.Close()
            If adoExHistory IsNot Nothing AndAlso adoExHistory.State <> 0 Then adoExHistory.Close()
        End Try

    End Function


#End Region


End Class
