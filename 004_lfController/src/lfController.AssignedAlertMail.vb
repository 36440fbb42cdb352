' Emails the owners of alert messages flagged for mail, then clears those flags. EMailReassigned
' reads lfMessages joined to lfUsers where EmailSend is 1 or 10 and sends one mail per row that
' has an address. For flag 1 rows it calls GetAssignedBy, which looks up the newest matching
' lfNotes entry to build the subject. Each function opens and closes its own ADODB connection on
' DSN.
Imports Microsoft.Win32
Imports System.Web.Mail
Imports System.ServiceProcess
Imports System.io
Imports System.Data.ODBC

Partial Public Class lfController
    Inherits System.ServiceProcess.ServiceBase
#Region " Email Functions "
    Private Function EMailReassigned()
        Dim intNewLast As Integer
        Dim objConnection, objRecordSet As Object
        Dim strSQL, strMessage, strWebServer As String
        strWebServer = GetSystem("WebServer")
        If InStr(1, strWebServer, "https://", 1) = 0 And InStr(1, strWebServer, "http://", 1) = 0 Then strWebServer = "http://" & strWebServer
        objConnection = CreateObject("ADODB.Connection")
        objConnection.Open(DSN)
        objRecordSet = CreateObject("ADODB.Recordset")
        strSQL = "select a.[ID], b.[Username], b.[EMail], a.[Subject], a.[Message], a.[VKey], a.[EmailSend] from lfMessages a inner join lfUsers b on a.[OwnerID] = b.[ID] where a.[EmailSend] = 1 Or a.[EmailSend] = 10 order by a.[ID] desc"
        objRecordSet.Open(strSQL, objConnection)
        Do While Not objRecordSet.EOF And Not objRecordSet.BOF
            ' Rows without an address are skipped, but if their ID is below intNewLast the final
            ' update still clears their flag.
            If objRecordSet.Fields(2).Value <> "" Then
                ' Rows come in descending ID order, so the first row with an address has the highest ID.
                If intNewLast = 0 Then intNewLast = objRecordSet.Fields(0).Value
                ' Flag 1 is an assignment mail: it carries the ticket number and an alertdetail
                ' link built from VKey, followed by the stored message.
                If objRecordSet.Fields(6).Value = 1 Then
                    strMessage = "Ticket Number: " & objRecordSet.Fields(0).Value & vbCrLf & "Go to Alert Manager: " & strWebServer & GetSystem("LogClarityLocation") & "alertdetail.asp?key=" & objRecordSet.Fields(5).Value & vbCrLf & vbCrLf
                    strMessage = strMessage & objRecordSet.Fields(4).Value
                    Try
                        ' A send failure is caught and ignored, so one bad row does not stop the
                        ' loop.
                        EmailSend(objRecordSet.Fields(2).Value, Replace(objRecordSet.Fields(3).Value, "Triggered", "Assigned" & GetAssignedBy(objRecordSet.Fields(0).Value, objRecordSet.Fields(1).Value)), strMessage, 2)
                    Catch x As Exception

                    End Try
                ElseIf objRecordSet.Fields(6).Value = 10 Then
                    ' Flag 10 sends the stored subject and message unchanged.
                    strMessage = objRecordSet.Fields(4).Value
                    Try
                        EmailSend(objRecordSet.Fields(2).Value, objRecordSet.Fields(3).Value, strMessage, 2)
                    Catch x As Exception

                    End Try
                End If
            End If
            objRecordSet.MoveNext()
        Loop
        objRecordSet.Close()
        If intNewLast > 0 Then
            ' Only IDs up to the highest one read are reset, so rows with larger IDs added after
            ' the select keep their flag for the next run.
            strSQL = "update lfMessages set EmailSend = 0 where (EmailSend = 1 Or EmailSend = 10) and ID <= " & intNewLast
            objRecordSet.Open(strSQL, objConnection)
        End If
        objConnection.Close()
        objRecordSet = Nothing
        objConnection = Nothing
    End Function
    Private Function GetAssignedBy(ByVal intID As Integer, ByVal strTo As String) As String
        Dim objConnection, objRecordSet As Object
        Dim strSQL As String

        objConnection = CreateObject("ADODB.Connection")
        objConnection.Open(DSN)
        objRecordSet = CreateObject("ADODB.Recordset")
        ' Single quotes in the username are doubled for the SQL literal; the newest matching note
        ' wins.
        strSQL = "select top 1 Note from lfNotes where messagesid = " & intID & " and Note like 'Alert assigned to " & Replace(strTo, "'", "''") & "%' order by id desc"
        objRecordSet.Open(strSQL, objConnection)
        ' For the note "Alert assigned to jsmith by admin" this returns " by admin"; with no note
        ' the result stays Nothing, and the subject gets just "Assigned".
        If Not objRecordSet.BOF And Not objRecordSet.EOF Then GetAssignedBy = Replace(objRecordSet.Fields(0).Value, "Alert assigned to " & strTo, "")
        objRecordSet.Close()
        objConnection.Close()
        objRecordSet = Nothing
        objConnection = Nothing
    End Function
#End Region
End Class
