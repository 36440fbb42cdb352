Option Strict Off
Option Explicit On


Imports System.Data.SqlClient
Imports System.Timers
Imports System.ServiceProcess
Imports System.Diagnostics
Imports System.Security.Principal

Partial Public Class lfController
    Inherits System.ServiceProcess.ServiceBase

    ''' <summary>
    ''' Builds and sends a login alert for new lfLogins rows whose ID lies between the alert's
    ''' LastProcessed value and the current last logon ID. The alert's own lfAlerts row supplies the
    ''' filters. They become optional joins and where conditions on a joined select, whose rows are
    ''' read oldest first and turned into detail blocks. When blocks exist and the hit count reaches
    ''' intLogCount, Messages creates a ticket, then an email is sent and an optional script runs.
    ''' In both outcomes the alert row's LastRun, NextRun and LastProcessed are then updated.
    ''' </summary>
    Private Function GenerateAlertType2(ByRef intID As Integer, ByRef strName As String, ByRef intSuppression As Integer, ByRef strEMail As String, ByRef intLastProcessed As Long, ByRef intOwnerID As Integer, ByRef intSeverity As Short, ByRef strAlertCategory As String, ByRef strColor As String, ByRef intLogCount As Integer, ByRef strCommand As String)

        'Date stuff
        Dim lngLastLogonID As Long

        'recordset stuff
        Dim cnAlert As Object 'ADODB.Connection
        ' Holds the IndexNumber of the last counted row. It starts at 0 and is compared with each
        ' new row to merge adjacent repeats into one detail block.
        Dim LngThisID As Long

        'summary stuff
        Dim intCount As Integer
        Dim strFullDetail As String
        Dim intTicket As Integer

        ' 1 when the current row starts a new detail block, 0 when it repeats the previous row's
        ' IndexNumber.
        Dim intStartField As Short

        Dim strRecConnection As String

        Dim intAccountType As Short
        Dim strBaseDN As String

        Dim intCurrentField As Short

        Dim strSiteRoot As String

        Dim strSortOrder As String

        Dim strSQLFields As String
        ' First collects only the extra lfGUID joins that the filters need, then is reused for the
        ' full query text.
        Dim strRecConnection2 As String

        ' Collects the filter conditions, each starting with " and ". The ID window is later
        ' placed in front of them.
        Dim strGUID As String

        ' Match mode per lfAlerts column index. 0 compares text exactly with quotes doubled and
        ' skips empty values. 1 compares a number unquoted and skips 0. 2 uses LIKE '%value', so
        ' the stored text must match the end of the column; for example "OU=Sales,DC=example"
        ' matches "CN=Ann,OU=Sales,DC=example".
        Dim arrIntField(18) As Short
        arrIntField(0) = 1 'lfLogins.IterationNumber,
        arrIntField(1) = 1 'lfLogins.SOrF,
        arrIntField(2) = 1 'lfLogins.EventID,
        arrIntField(3) = 0 'lfLogins.TimeGenerated,
        arrIntField(4) = 0 'lfLimited.Type,
        arrIntField(5) = 0 'lfString.Client,
        arrIntField(6) = 0 'lfString.ClientDomain,
        arrIntField(7) = 2 'lfDN.ClientDN,
        arrIntField(8) = 0 'lfString.Computer,
        arrIntField(9) = 0 'lfLimited.ComputerDomain,
        arrIntField(10) = 0 'lfDN.ComputerDN,
        arrIntField(11) = 2 'lfString.Param,
        arrIntField(12) = 1 'lfLogins.ParamType,
        arrIntField(13) = 1 'lfLogins.Attribute,
        arrIntField(14) = 0 'lfLogins.ParamGUID,
        arrIntField(15) = 0 'lfString.ParamDN,
        arrIntField(16) = 2 'lfLogins.IPaddress
        arrIntField(17) = 0 ' ID - not normal column
        arrIntField(18) = 0

        ' Column expression per lfAlerts index. The aliases e, i and l exist in the query only
        ' when the matching GUID filter adds its join below.
        Dim arrStrFields(19) As String
        arrStrFields(0) = "a.[SorF]" 'lfLogins.IterationNumber,
        arrStrFields(1) = "a.[EventID]" 'lfLogins.SOrF,
        arrStrFields(2) = "a.[Agent]" 'lfLogins.EventID,
        arrStrFields(3) = "b.[String]" 'lfTable.AlertTable,
        arrStrFields(4) = "c.[String]" 'lfLimited.Type,
        arrStrFields(5) = "d.[String]" 'lfString.Client,
        arrStrFields(6) = "e.[String]" 'lfGUID.ClientDomain,
        arrStrFields(7) = "f.[String]" 'lfGUID.Client(GUID)
        arrStrFields(8) = "g.[String]" 'lfDN.ClientDN,
        arrStrFields(9) = "h.[String]" 'lfString.Computer,
        arrStrFields(10) = "i.[String]" 'lfLimited.ComputerDomain,
        arrStrFields(11) = "j.[String]" 'lfGUID.Computer(GUID)
        arrStrFields(12) = "a.[TargetObjectType]"
        arrStrFields(13) = "a.[Attribute]"
        arrStrFields(14) = "k.[String]"
        arrStrFields(15) = "l.[String]" 'lfGUID.Param(GUID)
        arrStrFields(16) = "m.[String]" 'lfDN.ParamDN,
        arrStrFields(17) = "p.[String]"
        arrStrFields(18) = "q.[String]" 'lfString.IPaddress
        arrStrFields(19) = "q.[String]" 'lfString.IPaddress

        ' The account's Control value decides whether rows bypass the BaseDN check in the loop.
        ' Values 0, 1 and 4 count every row.
        intAccountType = GetAccountInfo(intOwnerID, "Control")
        strBaseDN = GetAccountInfo(intOwnerID, "BaseDN")
        ' The upper ID bound is fixed now, so rows written during this run wait for the next run
        ' once LastProcessed is set to it.
        lngLastLogonID = GetLastLogonID()
        cnAlert = CreateObject("ADODB.Connection")

        cnAlert.Open(DSN)
        Try

        Dim rs As Object 'ADODB.Recordset
        rs = CreateObject("ADODB.Recordset")

        strSiteRoot = GetSystem("WebServer")
        If (InStr(1, strSiteRoot, "https://", vbTextCompare) = 0) And (InStr(1, strSiteRoot, "http://", vbTextCompare) = 0) Then
            ' the Webserver string is missing the prefix - add it in
            strSiteRoot = "http://" & strSiteRoot
        End If

        'used to be full table select
        strSQLFields = "select a.[IndexNumber], a.[SorF], a.[EventID], a.[TimeGenerated], b.[String], c.[String], d.[String], f.[String], g.[String], h.[String], j.[String], k.[String], m.[String], '', '', '', a.[ID], q.[String] " & _
        "from lfLogins a inner join lfLimited b on a.[Type] = b.[ID] inner join lfString c on a.[Client] = c.[ID] inner join lfString d on a.[ClientDomain] = d.[ID]" & _
        " inner join lfDN f on a.[ClientDN] = f.[ID]" & _
        " inner join lfString g on a.[Computer] = g.[ID] inner join lfLimited h on a.[ComputerDomain] = h.[ID]" & _
        " inner join lfDN j on a.[ComputerDN] = j.[ID] inner join lfString k on a.[Param] = k.[ID]" & _
        " inner join lfDN m on a.[ParamDN] = m.[ID] inner join lfString q on a.[IPAddress] = q.[ID]"

        ' Rows are ordered by TimeGenerated alone, so ties come back in whatever order the
        ' database returns them, which decides which repeated rows sit next to each other.
        strSortOrder = " order by a.[TimeGenerated] asc"


        ' Column positions here drive the filter loop: 0 SorF, 1 EventID, 2 Agent, 3 Description,
        ' 4 to 7 client fields, 8 to 11 target fields, 14 to 16 parameter fields and 18 IPAddress.
        ' Position 17 is an empty placeholder.
        strRecConnection = "select a.[SorF], a.[EventID], a.[Agent], a.[Description], a.[Client], a.[ClientDomain], a.[ClientGUID], " & _
        "a.[ClientDN], a.[Target], a.[TargetDomain], a.[TargetGUID], a.[TargetDN], a.[TargetObjectType], a.[Attribute], a.[Param]," & _
        " a.[ParamGUID], a.[ParamDN], '', a.[IPAddress] from lfAlerts a where a.[ID] = " & intID

        rs.Open(strRecConnection, cnAlert)
        If Not rs.BOF And Not rs.EOF Then
            For intCurrentField = 0 To 18
                ' TargetObjectType, Attribute and the placeholder column are never turned into
                ' filters.
                If intCurrentField <> 12 And intCurrentField <> 13 And intCurrentField <> 17 Then
                    If arrIntField(intCurrentField) = 0 Then

                        If rs.Fields(intCurrentField).Value <> "" Then
                            strGUID = strGUID & " and " & arrStrFields(intCurrentField) & " = '" & (Replace(rs.Fields(intCurrentField).Value, "'", "''")) & "'"
                            ' A GUID filter names an alias that the base select does not join, so
                            ' its join is added here only when that filter is used.
                            If intCurrentField = 6 Then
                                strRecConnection2 = strRecConnection2 & " inner join lfGUID e on a.[ClientGUID] = e.[ID]"
                            ElseIf intCurrentField = 10 Then
                                strRecConnection2 = strRecConnection2 & " inner join lfGUID i on a.[ComputerGUID] = i.[ID]"
                            ElseIf intCurrentField = 15 Then
                                strRecConnection2 = strRecConnection2 & " inner join lfGUID l on a.[ParamGUID] = l.[ID]"
                            End If

                        End If
                    ElseIf arrIntField(intCurrentField) = 1 Then
                        ' Numeric filter values go into the SQL unquoted, as read from the alert
                        ' row.
                        If rs.Fields(intCurrentField).Value <> 0 Then
                            strGUID = strGUID & " and " & arrStrFields(intCurrentField) & " = "
                            strGUID = strGUID & rs.Fields(intCurrentField).Value
                        End If
                    Else
                        If rs.Fields(intCurrentField).Value <> "" Then
                            strGUID = strGUID & " and " & arrStrFields(intCurrentField) & " LIKE '%" & (Replace(rs.Fields(intCurrentField).Value, "'", "''")) & "'"
                        End If
                    End If
                End If
            Next intCurrentField
        End If
        rs.Close()

        ' The window excludes LastProcessed and includes the new bound, so back-to-back runs
        ' neither repeat nor skip IDs. GetConditionsString adds its conditions after the column
        ' filters.
        strGUID = " where a.[ID] > " & intLastProcessed & " and a.[ID] <= " & lngLastLogonID & strGUID & GetConditionsString(intID)

        ' The optional joins must come before the where clause, which is why they were kept apart
        ' from the conditions.
        strRecConnection2 = strSQLFields & strRecConnection2 & strGUID & strSortOrder

        rs.Open(strRecConnection2, cnAlert)


        Do While Not rs.EOF And Not rs.BOF

            'Do rest of fields
            If ((intAccountType = 0) Or (intAccountType = 1) Or (intAccountType = 4)) Or (strBaseDN = "") Or (InStr(1, rs.Fields(7).Value, strBaseDN, vbTextCompare) > 0) Or (InStr(1, rs.Fields(10).Value, strBaseDN, vbTextCompare) > 0) Or (InStr(1, rs.Fields(12).Value, strBaseDN, vbTextCompare) > 0) Or (InStr(1, rs.Fields(15).Value, strBaseDN, vbTextCompare) > 0) Then
                ' Reached when the control value is 0, 1 or 4, when the account has no BaseDN, or
                ' when its BaseDN appears, ignoring case, in the client, computer or parameter DN.
                ' Other rows are skipped without counting.
                intCount = intCount + 1
                Dim strEventType As String
                ' SorF 8 is shown as Success and every other value as Fail.
                If rs.Fields(1).Value = 8 Then
                    strEventType = "Success"
                Else
                    strEventType = "Fail"
                End If

                ' Only adjacent rows are compared. A run of rows with the same IndexNumber gives
                ' one detail block, yet each row adds to intCount. Because LngThisID starts at 0,
                ' the first counted row gets a block unless its IndexNumber is 0.
                If LngThisID = rs.Fields((0)).Value Then
                    intStartField = 0
                Else
                    intStartField = 1
                    If strFullDetail <> "" Then
                        strFullDetail = strFullDetail & vbCrLf
                    End If
                End If

                If intStartField = 1 Then
                    'now build detail
                    strFullDetail = strFullDetail & "Full Details: " & strSiteRoot & GetSystem("LogClarityLocation") & "detail2.asp?id=" & rs.Fields((16)).Value & vbCrLf
                    strFullDetail = strFullDetail & "Type: " & strEventType & vbCrLf
                    strFullDetail = strFullDetail & "Event ID " & rs.Fields((2)).Value & vbCrLf
                    ' Shifts by TimeZone plus the DST offset in hours. For example, -5 and 1 move
                    ' 10:00 to 06:00.
                    strFullDetail = strFullDetail & "Time: " & DateAdd("h", GetAccountInfo(intOwnerID, "TimeZone") + GetDSTOffset(intOwnerID), rs.Fields(3).Value) & vbCrLf
                    strFullDetail = strFullDetail & "Description: " & rs.Fields((4)).Value & vbCrLf
                    ' Shown as domain\name, with the domain from column 6 and the name from column
                    ' 5.
                    strFullDetail = strFullDetail & "Client: " & rs.Fields((6)).Value & "\" & rs.Fields((5)).Value & vbCrLf
                    strFullDetail = strFullDetail & "Target: " & rs.Fields((9)).Value & "\" & rs.Fields((8)).Value & vbCrLf
                    strFullDetail = strFullDetail & "IP Address: " & rs.Fields((17)).Value & vbCrLf
                    strFullDetail = strFullDetail & "Parameter: " & rs.Fields((11)).Value & vbCrLf
                End If

                LngThisID = rs.Fields((0)).Value
            End If

            rs.MoveNext()
        Loop
        rs.Close()


        ' With no blocks, the run still moves LastProcessed to the bound so the same IDs are not
        ' scanned again.
        If strFullDetail = "" Then

            rs.Open("update lfAlerts set LastRun = GETDATE(),NextRun = '" & DateAdd("n", intSuppression, Now) & "',LastProcessed = " & lngLastLogonID & " where ID = " & intID, cnAlert)

        Else

            strFullDetail = "Go to Alert Configuration & Description: " & strSiteRoot & GetSystem("LogClarityLocation") & "alertmanage.asp?id=" & intID & vbCrLf & vbCrLf & strFullDetail


            ' Below the threshold nothing is sent, yet LastProcessed still advances. With
            ' intLogCount 3 and 2 hits, those entries are not reported later.
            If intCount >= intLogCount Then

                'call Messages function to create ticket and retrieve ticket number

                Dim strTempFullDetail As String
                strTempFullDetail = "Alert Message Summary: " & intCount & " event(s) occurred within " & intSuppression & " minute(s). Links below indicate the quantity of unique events that occurred based on the alert settings and the interval set for the alert. To reduce the number of alert messages for this event you may increase the interval for this alert within the alert set up area." & vbCrLf & vbCrLf & strFullDetail
                ' create alert ticket for web based display
                Try
                    ' intTicket is passed as 0 when no address is set and as 3 otherwise. A
                    ' failure in Messages is ignored.
                    If Trim(strEMail) = "" Then
                        strVKey = Messages(intOwnerID, "Alert Triggered: " & strName, strTempFullDetail, intSeverity, strAlertCategory, strColor, intTicket)
                    Else
                        intTicket = 3
                        strVKey = Messages(intOwnerID, "Alert Triggered: " & strName, strTempFullDetail, intSeverity, strAlertCategory, strColor, intTicket)
                    End If
                Catch exception As Exception
                End Try

                ' strVKey is not declared locally, so the link reads the class member that
                ' Messages sets. Each later line is prepended, giving the order ticket number,
                ' summary, alert manager link, configuration link, then the details.
                strFullDetail = "Go to Alert Manager: " & strSiteRoot & GetSystem("LogClarityLocation") & "alertdetail.asp?key=" & strVKey & vbCrLf & vbCrLf & strFullDetail


                strFullDetail = "Alert Message Summary: " & intCount & " event(s) occurred within " & intSuppression & " minute(s). Links below indicate the quantity of unique events that occurred based on the alert settings and the interval set for the alert. To reduce the number of alert messages for this event you may increase the interval for this alert within the alert set up area." & vbCrLf & vbCrLf & strFullDetail


                strFullDetail = "Ticket Number: " & intTicket & vbCrLf & vbCrLf & strFullDetail

                ' A failed send is ignored, so the script and the update below still run.
                Try
                    EmailSend(strEMail, "Alert Triggered: " & strName, strFullDetail, 2)
                Catch exception As Exception
                End Try

                'run the command line

                Try
                    ' strCommand is the whole argument string for cscript.exe. The process is
                    ' started and not waited on.
                    If strCommand <> "" Then
                        System.Diagnostics.Process.Start("cscript.exe", strCommand)
                    End If
                Catch exception As Exception

                End Try

            End If
            ' Runs whether or not the hit threshold was met.
            rs.Open("update lfAlerts set LastRun = GETDATE(),NextRun = '" & DateAdd("n", intSuppression, Now) & "',LastProcessed = " & lngLastLogonID & " where ID = " & intID, cnAlert)

        End If
        rs = Nothing

        Finally
        ' The Finally block closes the connection even when a query throws.
        cnAlert.Close()
        cnAlert = Nothing
        End Try

    End Function

End Class
