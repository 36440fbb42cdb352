' Finds strings that appear in recent log rows more often than a configured threshold, quarantines
' each one, and emails an HTML report of pending quarantine entries. WriteServiceAccounts runs
' nine grouped count queries over the last SAWInterval hours and passes each row above
' SAWThreshold to Quarantine. If any row was quarantined, it reads the quarantine messages back
' from lfmessages and builds a table of links into the LogClarity web pages. SAWQueryPair formats
' one query-string pair for those links. A single ADODB connection is shared throughout and
' repointed at another database for the last query, so it is reopened on DSN before the message
' query.
Imports System.Data.SqlClient
Imports lfAPI
Imports System.Runtime.InteropServices
Imports Microsoft.Win32.Registry
Imports Microsoft.Win32.RegistryKey
Imports System.ServiceProcess.ServiceBase
Imports System.ComponentModel
Imports System.Runtime.InteropServices.Marshal
Imports ADODB
Imports System.Web.UI.Page
Imports System.Net
Imports System.Web.Mail

Imports System.Management
Imports CryptoSP

Partial Public Class lfController
    Inherits System.ServiceProcess.ServiceBase

    ''' <summary>
    ''' Takes no arguments and sets no return value; its work is the Quarantine calls and the
    ''' optional email. intColumns is used only as a flag that becomes 1 once any item crosses the
    ''' threshold.
    ''' </summary>
    Function WriteServiceAccounts()
        Dim arrQueries As Array, conn As Object, objRS As Object
        Dim intParam, intColumns As Short, intCount As Integer
        Dim strMessage, strTemp, strWebServer, strTempPath, strQuery As String

        ' The web server address is used as the base of every link in the email, so it needs a
        ' scheme in front of it.
        strWebServer = GetSystem("WebServer")

        If InStr(1, strWebServer, "https://", CompareMethod.Text) = 0 And InStr(1, strWebServer, "http://", CompareMethod.Text) = 0 Then
            strWebServer = "http://" & strWebServer
        End If

        ' strTempPath holds the look-back window in hours rather than a path. It sets the query
        ' cut-off and the report's StartTime, and it is passed on to Quarantine.
        intCount = CInt(GetConfig("SAWThreshold"))
        strTempPath = GetConfig("SAWInterval")

        conn = CreateObject("ADODB.Connection")

        conn.Open(DSN)
        objRS = CreateObject("ADODB.Recordset")

        ' Every query returns four columns: the source label (Agent, NS or SQL), the filter kind,
        ' the string value and its row count. Only rows newer than UtcNow minus the interval are
        ' counted. For example, SAWInterval 24 counts the last 24 hours. Each query keeps at most
        ' the 1000 most frequent values, highest count first.
        arrQueries = New String() {"select top 1000 'Agent', 'ClientFilter', b.[String], count(*) from lfLogs a inner join lfString b on a.[Client] = b.[ID] where a.[TimeGenerated] > '" & DateAdd(DateInterval.Hour, -1 * CInt(strTempPath), Date.UtcNow) & "' group by b.[String] order by count(*) desc", _
        "select top 1000 'Agent', 'TargetFilter', b.[String], count(*) from lfLogs a inner join lfString b on a.[Target] = b.[ID] where a.[TimeGenerated] > '" & DateAdd(DateInterval.Hour, -1 * CInt(strTempPath), Date.UtcNow) & "' group by b.[String] order by count(*) desc", _
        "select top 1000 'Agent', 'ClientLoginFilter', b.[String], count(*) from lfLogins a inner join lfString b on a.[Client] = b.[ID] where a.[TimeGenerated] > '" & DateAdd(DateInterval.Hour, -1 * CInt(strTempPath), Date.UtcNow) & "' group by b.[String] order by count(*) desc", _
        "select top 1000 'Agent', 'ComputerFilter', b.[String], count(*) from lfLogins a inner join lfString b on a.[Computer] = b.[ID] where a.[TimeGenerated] > '" & DateAdd(DateInterval.Hour, -1 * CInt(strTempPath), Date.UtcNow) & "' group by b.[String] order by count(*) desc", _
        "select top 1000 'Agent', 'IPAddressFilter', b.[String], count(*) from lfLogins a inner join lfString b on a.[IPAddress] = b.[ID] where a.[TimeGenerated] > '" & DateAdd(DateInterval.Hour, -1 * CInt(strTempPath), Date.UtcNow) & "' group by b.[String] order by count(*) desc", _
        "select top 1000 'NS', 'ClientFilter', b.[String], count(*) from lfEventLogsNS a inner join lfString b on a.[UserName] = b.[ID] where a.[TimeGenerated] > '" & DateAdd(DateInterval.Hour, -1 * CInt(strTempPath), Date.UtcNow) & "' group by b.[String] order by count(*) desc", _
        "select top 1000 'NS', 'AttributeFilter', b.[String], count(*) from lfEventLogsNS a inner join lfLimited b on a.[Category] = b.[ID] where a.[TimeGenerated] > '" & DateAdd(DateInterval.Hour, -1 * CInt(strTempPath), Date.UtcNow) & "' group by b.[String] order by count(*) desc", _
        "select top 1000 'NS', 'IPAddressFilter', b.[String], count(*) from lfEventLogsNS a inner join lfLimited b on a.[Source] = b.[ID] where a.[TimeGenerated] > '" & DateAdd(DateInterval.Hour, -1 * CInt(strTempPath), Date.UtcNow) & "' group by b.[String] order by count(*) desc", _
        "select top 1000 'SQL', 'ClientFilter', b.[String], count(*) from lfLogs a inner join lfString b on a.[Client] = b.[ID] where a.[TimeGenerated] > '" & DateAdd(DateInterval.Hour, -1 * CInt(strTempPath), Date.UtcNow) & "' group by b.[String] order by count(*) desc"}

        ' Indexes 0 to 7 run against the DSN database. Index 8, the SQL source, is handled
        ' separately in the ElseIf branch.
        For intParam = 0 To 8
            strQuery = arrQueries(intParam)

            If intParam < 8 Then
                objRS.Open(strQuery, conn)

                ' An empty recordset has both BOF and EOF set, so the loop and the Quarantine
                ' calls are skipped.
                If Not objRS.BOF And Not objRS.EOF Then
                    While Not objRS.BOF And Not objRS.EOF
                        ' Placeholder values "", "None" and "Unspecified" are never quarantined
                        ' for the first eight queries.
                        If Not CStr(objRS.Fields(2).Value) = "" And Not CStr(objRS.Fields(2).Value) = "None" And Not CStr(objRS.Fields(2).Value) = "Unspecified" Then
                            ' The comparison is strict. With SAWThreshold 50, a count of 51 is
                            ' quarantined and a count of exactly 50 is not.
                            If objRS.Fields(3).Value > intCount Then
                                If intColumns = 0 Then
                                    intColumns = 1
                                End If
                                ' Passes source label, filter kind, value, count and interval
                                ' hours, in that column order.
                                Quarantine(objRS.Fields (0).Value, objRS.Fields(1).Value, objRS.Fields(2).Value, objRS.Fields(3).Value, strTempPath)
                            End If
                        End If

                        objRS.MoveNext()
                    End While
                End If

                objRS.Close()
            ElseIf SQLDBCheck("lfEventsSQL") = 1 Then
                conn.Close()

                ' Points the same connection at the lfEventsSQL database by rewriting the database
                ' name inside the DSN string. From here on, conn no longer refers to DSN.
                conn.Open(Replace(dsn, "lfEvents", "lfEventsSQL"))
                objRS.Open(strQuery, conn)

                If Not objRS.BOF And Not objRS.EOF Then
                    While Not objRS.BOF And Not objRS.EOF
                        ' Only empty strings are excluded here. "None" and "Unspecified" can still
                        ' be quarantined from this source.
                        If Not CStr(objRS.Fields(2).Value) = "" Then
                            If objRS.Fields(3).Value > intCount Then
                                If intColumns = 0 Then
                                    intColumns = 1
                                End If
                                Quarantine(objRS.Fields (0).Value, objRS.Fields(1).Value, objRS.Fields(2).Value, objRS.Fields(3).Value, strTempPath)
                            End If
                        End If

                        objRS.MoveNext()
                    End While
                End If

                objRS.Close()
            End If
        Next

        ' The report is built only when at least one item crossed the threshold in this run.
        If intColumns = 1 Then
            conn.Close()

            ' Reopening on DSN is required because query 8 may have left the connection on
            ' lfEventsSQL, where lfmessages would be queried in the wrong database.
            conn.Open(DSN)
            ' The columns are read by position: 0 is the category, 1 the subject, 2 the timestamp
            ' and 3 the message. "order by 3" sorts by TimeStamp, newest first.
            strQuery = "select AlertCategory, Subject, TimeStamp, Message from lfmessages Where OwnerID = 1 and Acknowledged = 10 order by 3 desc"

            objRS.Open(strQuery, conn)

            If Not objRS.BOF And Not objRS.EOF Then
                ' strMessage is set only when rows exist. If none are found it stays Nothing,
                ' which compares equal to "" in the check below, so no email is sent.
                strMessage = "<html>" _
                & "<head>" _
                & "<meta http-equiv=""Content-Language"" content=""en-us"">" _
                & "<meta http-equiv=""Content-Type"" content=""text/html; charset=windows-1252"">" _
                & "<title>LogClarity Service Account Watch</title>" _
                & "</head>" _
                & "<body style=""background-color: #D2D2D2"">" _
                & "<div align=""center"">" _
                & "<table border=""0"" width=""650"" cellspacing=""0"" cellpadding=""0"" height=""150"" style=""border-collapse: collapse"">" _
                & "<tr><td colspan=""3"">" _
                & "<table border=""0"" width=""100%"" cellpadding=""0"" cellspacing=""0"" style=""border-collapse: collapse"">" _
                & "<tr><td align=""left"" valign=""top"">" _
                & "<table border=""1"" width=""100%"" cellpadding=""5"" cellspacing=""0"" bordercolorlight=""#000000"" bordercolordark=""#000000"" bgcolor=""#FFFFFF"" style=""border-collapse: collapse"">" _
                & "<tr><td width=""100%"">" _
                & "<table border=""0"" width=""100%"" cellspacing=""5"" cellpadding=""0"">" _
                & "<tr><td>" _
                & "<b><font face=""Verdana"" size=""5"">LogClarity® Service Account Watch</font></b>" _
                & "</td></tr>" _
                & "</table>" _
                & "</td></tr>" _
                & "<tr><td width=""100%"" bgcolor=""#000000"">" _
                & "<table border=""0"" width=""100%"" cellspacing=""0"" cellpadding=""0"">" _
                & "<tr><td>" _
                & "<b><font face=""Verdana"" color=""#FFFFFF""><a name=""38"">Quarantine List</a></font></b>" _
                & "</td></tr>" _
                & "</table>" _
                & "</td></tr>" _
                & "<tr><td width=""100%"" bgcolor=""#FFFFFF"" height=""35"">" _
                & "<table style=""BORDER-COLLAPSE: collapse"" cellSpacing=""1"" borderColorDark=""#000000"" cellPadding=""1"" width=""100%"" borderColorLight=""#000000"" border=""1"">" _
                & "<tr>" _
                & "<td width=""10%""><font face=""Verdana"" size=""1"">Type</font></td>" _
                & "<td width=""20%""><font face=""Verdana"" size=""1"">Item</font></td>" _
                & "<td width=""10%""><font face=""Verdana"" size=""1"">Date/Time</font></td>" _
                & "<td width=""20%""><font face=""Verdana"" size=""1"">Reason</font></td>" _
                & "<td width=""20%""><font face=""Verdana"" size=""1"">Action</font></td>" _
                & "</tr>"


                While Not objRS.BOF And Not objRS.EOF
                    ' The Type column shows the category without its " Quarantine" suffix; for
                    ' example, "Logins Quarantine" shows as "Logins".
                    strMessage = strMessage & "<tr><td><font face=""Verdana"" size=""1"">" & System.Web.HttpUtility.HtmlEncode(Replace(objRS.Fields(0).Value, " Quarantine", "")) & "</font></td>"

                    ' Chooses the search page and log name for the Item link. For a category
                    ' outside these four, strTemp keeps the value from the previous row, or stays
                    ' empty on the first row.
                    If objRS.fields(0).Value = "Security Quarantine" Then
                        strTemp = "<a href=""" & strWebServer & GetSystem("LogClarityLocation") & "advanced.asp?LogDisplayNameS=Security&saw=1&"
                    ElseIf objRS.fields(0).Value = "Logins Quarantine" Then
                        strTemp = "<a href=""" & strWebServer & GetSystem("LogClarityLocation") & "advanced.asp?LogDisplayNameS=Logins&saw=1&"
                    ElseIf objRS.fields(0).Value = "SQL Quarantine" Then
                        strTemp = "<a href=""" & strWebServer & GetSystem("LogClarityLocation") & "advanced.asp?LogDisplayNameS=SQL&saw=1&"
                    ElseIf objRS.fields(0).Value = "App/System Quarantine" Then
                        strTemp = "<a href=""" & strWebServer & GetSystem("LogClarityLocation") & "advanced.asp?LogDisplayName=Any&saw=1&"
                    End If

                    strMessage = strMessage & "<td><font face=""Verdana"" size=""1"">" & strTemp _
                    & SAWQueryPair(Replace(Replace(objRS.Fields(1).Value, ": ", "="), "IP Address", "IPAddress")) & "&StartTime=" & CStr(DateAdd("h", -1 * CInt(strTempPath), DateAdd("h", GetAccountInfo(1, "TimeZone") + GetDSTOffset(1), objRS.Fields(2).Value))) & "&Submit=Submit"">" & System.Web.HttpUtility.HtmlEncode(Convert.ToString(objRS.Fields(1).Value)) & "</a></font></td>"
                    ' Shows the stored timestamp shifted by the account's time zone plus its DST
                    ' offset, the same local time that StartTime is derived from.
                    strMessage = strMessage & "<td><font face=""Verdana"" size=""1"">" & CStr(DateAdd("h", GetAccountInfo(1, "TimeZone") + GetDSTOffset(1), objRS.Fields(2).Value)) & "</font></td>"
                    ' The message text is HTML-encoded so that any markup in a logged value cannot
                    ' alter the report.
                    strMessage = strMessage & "<td><font face=""Verdana"" size=""1"">" & System.Web.HttpUtility.HtmlEncode(Convert.ToString(objRS.Fields(3).Value)) & "</font></td>"
                    ' Each action link carries the item as "Type:Subject" with ": " reduced to
                    ' ":", URL-encoded as a whole. For example, "Logins" and "Client: svc" give
                    ' "Logins:Client:svc". The Remove, Whitelist and Blacklist links differ only
                    ' in the action value.
                    strMessage = strMessage & "<td><font face=""Verdana"" size=""1""><a href=""" & strWebServer & GetSystem("LogClarityLocation") & "processf.asp?action=RemoveQ&saw=1&item=" & System.Web.HttpUtility.UrlEncode(Replace(objRS.Fields(0).Value, " Quarantine", "") & ":" & Replace(objRS.Fields(1).Value, ": ", ":")) & """><font color=""#0000FF"">Remove from Quarantine</font></a><br>" _
                    & "<a href=""" & strWebServer & GetSystem("LogClarityLocation") & "processf.asp?action=AddW&saw=1&item=" & System.Web.HttpUtility.UrlEncode(Replace(objRS.Fields(0).Value, " Quarantine", "") & ":" & Replace(objRS.Fields(1).Value, ": ", ":")) & """><font color=""#008000"">Whitelist</font></a> | <a href=""" & strWebServer & GetSystem("LogClarityLocation") & "processf.asp?action=AddB&saw=1&item=" & System.Web.HttpUtility.UrlEncode(Replace(objRS.Fields(0).Value, " Quarantine", "") & ":" & Replace(objRS.Fields(1).Value, ": ", ":")) & """><font color=""#FF0000"">Blacklist</font></a></font></td></tr>"
                    objRS.MoveNext()
                End While

                ' Closes the quarantine table and appends the options section, whose three
                ' descriptions match the three action links above.
                strMessage = strMessage & "</table>" _
                & "</td></tr>" _
                & "<tr><td width=""100%"" bgcolor=""#000000""><b><font face=""Verdana"" color=""#FFFFFF"">Service Account Watch Options</font></b></td></tr>" _
                & "<tr><td>" _
                & "<font face=""Verdana"" size=""1""><br>" _
                & "To go to Service Account Watch Manager or to edit Service Account Watch preferences, click <a href=""" & strWebServer & GetSystem("LogClarityLocation") & "configuration.asp?type=11&saw=1"">here</a>.</font>" _
                & "<ul>" _
                & "<li><font face=""Verdana"" size=""1"" color=""#0000FF"">Remove from Quarantine</font><font face=""Verdana"" size=""1""> will remove the item from the quarantined list so the logs are no longer temporarily filtered.&nbsp; This will not prevent the item from being quarantined in the future.</font></li>" _
                & "<li><font face=""Verdana"" size=""1"" color=""#008000"">Whitelist</font><font face=""Verdana"" size=""1""> will remove the item from the quarantined list and prevent the item from being quarantined.</font></li>" _
                & "<li><font face=""Verdana"" size=""1"" color=""#FF0000"">Blacklist</font><font face=""Verdana"" size=""1""> will add the item permanently to the filtered list.</font></li>" _
                & "</ul>" _
                & "</td></tr>" _
                & "</table></td></tr></table>" _
                & "</td></tr></table></div></body></html>"
            End If

            If Not strMessage = "" Then
                Try
                    ' Sends to the email address of account 1. Any exception from sending is
                    ' swallowed, so a mail failure does not stop the method or the caller.
                    EmailSend(GetAccountInfo(1, "EMail"), "New Quarantine Report", strMessage, 1)
                Catch e As Exception
                End Try
            End If
        End If

        ' The recordset is only released here. The connection is then closed on whichever database
        ' it was last opened against.
        objRS = Nothing
        conn.Close()
        conn = Nothing

    End Function

    ''' <summary>
    ''' Splits at the first "=" and URL-encodes only the value, keeping the key and "=" readable.
    ''' "Client=DOMAIN\svc" becomes "Client=DOMAIN%5csvc".
    ''' </summary>
    Private Function SAWQueryPair(ByVal strPair As String) As String
        Dim intPos As Integer = InStr(strPair, "=")
        ' With no "=" (InStr returns 0), the whole string is encoded as a single value.
        If intPos = 0 Then Return System.Web.HttpUtility.UrlEncode(strPair)
        ' Left keeps characters 1 to intPos, so the "=" stays unencoded. Mid starts just after it,
        ' and an "=" at the end yields an empty value.
        Return Left(strPair, intPos) & System.Web.HttpUtility.UrlEncode(Mid(strPair, intPos + 1))
    End Function

End Class
