Imports System.Configuration.Install
Imports System.ServiceProcess
Imports System.Timers
Imports System.Data.SqlClient
Imports System.Text


Partial Public Class lfController
    Inherits System.ServiceProcess.ServiceBase

    '***************************************************************************************************
    Protected Sub tmrMain_Elapsed(ByVal source As Object, ByVal e As System.Timers.ElapsedEventArgs)
        ' The timer is stopped for the whole pass, so a slow pass cannot overlap the next tick; it
        ' restarts only at the end, after every step has run.
        tmrMain.Stop()
        ' From here, any runtime error just sets Err and execution goes on at the next statement,
        ' which is why Err.Number is checked and cleared after each group of steps.
        On Error Resume Next
        ' This flag starts at 1 and drops to 0 if either configuration read fails; it gates all
        ' the maintenance work below.
        intOKProcess = 1


        ' The first five elements of the returned array are each decrypted and joined with ";" to
        ' form the main connection string used by the database helpers.
        arrConfigs = GetDSN(1)
        If Err.Number = 0 Then
            DSN = RC4Dec(arrConfigs(0), "whmdify") & ";" & RC4Dec(arrConfigs(1), "whmdify") & ";" & RC4Dec(arrConfigs(2), "whmdify") & ";" & RC4Dec(arrConfigs(3), "whmdify") & ";" & RC4Dec(arrConfigs(4), "whmdify")
        Else
            Err.Clear()
            intOKProcess = 0
        End If

        arrConfigs = GetDSN(2)
        If Err.Number = 0 Then
            DSN5 = RC4Dec(arrConfigs(0), "whmdify") & ";" & RC4Dec(arrConfigs(1), "whmdify") & ";" & RC4Dec(arrConfigs(2), "whmdify") & ";" & RC4Dec(arrConfigs(3), "whmdify") & ";" & RC4Dec(arrConfigs(4), "whmdify")
            strDBArchiveName = Right(DSN5, Len(DSN5) - InStr(1, DSN5, "DATABASE=", CompareMethod.Text) - 8)
            ' If the database entry is the last item, there is no ";" and the remainder is kept
            ' whole.
            If InStr(strDBArchiveName, ";") > 0 Then
                strDBArchiveName = Left(strDBArchiveName, InStr(strDBArchiveName, ";") - 1)
            End If
        Else
            Err.Clear()
            intOKProcess = 0
        End If

        If intOKProcess = 1 Then

            'change from 4.0 to 4.1
            If intRunOnce2 = 0 Then
                ' This block runs only while intRunOnce2 is 0. It rewrites the "logclarity4.0"
                ' path segment in three system settings and schedules the first service-account
                ' write SAWInterval days ahead.
                Update4dot5()
                SetSystem("GraphLocation", Replace(GetSystem("GraphLocation"), "logclarity4.0", "logclarity"))
                SetSystem("GraphLocationWeb", Replace(GetSystem("GraphLocationWeb"), "logclarity4.0", "logclarity"))
                SetSystem("LogClarityLocation", Replace(GetSystem("LogClarityLocation"), "logclarity4.0", "logclarity"))

                ' If SAWInterval is not numeric, CInt raises an error and the assignment is
                ' skipped; that error is then cleared at 52.
                dtNextServiceAccounts = DateAdd(DateInterval.Day, CInt(GetConfig("SAWInterval")), Now)
                intRunOnce2 = 1
            End If

            If Err.Number <> 0 Then
                Err.Clear()
            End If

            EMailReassigned()
            If Err.Number <> 0 Then
                Err.Clear()
            End If

            If dtNextServiceAccounts <= Now Then
                dtNextServiceAccounts = DateAdd(DateInterval.Day, CInt(GetConfig("SAWInterval")), Now)
                If int41 = 1 Then
                    ' The write happens only when int41 is 1 and SAWDisabled is exactly "0".
                    If GetConfig("SAWDisabled") = "0" Then WriteServiceAccounts()
                End If
                If Err.Number <> 0 Then
                    dtNextServiceAccounts = DateAdd(DateInterval.Minute, 5, Now)
                    Err.Clear()
                End If
            End If

            If dtNextIPRefresh <= Now Then
                ' RefreshIP returns its own next due time.
                dtNextIPRefresh = RefreshIP()
            End If

            ' Once intShrink passes 500, the databases are shrunk and the counter is replaced by
            ' CheckShrinked's result. A positive result also stops grooming.
            If intShrink > 500 Then
                ShrinkDatabases()
                intShrink = CheckShrinked()
                If intShrink > 0 Then
                    StopGrooming()
                End If
            End If
            If Err.Number <> 0 Then
                Err.Clear()
            End If

            ' Each retention step reads its own system setting, and the clear after it keeps its
            ' error from leaking into later Err checks such as the one at 66.
            DeleteOperational(GetSystem("DeleteLogs"))
            If Err.Number <> 0 Then
                Err.Clear()
            End If


            DeleteArchive(GetSystem("DeleteArchiveLogs"))
            If Err.Number <> 0 Then
                Err.Clear()
            End If

            ArchiveOperational(GetSystem("ArchiveLogs"))
            If Err.Number <> 0 Then
                Err.Clear()
            End If

            If dtNextGetStats <= Now Then
                dtNextGetStats = GenerateStats()
                ProcessDashboard()
                If int41 = 0 Then
                    GenerateGraphs()
                Else
                    GenerateGraphsint41()
                End If
                DeleteNextGetStats()
            End If
            dtNextGetStats = CDate(CheckNextGetStats(dtNextGetStats))


            ProcessAlerts()
            ProcessReports()


            If dtAgentTrack <= Now Then
                dtAgentTrack = CheckAgents()
            End If


            ' CheckClientLicense always returns now plus one minute, so the license message is
            ' refreshed about once a minute.
            If dtClientLicenseCheck <= Now Then
                dtClientLicenseCheck = CheckClientLicense()
            End If

        End If

        On Error GoTo 0

        ' A full garbage collection is forced at the end of every pass, before the timer restarts.
        GC.Collect()

        tmrMain.Start()
    End Sub
    '***************************************************************************************************
    Protected Sub tmrMain_Disposed(ByVal source As Object, _
                   ByVal e As System.EventArgs)

    End Sub
    '***************************************************************************************************
    Public Function IsAlphaNumeric(ByVal TestString As String) As Boolean

        ' This returns False for an empty string (the result is never assigned) and on the first
        ' character outside the 0-9/A-Z/a-z ranges. It returns True only if every character
        ' passes.
        Dim chrTest As Integer, intLen As Integer
        Dim strWorkingString As String
        Dim strCheck As String

        ' get length of string
        strWorkingString = TestString
        intLen = Len(strWorkingString)

        ' test each character in string
        If intLen > 0 Then
            For chrTest = 1 To intLen
                ' get the character
                strCheck = Mid(strWorkingString, chrTest, 1)

                ' check to see if it is alphanumeric
                If Not strCheck Like "[0-9A-Za-z]" Then
                    ' if the string contains a character that
                    ' is not a letter or digit,
                    ' return False and exit early
                    Exit Function
                End If
                ' get the next character
            Next chrTest

            ' if you got this far, the string contains
            ' only letters and digits
            IsAlphaNumeric = True
        End If

    End Function
    '***************************************************************************************************
    Private Function CheckClientLicense() As Date
        Dim strHash As String
        Dim dtExpires As String
        Dim intStartYear As Integer, intStartMonth As Integer, intStartDay As Integer, intStartHour As Integer, intStartMinute As Integer
        Dim intStartSecond As Integer
        Dim strEndTime As String, strEndMinute As String
        Dim intIsValid As Int16
        Dim strHashed As String
        Dim dtDate As Date

        ' The license text arrives lowercased, with hyphens and spaces removed, or as "" when no
        ' CELicense row exists.
        strHash = GetLicenseClient()
        If strHash <> "" Then

            ' The last three characters are saved before substitution; ClientLicTest compares them
            ' against a hash of the server setting.
            strHashed = Right(strHash, 3)
            ' Each replacement output is digits only, so later replacements never alter earlier
            ' outputs, and a lowercase alphanumeric license becomes a string of digits.
            strHash = Replace(strHash, "l", "71")
            strHash = Replace(strHash, "x", "82")
            strHash = Replace(strHash, "w", "93")
            strHash = Replace(strHash, "g", "20")
            strHash = Replace(strHash, "r", "31")
            strHash = Replace(strHash, "m", "42")
            strHash = Replace(strHash, "k", "53")
            strHash = Replace(strHash, "q", "64")
            strHash = Replace(strHash, "d", "75")
            strHash = Replace(strHash, "a", "86")
            strHash = Replace(strHash, "n", "97")
            strHash = Replace(strHash, "c", "50")
            strHash = Replace(strHash, "b", "49")
            strHash = Replace(strHash, "o", "38")
            strHash = Replace(strHash, "h", "27")
            strHash = Replace(strHash, "f", "16")
            strHash = Replace(strHash, "e", "90")
            strHash = Replace(strHash, "j", "78")
            strHash = Replace(strHash, "y", "56")
            strHash = Replace(strHash, "s", "34")
            strHash = Replace(strHash, "z", "12")
            strHash = Replace(strHash, "p", "89")
            strHash = Replace(strHash, "t", "67")
            strHash = Replace(strHash, "i", "45")
            strHash = Replace(strHash, "u", "23")
            strHash = Replace(strHash, "v", "01")
            strHash = Replace(strHash, " ", "")

            ' More than 36 characters that are all letters or digits are required; anything else
            ' ends at the "invalid4" message.
            If Len(strHash) > 36 And IsAlphaNumeric(strHash) Then
                intIsValid = 0

            Else
                intIsValid = 3
            End If

            ' Only the first 36 characters are used, as six groups of six. Each field comes from
            ' the first and third pairs of its group; the middle pair is ignored.
            strHash = Left(strHash, 36)
            If intIsValid = 0 Then
                Try
                    ' Each field is (third pair minus first pair) wrapped into 0-99. For example,
                    ' with pairs 30 and 45 the result is 45-30+100=115, and since 45>30 it becomes
                    ' 15; with 45 and 30 the result is 85. For the year, pairs 10 and 24 give
                    ' 2114, then 2014; equal pairs give 2100, which is kept.
                    intStartYear = 2000 + CInt(Mid(strHash, 5, 2)) - CInt(Mid(strHash, 1, 2)) + 100
                    If CInt(Mid(strHash, 5, 2)) > CInt(Mid(strHash, 1, 2)) Then intStartYear = intStartYear - 100
                    If intStartYear > 2100 Then intStartYear = intStartYear - 100

                    intStartDay = CInt(Mid(strHash, 11, 2)) - CInt(Mid(strHash, 7, 2)) + 100
                    If CInt(Mid(strHash, 11, 2)) > CInt(Mid(strHash, 7, 2)) Then intStartDay = intStartDay - 100
                    If intStartDay >= 100 Then intStartDay = intStartDay - 100

                    intStartMonth = CInt(Mid(strHash, 17, 2)) - CInt(Mid(strHash, 13, 2)) + 100
                    If CInt(Mid(strHash, 17, 2)) > CInt(Mid(strHash, 13, 2)) Then intStartMonth = intStartMonth - 100
                    If intStartMonth >= 100 Then intStartMonth = intStartMonth - 100

                    intStartHour = CInt(Mid(strHash, 23, 2)) - CInt(Mid(strHash, 19, 2)) + 100
                    If CInt(Mid(strHash, 23, 2)) > CInt(Mid(strHash, 19, 2)) Then intStartHour = intStartHour - 100
                    If intStartHour >= 100 Then intStartHour = intStartHour - 100

                    intStartMinute = CInt(Mid(strHash, 29, 2)) - CInt(Mid(strHash, 25, 2)) + 100
                    If CInt(Mid(strHash, 29, 2)) > CInt(Mid(strHash, 25, 2)) Then intStartMinute = intStartMinute - 100
                    If intStartMinute >= 100 Then intStartMinute = intStartMinute - 100

                    ' Minute and second are zero-padded to two digits, so 5 becomes "05".
                    If intStartMinute < 10 Then strEndMinute = "0" & intStartMinute Else strEndMinute = intStartMinute

                    intStartSecond = CInt(Mid(strHash, 35, 2)) - CInt(Mid(strHash, 31, 2)) + 100
                    If CInt(Mid(strHash, 35, 2)) > CInt(Mid(strHash, 31, 2)) Then intStartSecond = intStartSecond - 100
                    If intStartSecond >= 100 Then intStartSecond = intStartSecond - 100
                    If intStartSecond < 10 Then strEndTime = "0" & intStartSecond Else strEndTime = intStartSecond

                    ' The string is day/month/year, so IsDate and CDate below read it according to
                    ' the current culture's date order.
                    dtExpires = intStartDay & "/" & intStartMonth & "/" & intStartYear & " " & intStartHour & ":" & strEndMinute & ":" & strEndTime

                Catch ex As Exception
                    PutMessageClient("License has expired or is invalid1")
                End Try

                ' All three conditions must hold: the text is well formed, it parses as a date,
                ' and its three-character tail matches the server-derived hash.
                If intIsValid = 0 And IsDate(dtExpires) And ClientLicTest(strHashed) = 1 Then

                    dtDate = CDate(dtExpires)

                    ' Expiry dates more than 731 days in the future are rejected.
                    If dtDate > DateAdd("d", 731, Now) Then
                        PutMessageClient("License has expired or is invalid2")
                    Else
                        ' The time of day is reported as the license count, in seconds since
                        ' midnight of the expiry date; for example, 0:02:05 gives 125.
                        If Now >= dtDate Then
                            ' put an expired message to a client in full view
                            PutMessageClient("License has expired on " & CDate(DateValue(dtExpires)) & " - " & DateDiff(DateInterval.Second, dtDate.Date, dtDate) & " Licenses")
                        Else
                            ' show the expiry date and the number of licenses
                            PutMessageClient("Expires " & CDate(DateValue(dtExpires)) & " - " & DateDiff(DateInterval.Second, dtDate.Date, dtDate) & " Licenses")

                        End If
                    End If

                Else
                    ' put an expired message to a client in full view
                    PutMessageClient("License has expired or is invalid3")
                End If
            Else
                PutMessageClient("License has expired or is invalid4")
            End If
        Else
            ' With no license row, the client message is cleared.
            PutMessageClient("")
        End If

        CheckClientLicense = DateAdd("n", 1, Now)
    End Function

    Private Function ClientLicTest(ByVal strHashPiece) As Int16
        Dim strHash As String

        ' Element 1 of the first configuration is decrypted, any "SERVER=" text is removed, and
        ' the result is lowercased and prefixed with "CELic" before hashing.
        strHash = GenerateHash("CELic" & LCase(Replace(RC4Dec(GetDSN(1)(1), "whmdify"), "SERVER=", "")))
        ' "/" and "+" are removed from the Base64 text, then the first three characters are
        ' lowercased to match the lowercased license tail.
        strHash = LCase(Left(Replace(Replace(strHash, "/", ""), "+", ""), 3))
        If strHashPiece = strHash Then
            ClientLicTest = 1
        Else
            ClientLicTest = 0
        End If
    End Function


    ''' <summary>
    ''' The MD5 digest of the ASCII bytes is returned as Base64, which is 24 characters for the
    ''' 16-byte digest, with single quotes doubled.
    ''' </summary>
    Private Function GenerateHash(ByVal SourceText As String) As String
        ' Create an ASCIIEncoding object to get bytes from the string
        Dim ByteSourceText() As Byte = System.Text.ASCIIEncoding.ASCII.GetBytes(SourceText)
        Dim ByteHash() As Byte
        ' Create an MD5CryptoServiceProvider object for computing the hash
        Dim Md5 As New System.Security.Cryptography.MD5CryptoServiceProvider()

        ' Compute the hash
        ByteHash = Md5.ComputeHash(ByteSourceText)

        ' Return a Base64 string representation of the hash
        Return Replace(Convert.ToBase64String(ByteHash), "'", "''")
    End Function
    '***************************************************************************************************
    Private Function GetLicenseClient() As String
        ' ADODB is late-bound through COM. Only the first row's String column for Number 2 and
        ' Name 'CELicense' is read, and the connection and recordset are closed before returning.
        Dim objConn, objrs As Object
        objConn = CreateObject("ADODB.Connection")
        objConn.Open(DSN)
        objrs = CreateObject("ADODB.Recordset")
        objrs.Open("SELECT TOP 1 String from lfConfig where Number = 2 and Name = 'CELicense'", objConn)
        If Not objrs.BOF And Not objrs.EOF Then
            GetLicenseClient = Replace(LCase(Replace(objrs.Fields(0).Value, "-", "")), " ", "")
        Else
            GetLicenseClient = ""
        End If
        objrs.Close()
        objConn.Close()
        objrs = Nothing
        objConn = Nothing
    End Function
    '***************************************************************************************************

End Class
