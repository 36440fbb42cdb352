' Decodes base64 text, sends mail using SMTP settings read through GetSystem, and renders activity
' charts to PNG files. GenerateGraphs and GenerateGraphsint41 read lfUsers over an ADODB
' connection opened on DSN, and pass each row to MakeGraphs or MakeGraphsint41. Those methods fill
' the charts through DisplayChart or DisplayChartint41, add a date-range caption, and export two
' images under the GraphLocation setting. They then pass both file names to WriteViews or
' WriteViewsint41. VbChartWin1 and VbChartWin3 are class members shared by every call, and each
' call clears and refills their annotations, so one row's export must finish before the next row
' starts. GetStats reads the newest lfStats count for a DN and type.
Imports System.Web.Mail
Imports System.Drawing
Imports SolvoTro.IxsaVex.Charting

Partial Public Class lfController
    Inherits System.ServiceProcess.ServiceBase

#Region " Chart Stuff "

#End Region

#Region " Base64 Functions "

    ''' <summary>
    ''' Decodes four input characters per pass into up to three bytes. For "TWFu", mimedecode gives
    ''' 19, 22, 5 and 46. The first byte is 19*4 + Int(22/16) = 77 ('M'). The second is (22*16 +
    ''' Int(5/4)) And 255 = 97 ('a'). The third is (5*64 + 46) And 255 = 110 ('n'). Empty input
    ''' skips the loop and returns an unassigned string.
    ''' </summary>
    Private Function base64_decode(ByVal strIn As String) As String
        Dim strDecodedString As String
        Dim strIntermediate1 As String
        Dim strIntermediate2 As String
        Dim strIntermediate3 As String
        Dim strIntermediate4 As String
        Dim i As Integer
        For i = 1 To Len(strIn) Step 4

            strIntermediate1 = Me.mimedecode(Mid$(strIn, i, 1))
            strIntermediate2 = Me.mimedecode(Mid$(strIn, i + 1, 1))
            strIntermediate3 = Me.mimedecode(Mid$(strIn, i + 2, 1))
            strIntermediate4 = Me.mimedecode(Mid$(strIn, i + 3, 1))

            ' Each intermediate holds a number as text, and the comparison converts it. A value of
            ' -1 means padding, a character outside the alphabet, or a position past the end, and
            ' the byte that depends on it is skipped.
            If strIntermediate2 >= 0 Then
                ' And 255 keeps only the low eight bits, discarding the high bits pushed up by the
                ' multiply.
                strDecodedString = strDecodedString + Chr(((CDbl(strIntermediate1) * 4) + Int(CDbl(strIntermediate2) / 16)) And 255)
            End If
            If strIntermediate3 >= 0 Then
                strDecodedString = strDecodedString + Chr(((CDbl(strIntermediate2) * 16) + Int(CDbl(strIntermediate3) / 4)) And 255)
            End If
            If strIntermediate4 >= 0 Then
                strDecodedString = strDecodedString + Chr(((CDbl(strIntermediate3) * 64) + CDbl(strIntermediate4)) And 255)
            End If

        Next i
        base64_decode = strDecodedString
    End Function

    ''' <summary>
    ''' Returns a character's zero-based index in the base64 alphabet, as text. Input that is empty
    ''' or not found in the alphabet gives -1, because InStr returns 0 for no match.
    ''' </summary>
    Private Function mimedecode(ByVal strIn As String) As String
        Dim strBase64Set As String
        strBase64Set = "ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyz0123456789+/"

        If Len(strIn) = 0 Then
            mimedecode = -1
        Else
            mimedecode = InStr(strBase64Set, strIn) - 1
        End If

    End Function

#End Region

#Region " Email Functions "

    ''' <summary>
    ''' Sends nothing and raises nothing when the Server setting, the recipient or the EMail sender
    ''' setting is empty. An intType of 1 selects an HTML body, and any other value selects plain
    ''' text. The function never assigns a return value.
    ''' </summary>
    Private Function EmailSend(ByVal strTo As String, ByVal strSubject As String, ByVal strBody As String, ByVal intType As Short)

        Dim oMail As New MailMessage

        If GetSystem("Server") <> "" And strTo <> "" Then

            Dim strEMail As String = GetSystem("EMail")

            If strEMail <> "" Then

                Dim strUsername As String = GetSystem("Username")
                Dim strPassword As String = GetSystem("Password")

                oMail.To = strTo
                oMail.From = strEMail

                If intType = 1 Then
                    oMail.BodyFormat = MailFormat.Html
                Else
                    oMail.BodyFormat = MailFormat.Text
                End If

                oMail.Priority = MailPriority.Normal
                oMail.Subject = strSubject
                oMail.Body = strBody

                ' A non-empty Username setting adds the CDO authentication, user name and password
                ' fields. Both branches set the same port, SSL and 60-second timeout fields.
                If strUsername <> "" Then

                    oMail.Fields.Add("http://schemas.microsoft.com/cdo/configuration/smtpauthenticate", "1")
                    oMail.Fields.Add("http://schemas.microsoft.com/cdo/configuration/sendusername", strUsername)
                    oMail.Fields.Add("http://schemas.microsoft.com/cdo/configuration/sendpassword", strPassword)
                    oMail.Fields.Add("http://schemas.microsoft.com/cdo/configuration/smtpserverport", GetSystem("SMTPPort"))

                    ' The setting is converted to a number for the comparison, so any value other
                    ' than 0 turns SSL on.
                    If GetSystem("UseSSL") = 0 Then
                        oMail.Fields.Add("http://schemas.microsoft.com/cdo/configuration/smtpusessl", False)
                    Else
                        oMail.Fields.Add("http://schemas.microsoft.com/cdo/configuration/smtpusessl", True)
                    End If

                    oMail.Fields.Add("http://schemas.microsoft.com/cdo/configuration/smtpconnectiontimeout", 60)

                Else

                    oMail.Fields.Add("http://schemas.microsoft.com/cdo/configuration/smtpserverport", GetSystem("SMTPPort"))

                    If GetSystem("UseSSL") = 0 Then
                        oMail.Fields.Add("http://schemas.microsoft.com/cdo/configuration/smtpusessl", False)
                    Else
                        oMail.Fields.Add("http://schemas.microsoft.com/cdo/configuration/smtpusessl", True)
                    End If

                    oMail.Fields.Add("http://schemas.microsoft.com/cdo/configuration/smtpconnectiontimeout", 60)

                End If

                ' SmtpMail.SmtpServer is shared across the process, so it is set right before each
                ' send.
                SmtpMail.SmtpServer = GetSystem("Server")
                SmtpMail.Send(oMail)

            End If

        End If

        oMail = Nothing

    End Function

#End Region

#Region " Graph Functions "

    ''' <summary>
    ''' Produces one pair of images for each distinct BaseDN, because the query groups on it.
    ''' </summary>
    Private Function GenerateGraphs()

        Dim j As Integer = 0
        Dim objLFADODB As Object
        objLFADODB = CreateObject("ADODB.Connection")

        With objLFADODB
            .Open(DSN)
        End With

        Dim objLFRS, strQuery

        objLFRS = CreateObject("ADODB.Recordset")
        strQuery = "select BaseDN from lfUsers group by BaseDN"
        With objLFRS
            .Open(strQuery, objLFADODB)

            Try
            ' An empty recordset has both BOF and EOF true, so the loop body never runs.
            Do While Not .Bof And Not .eof
                Dim strBaseDN As String = .Fields(0).Value
                ' Each file name gets its own GUID, and the second name also ends in "b", so the
                ' two images never share a name.
                Dim strFile As String = Guid.NewGuid.ToString + ".png"

                Call MakeGraphs(strBaseDN, strFile, Guid.NewGuid.ToString + "b.png")

                .MoveNext()
            Loop

            Finally
                .Close()
                objLFADODB.Close()
            End Try
        End With
        objLFRS = Nothing

        objLFADODB = Nothing

    End Function

    ''' <summary>
    ''' Unlike GenerateGraphs, runs once for every lfUsers row, keyed by ID. Users that share a
    ''' BaseDN each get their own images.
    ''' </summary>
    Private Function GenerateGraphsint41()

        Dim j As Integer = 0
        Dim objLFADODB As Object
        objLFADODB = CreateObject("ADODB.Connection")

        With objLFADODB
            .Open(DSN)
        End With

        Dim objLFRS, strQuery

        objLFRS = CreateObject("ADODB.Recordset")
        strQuery = "select ID, BaseDN from lfUsers"
        With objLFRS
            .Open(strQuery, objLFADODB)

            Try
            Do While Not .Bof And Not .eof
                Dim intOwnerID As Integer = .Fields(0).Value
                Dim strBaseDN As String = .Fields(1).Value
                Dim strFile As String = Guid.NewGuid.ToString + ".png"

                Call MakeGraphsint41(intOwnerID, strBaseDN, strFile, Guid.NewGuid.ToString + "b.png")

                .MoveNext()
            Loop

            Finally
                .Close()
                objLFADODB.Close()
            End Try
        End With
        objLFRS = Nothing

        objLFADODB = Nothing

    End Function

    ''' <summary>
    ''' DisplayChart must run first, because it loads the data for this BaseDN into the shared
    ''' charts. The annotations are then cleared so captions from earlier rows do not pile up before
    ''' each chart is exported.
    ''' </summary>
    Private Function MakeGraphs(ByVal strBaseDN As String, ByVal strPicName1 As String, ByVal strPicName2 As String)

        Call DisplayChart(strBaseDN)

        Dim an1 As New Annotation()
        Dim an2 As New Annotation()

        VbChartWin1.Chart.AnnotationList.Clear()

        With an1
            .AutoSizeText = False
            .Background.Transparency = 100
            .CoupleToObject = 2
            .Location = New Point(9, 231)
            .Name = "GridBottomTitle"
            .Size = New Size(301, 20)
            ' Builds the caption from the date part of yesterday and of now, keeping the text
            ' before the first space of each value's default string form. This depends on that
            ' string form containing a space.
            .Text = "All Activity: " & Left(DateAdd(DateInterval.Day, -1, Now), InStr(DateAdd(DateInterval.Day, -1, Now), " ") - 1) & " - " & Left(Now, InStr(Now, " ") - 1)
            .TextFormat.DrawShadow = True
            .TextFormat.Font = New System.Drawing.Font("Arial", 9.75)
            .TextFormat.HorizontalAlignment = StringAlignment.Center
            .TextFormat.VerticalAlignment = StringAlignment.Center
        End With

        VbChartWin1.Chart.AnnotationList.Add(an1)

        ' The setting and the file name are joined with no separator, so GraphLocation must
        ' already end in one.
        VbChartWin1.Chart.Export(GetSystem("GraphLocation") & strPicName1)

        VbChartWin3.Chart.AnnotationList.Clear()
        VbChartWin3.AlternateContextMenu = Nothing

        With an2
            .AutoSizeText = False
            .Background.Transparency = 100
            .CoupleToObject = 2
            .Location = New Point(57, 231)
            .Name = "GridBottomTitle"
            .Size = New Size(281, 20)
            .Text = "Object Edits: " & Left(DateAdd(DateInterval.Day, -1, Now), InStr(DateAdd(DateInterval.Day, -1, Now), " ") - 1) & " - " & Left(Now, InStr(Now, " ") - 1)
            .TextFormat.DrawShadow = True
            .TextFormat.Font = New System.Drawing.Font("Arial", 9.75)
            .TextFormat.HorizontalAlignment = StringAlignment.Center
            .TextFormat.VerticalAlignment = StringAlignment.Center
        End With

        VbChartWin3.Chart.AnnotationList.Add(an2)

        ' The second image uses the "Object Edits" caption, placed and sized differently from the
        ' first.
        VbChartWin3.Chart.Export(GetSystem("GraphLocation") & strPicName2)

        ' WriteViews receives both exported file names together with the BaseDN they were drawn
        ' for.
        Call WriteViews(strPicName1, strPicName2, strBaseDN)

    End Function

    ''' <summary>
    ''' Matches MakeGraphs except for the data source. It loads the charts through DisplayChartint41
    ''' using the owner ID, and it keys the views by that ID.
    ''' </summary>
    Private Function MakeGraphsint41(ByVal intOwnerID As Integer, ByVal strBaseDN As String, ByVal strPicName1 As String, ByVal strPicName2 As String)

        Call DisplayChartint41(intOwnerID, strBaseDN)

        Dim an1 As New Annotation()
        Dim an2 As New Annotation()

        VbChartWin1.Chart.AnnotationList.Clear()

        With an1
            .AutoSizeText = False
            .Background.Transparency = 100
            .CoupleToObject = 2
            .Location = New Point(9, 231)
            .Name = "GridBottomTitle"
            .Size = New Size(301, 20)
            .Text = "All Activity: " & Left(DateAdd(DateInterval.Day, -1, Now), InStr(DateAdd(DateInterval.Day, -1, Now), " ") - 1) & " - " & Left(Now, InStr(Now, " ") - 1)
            .TextFormat.DrawShadow = True
            .TextFormat.Font = New System.Drawing.Font("Arial", 9.75)
            .TextFormat.HorizontalAlignment = StringAlignment.Center
            .TextFormat.VerticalAlignment = StringAlignment.Center
        End With

        VbChartWin1.Chart.AnnotationList.Add(an1)

        VbChartWin1.Chart.Export(GetSystem("GraphLocation") & strPicName1)

        VbChartWin3.Chart.AnnotationList.Clear()
        VbChartWin3.AlternateContextMenu = Nothing

        With an2
            .AutoSizeText = False
            .Background.Transparency = 100
            .CoupleToObject = 2
            .Location = New Point(57, 231)
            .Name = "GridBottomTitle"
            .Size = New Size(281, 20)
            .Text = "Object Edits: " & Left(DateAdd(DateInterval.Day, -1, Now), InStr(DateAdd(DateInterval.Day, -1, Now), " ") - 1) & " - " & Left(Now, InStr(Now, " ") - 1)
            .TextFormat.DrawShadow = True
            .TextFormat.Font = New System.Drawing.Font("Arial", 9.75)
            .TextFormat.HorizontalAlignment = StringAlignment.Center
            .TextFormat.VerticalAlignment = StringAlignment.Center
        End With

        VbChartWin3.Chart.AnnotationList.Add(an2)

        VbChartWin3.Chart.Export(GetSystem("GraphLocation") & strPicName2)

        ' The owner ID is passed as text in the place where MakeGraphs passes the BaseDN.
        Call WriteViewsint41(strPicName1, strPicName2, CStr(intOwnerID))

    End Function

    ''' <summary>
    ''' Returns the Count from the lfStats row with the latest TStamp that matches both intType and
    ''' the DN. When no row matches, it returns 0.
    ''' </summary>
    Private Function GetStats(ByVal strBaseDN As String, ByVal intType As Integer) As Integer

        ' Every "--" is removed from the DN before the query is built, so a DN containing one is
        ' matched without it.
        strBaseDN = Replace(strBaseDN, "--", "")

        Dim objLFADODB As Object
        objLFADODB = CreateObject("ADODB.Connection")

        With objLFADODB
            .Open(DSN)
        End With

        Dim objLFRS, strQuery As Object, intValue As Integer

        objLFRS = CreateObject("ADODB.Recordset")
        ' Single quotes in the DN are doubled inside the string literal. TOP 1 combined with
        ' TStamp descending selects the newest row.
        strQuery = "select top 1 a.[Count] from lfStats a where a.[Type] = " & intType & " And a.[DNReference] = '" & Replace(strBaseDN, "'", "''") & "' order by a.[TStamp] desc"
        With objLFRS
            .Open(strQuery, objLFADODB)

            ' Both the EOF and the BOF checks must be false before the first row is read.
            If Not .EOF And Not .BOF Then
                intValue = .Fields(0).Value
            Else
                intValue = 0
            End If
            .Close()
        End With
        objLFRS = Nothing

        objLFADODB.Close()
        objLFADODB = Nothing

        GetStats = intValue

    End Function

#End Region

End Class
