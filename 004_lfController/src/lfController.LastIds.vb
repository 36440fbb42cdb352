Partial Public Class lfController
    Inherits System.ServiceProcess.ServiceBase

    ''' <summary>
    ''' Returns the sum of stored per-source counts for type 101 and per-user counts otherwise, so 0
    ''' when no rows match.
    ''' </summary>
    Private Function GetSyslogCount(ByVal intType As Integer, ByVal intOwnerID As Integer) As Integer

        Dim adoData As Object
        Dim adoDataTmp As Object
        Dim strUser As String
        Dim intCount As Integer

        adoData = CreateObject("ADODB.Connection")
        adoData.Open(DSN)

        adoDataTmp = CreateObject("ADODB.Recordset")
        ' Type 101 goes by the owner's BaseDN in lfLogStats and adds up the Count column of every
        ' matching row.
        If intType = 101 Then
            ' Count the total syslog entries for all users under this event log source
            adoDataTmp.Open("select BaseDN from lfUsers where ID = " & intOwnerID, adoData)
            If adoDataTmp.BOF = False And adoDataTmp.EOF = False Then
                strUser = adoDataTmp.Fields(0).Value
            End If
            adoDataTmp.Close()

            adoDataTmp.Open("select Count, TStamp, Name from lfLogStats where Type = 101 and DN = 1 and DNReference = '" & Replace(strUser, "'", "''") & "'", adoData)
            While adoDataTmp.BOF = False And adoDataTmp.EOF = False
                intCount += adoDataTmp.Fields(0).Value
                adoDataTmp.MoveNext()
            End While

        Else
            ' Count the total syslog entries for this user
            adoDataTmp.Open("select DNReference, TStamp from lfStats where Type = " & intType & " and DNReference LIKE 'OWNERID=" & intOwnerID & ",%'", adoData)
            While adoDataTmp.BOF = False And adoDataTmp.EOF = False
                ' The count is the second comma-separated field of DNReference, so "OWNERID=5,42"
                ' adds 42; a row without a comma there makes this line fail.
                intCount += CInt(Split(adoDataTmp.Fields(0).Value, ",")(1))
                adoDataTmp.MoveNext()
            End While
        End If

        adoDataTmp.Close()
        adoDataTmp = Nothing

        adoData.Close()
        adoData = Nothing

        Return intCount

    End Function

    ''' <summary>
    ''' Returns the newest lfEventsNS ID whose message the full-text index finds, 0 when the table
    ''' is empty, and -1 from a nested call that found a row the index cannot find yet.
    ''' </summary>
    Private Function GetLastEventLogsNSID(ByVal dtTimeSeed As DateTime, ByVal intSeconds As Integer, ByVal intLastMessageID As Long, ByVal intLastResortID As Long)

        Dim adoData As Object
        Dim adoDataTmp As Object
        Dim strFind As String
        Dim intMessageID As Long
        Dim dtTimeGenerated As DateTime
        Dim intRecUpdate As Long
        Dim intIteration As Integer

        adoData = CreateObject("ADODB.Connection")
        adoData.Open(DSN)

        adoDataTmp = CreateObject("ADODB.Recordset")
        If intSeconds = 0 Then
            strFind = "select top 1 ID, TimeGenerated, Message from lfEventLogsNS order by ID desc"
        Else
            ' A nested call looks only below the last ID tried and at least intSeconds before the
            ' seed time, so with intSeconds = 3 it skips rows newer than three seconds before that
            ' time.
            strFind = "select top 1 ID, TimeGenerated, Message from lfEventLogsNS where ID < " & intLastMessageID & " and TimeGenerated <= '" & DateAdd(DateInterval.Second, -1 * intSeconds, dtTimeSeed) & "' order by ID desc"
        End If

        adoDataTmp.Open(strFind, adoData)

        If adoDataTmp.EOF = False And adoDataTmp.BOF = False Then

            intMessageID = adoDataTmp.Fields(0).Value
            dtTimeGenerated = adoDataTmp.Fields(1).Value
            ' The Message column holds a key into lfMessageNS, not the text itself.
            intRecUpdate = adoDataTmp.Fields(2).value

            adoDataTmp.Close()

            If FullTextVerify(intRecUpdate, False) = False Then
                If intSeconds = 0 Then
                    Dim intTmpResult As Long = -1
                    ' Only the outer call (intSeconds = 0) loops; nested calls return -1 at once,
                    ' so recursion never goes deeper than one level.
                    While intTmpResult = -1
                        ' After 121 nested tries the caller's intLastResortID is returned as it
                        ' stands.
                        If intIteration > 120 Then
                            ' After 120 seconds we will start using last resort and keep adjusting it down
                            intTmpResult = intLastResortID
                        Else
                            intIteration += 1
                            ' Each round widens the time gap by one second; a result of 0 (no
                            ' older row) also ends the loop.
                            intTmpResult = GetLastEventLogsNSID(dtTimeGenerated, intIteration, intMessageID, intLastResortID)
                            intMessageID -= 1 ' every call after the first, we're checking from the ID of what we called and didn't find, decrement it down to keep searching for an ID we haven't checked yet
                        End If
                    End While
                    GetLastEventLogsNSID = intTmpResult
                Else
                    GetLastEventLogsNSID = -1
                End If
            Else
                GetLastEventLogsNSID = intMessageID
            End If

        Else
            GetLastEventLogsNSID = 0
            adoDataTmp.Close()
        End If

        adoDataTmp = Nothing

        adoData.Close()
        adoData = Nothing

    End Function

    Private Function GetLastSyslogID(ByVal dtTimeSeed As DateTime, ByVal intSeconds As Integer, ByVal intLastMessageID As Long, ByVal intLastResortID As Long)

        Dim adoData As Object
        Dim adoDataTmp As Object
        Dim strFind As String
        Dim intMessageID As Long
        Dim dtTimeGenerated As DateTime
        Dim intRecUpdate As Long
        Dim intIteration As Integer

        adoData = CreateObject("ADODB.Connection")
        ' The syslog data lives in a second database, found by swapping the name inside DSN; if
        ' DSN lacks "DATABASE=lfEvents" the same database is opened.
        adoData.Open(Replace(DSN, "DATABASE=lfEvents", "DATABASE=lfEventsSyslog"))

        adoDataTmp = CreateObject("ADODB.Recordset")
        If intSeconds = 0 Then
            strFind = "select top 1 ID, TimeGenerated, Message from lfSyslog order by ID desc"
        Else
            strFind = "select top 1 ID, TimeGenerated, Message from lfSyslog where ID < " & intLastMessageID & " and TimeGenerated <= '" & DateAdd(DateInterval.Second, -1 * intSeconds, dtTimeSeed) & "' order by ID desc"
        End If

        adoDataTmp.Open(strFind, adoData)

        If adoDataTmp.EOF = False And adoDataTmp.BOF = False Then

            intMessageID = adoDataTmp.Fields(0).Value
            dtTimeGenerated = adoDataTmp.Fields(1).Value
            intRecUpdate = adoDataTmp.Fields(2).value

            adoDataTmp.Close()

            If FullTextVerify(intRecUpdate, True) = False Then
                If intSeconds = 0 Then
                    Dim intTmpResult As Long = -1
                    While intTmpResult = -1
                        If intIteration > 120 Then
                            ' After 120 seconds we will start using last resort and keep adjusting it down
                            intTmpResult = intLastResortID
                        Else
                            intIteration += 1
                            intTmpResult = GetLastSyslogID(dtTimeGenerated, intIteration, intMessageID, intLastResortID)
                            intMessageID -= 1 ' every call after the first, we're checking from the ID of what we called and didn't find, decrement it down to keep searching for an ID we haven't checked yet
                        End If
                    End While
                    GetLastSyslogID = intTmpResult
                Else
                    GetLastSyslogID = -1
                End If
            Else
                GetLastSyslogID = intMessageID
            End If

        Else
            GetLastSyslogID = 0
            adoDataTmp.Close()
        End If

        adoDataTmp = Nothing

        adoData.Close()
        adoData = Nothing

    End Function

    ''' <summary>
    ''' Returns True when there is no lfMessageNS row or its text is empty, since there is nothing
    ''' to wait for; otherwise True only if CONTAINS finds the row. The result stays False when the
    ''' query finds nothing or throws.
    ''' </summary>
    Private Function FullTextVerify(ByVal intMessageID As Long, ByVal boolSyslog As Boolean) As Boolean

        ' because MS Search Service will not sort well on reverse, there are cases where more recent entries may be left out of the
        ' DB before becoming available in the Full-Text catalog, this function will double-check that it is available and try
        ' again if the first query fails

        Dim adoData As Object
        Dim adoDataTmp As Object
        Dim strMessageNS As String
        Dim strFind As String
        Dim intLen As Integer

        adoData = CreateObject("ADODB.Connection")

        If boolSyslog = True Then
            adoData.Open(Replace(DSN, "DATABASE=lfEvents", "DATABASE=lfEventsSyslog"))
        Else
            adoData.Open(DSN)
        End If

        adoDataTmp = CreateObject("ADODB.Recordset")
        strFind = "select top 1 String from lfMessageNS where ID = " & intMessageID
        adoDataTmp.Open(strFind, adoData)
        If adoDataTmp.EOF = False And adoDataTmp.BOF = False Then
            strMessageNS = adoDataTmp.Fields(0).Value
        Else
            FullTextVerify = True
        End If
        adoDataTmp.Close()

        intLen = Len(strMessageNS)

        If intLen > 0 Then

            ' The phrase is cut at the first space after character 100: for a 150-character text
            ' with a space at character 105, the first 104 characters are kept. With no later
            ' space the full text is kept.
            If intLen > 100 Then
                ' Verify the search phrase is not broken up in the middle of a word
                If InStr(Right(strMessageNS, intLen - 100), " ") > 0 Then
                    strMessageNS = Left(strMessageNS, 100 + InStr(Right(strMessageNS, intLen - 100), " ") - 1)
                End If
            End If

            ' Line breaks become spaces, single quotes are doubled for the SQL literal and double
            ' quotes are doubled inside the quoted CONTAINS phrase.
            strFind = "select top 1 ID from lfMessageNS where ID = " & intMessageID & " and Contains(String, '""" & Replace(Replace(Replace(strMessageNS, vbCrLf, " "), "'", "''"), """", """""") & """')"

            ' A failing full-text query is swallowed, so the caller treats that row as not yet
            ' indexed.
            Try
                adoDataTmp.Open(strFind, adoData)
                If adoDataTmp.EOF = False And adoDataTmp.BOF = False Then
                    FullTextVerify = True
                End If
                adoDataTmp.Close()
            Catch ex As Exception
            End Try

        Else
            FullTextVerify = True
        End If

        adoDataTmp = Nothing

        adoData.Close()
        adoData = Nothing

    End Function

    ''' <summary>
    ''' Returns the highest lfLogs ID, or 0 when the table is empty.
    ''' </summary>
    Private Function GetLastID()

        Dim adoData As Object
        Dim adoDataTmp As Object
        Dim strFind As String

        adoData = CreateObject("ADODB.Connection")
        adoData.Open(DSN)

        adoDataTmp = CreateObject("ADODB.Recordset")
        strFind = "select top 1 ID from lfLogs order by ID desc"
        adoDataTmp.Open(strFind, adoData)

        If adoDataTmp.EOF = False And adoDataTmp.BOF = False Then
            GetLastID = adoDataTmp.Fields(0).Value
        Else
            ' This is the first time the table is being populated
            GetLastID = 0
        End If

        adoDataTmp.Close()
        adoDataTmp = Nothing

        adoData.Close()
        adoData = Nothing

    End Function

End Class
