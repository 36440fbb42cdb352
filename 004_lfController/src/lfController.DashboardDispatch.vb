' Runs one pass over the alerts of types 8 through 14 in lfAlerts and hands each alert to a
' generator chosen by its type. It opens its own ADO connection from DSN and first deletes lfStats
' rows of types 108 to 111. It then reads each alert row into typed locals and keeps its command
' only if the path is under C:\LCSCRIPTS\. Types 8 to 11 share GenerateDashboard, while 12, 13 and
' 14 each have their own routine. A failing alert is logged through WriteAppLog and the pass
' continues.
Option Strict Off
Option Explicit On 
Imports System
Imports System.Diagnostics
Imports System.ServiceProcess
Imports VB = Microsoft.VisualBasic
Imports System.Configuration.Install
Imports System.Web
Imports System.Web.Mail

Partial Public Class lfController
    Inherits System.ServiceProcess.ServiceBase

#Region " Private Declarations "
#End Region
#Region "Dashboard Processing"

    Private Function ProcessDashboard()
        Dim strFilter As String
        Dim lDateLastProcessed As Long
        Dim lLogCount As Integer
        Dim lSuppressUntil As Integer
        Dim lOwnerID As Integer
        Dim lAlertID As Integer
        Dim iType As Short
        Dim iSeverity As Short
        Dim sAlertCategory As String
        Dim strKill As String
        Dim sComputerName As String
        Dim sCommand As String
        Dim sSQL As String
        Dim rsAlert As Object
        Dim objDB As Object

        Try

            objDB = CreateObject("ADODB.Connection")
            objDB.Open(DSN)

            '***************************************
            'Lets go ahead a process the virtual alerts
            '***************************************
            rsAlert = CreateObject("ADODB.Recordset")
            ' Every lfStats row of types 108 through 111 is removed before any alert is read, and
            ' the same recordset object is then reused for the select.
            rsAlert.Open("delete from lfStats where (Type = 108 or Type = 109 or Type = 110 or Type = 111)", objDB)
            ' Column order here fixes the indexes 0 to 11 read below.
            sSQL = "select ID,Name,Type,Suppression,EMail,LastProcessed,OwnerID,Severity,AlertCategory,Color,LogCount,Command from lfAlerts where Type > 7 and Type < 15"
            rsAlert.Open(sSQL, objDB)
            ' An empty result has both EOF and BOF set, so the loop body never runs.
            Do While Not rsAlert.EOF And Not rsAlert.BOF
                ' A Null column cannot convert to these typed locals. Such a row is skipped and
                ' the pass goes on with the next alert.
                Try
                lAlertID = rsAlert(0).Value
                sComputerName = rsAlert(1).Value
                iType = rsAlert(2).Value
                lSuppressUntil = rsAlert(3).Value
                strFilter = rsAlert(4).Value
                lDateLastProcessed = rsAlert(5).Value
                lOwnerID = rsAlert(6).Value
                iSeverity = rsAlert(7).Value
                sAlertCategory = rsAlert(8).Value
                strKill = rsAlert(9).Value
                lLogCount = rsAlert(10).Value
                ' The & with "" lets a Null command become an empty string instead of failing the
                ' row.
                sCommand = rsAlert(11).Value & ""
                Catch ex As Exception
                    rsAlert.MoveNext()
                    Continue Do
                End Try
                If sCommand <> "" Then
                    ' A command is kept only when its first 13 characters are C:\LCSCRIPTS\ in any
                    ' letter case. Any other command is blanked, and the alert runs without one.
                    If UCase$(Left(sCommand, 13)) = "C:\LCSCRIPTS\" Then
                        ' This line reads the column again from the current row, so it must stay
                        ' before MoveNext. Example: c:\lcscripts\..\a|b.cmd loses ".." to give
                        ' c:\lcscripts\\a|b.cmd, then loses "|" to give c:\lcscripts\\ab.cmd, and
                        ' the doubled backslash collapses to c:\lcscripts\ab.cmd.
                        sCommand = Replace(Replace(Replace(rsAlert(11).Value, "..", ""), "|", ""), "\\", "\")
                    Else
                        sCommand = ""
                    End If
                End If
                ' Every field is already held in locals, so the cursor advances before dispatch
                ' and no branch needs its own MoveNext.
                rsAlert.MoveNext()
                ' Types 8 to 11 share one generator, which gets iType to tell them apart. Each
                ' branch logs its own failure by alert name.
                If iType = 8 Or iType = 9 Or iType = 10 Or iType = 11 Then
                    Try
                        GenerateDashboard(iType, lAlertID, sComputerName, lSuppressUntil, strFilter, lDateLastProcessed, lOwnerID, iSeverity, sAlertCategory, strKill, lLogCount, sCommand)
                    Catch ex As Exception
                        WriteAppLog("Alert " & sComputerName & " failed: " & ex.Message)
                    End Try
                ElseIf iType = 12 Then
                    Try
                        GeneratePrivUserStats12(lAlertID, sComputerName, lSuppressUntil, strFilter, lDateLastProcessed, lOwnerID, iSeverity, sAlertCategory, strKill, lLogCount, sCommand)
                    Catch ex As Exception
                        WriteAppLog("Alert " & sComputerName & " failed: " & ex.Message)
                    End Try
                ElseIf iType = 13 Then
                    Try
                        GeneratePrivUserStats13(lAlertID, sComputerName, lSuppressUntil, strFilter, lDateLastProcessed, lOwnerID, iSeverity, sAlertCategory, strKill, lLogCount, sCommand)
                    Catch ex As Exception
                        WriteAppLog("Alert " & sComputerName & " failed: " & ex.Message)
                    End Try
                ElseIf iType = 14 Then
                    Try
                        GeneratePrivUserStats14(lAlertID, sComputerName, lSuppressUntil, strFilter, lDateLastProcessed, lOwnerID, iSeverity, sAlertCategory, strKill, lLogCount, sCommand)
                    Catch ex As Exception
                        WriteAppLog("Alert " & sComputerName & " failed: " & ex.Message)
                    End Try
                End If
            Loop
            rsAlert.Close()


            objDB.Close()
        Catch ex As Exception
            Try
                ' State 0 is the ADO closed state, so only objects still open are closed, and
                ' errors while closing are swallowed.
                If rsAlert IsNot Nothing AndAlso rsAlert.State <> 0 Then rsAlert.Close()
                If objDB IsNot Nothing AndAlso objDB.State <> 0 Then objDB.Close()
            Catch
            End Try
        End Try
        ' Both COM references are dropped on the success and failure paths alike.
        rsAlert = Nothing
        objDB = Nothing
    End Function

#End Region


End Class
