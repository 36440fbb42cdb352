' Saves a client license message in the lfConfig table under the name CELicenseMessage, updating
' the stored row when one exists and inserting it otherwise.
Imports System
Imports System.ServiceProcess
Imports System.Timers
Imports System.Data.SqlClient
Imports VBChart
Imports VBChartGif
Imports System.Web.Mail

Partial Public Class lfController
    Inherits System.ServiceProcess.ServiceBase

    Private Function PutMessageClient(ByVal strMessage As String) As String
        Dim Conn As Object
        Dim rs As Object
        Dim strSafeMessage As String

        ' Doubling single quotes keeps the message inside its SQL string literal, so it's becomes
        ' it''s and is stored as it's.
        strSafeMessage = Replace(strMessage, "'", "''")

        ' create the record set object
        Conn = CreateObject("ADODB.Connection")
        Conn.Open(DSN)
        rs = CreateObject("ADODB.Recordset")
        rs.Open("SELECT TOP 1 ID from lfConfig where Name = 'CELicenseMessage'", Conn)
        ' The lookup found at least one row only when BOF and EOF are both false.
        If Not rs.BOF And Not rs.EOF Then
            rs.Close()
            rs.Open("update lfConfig set string = '" & strSafeMessage & "' where Number = 2 and Name = 'CELicenseMessage'", Conn)
        Else
            rs.Close()
            ' New rows get Number 2, which matches the update's filter.
            rs.Open("insert into lfConfig (Name,String,Number,TStamp) values('CELicenseMessage','" & strSafeMessage & "',2,GETDATE())", Conn)
        End If
        Conn.Close()
        rs = Nothing
        Conn = Nothing
    End Function

End Class
