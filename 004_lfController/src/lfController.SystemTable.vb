' Reads and writes single columns of the lfSystem table through late-bound ADODB objects, opening
' a new connection from DSN per call and closing it in a Finally block. GetSystem returns the
' first row's value, or an empty string when there are no rows; SetSystem writes text to that
' column.
Option Explicit On 
Imports System.ServiceProcess
Imports System.Data.OleDb
Imports Microsoft.Win32
Imports System.Math

Partial Public Class lfController
    Inherits System.ServiceProcess.ServiceBase

#Region " System Table "

    Private Function GetSystem(ByVal strFieldName As String)
        Dim param As Object
        Dim objConn As Object = CreateObject("ADODB.Connection")
        Call objConn.Open(DSN)
        Try

        Dim objRS As Object = CreateObject("ADODB.Recordset")
        ' The field name is inserted into the SQL as given, so callers must pass a valid column
        ' name.
        Dim SQL As Object = "select top 1 " & strFieldName & " from lfSystem"

        Call objRS.Open(SQL, objConn)
        ' Both flags false means at least one row came back.
        If Not objRS.EOF And Not objRS.BOF Then
            param = objRS.Fields(0).Value
        Else
            param = ""
        End If
        objRS.Close()
        objRS = Nothing
        Finally
        objConn.Close()
        objConn = Nothing
        End Try

        Return param
    End Function

    Private Function SetSystem(ByVal strFieldName As String, ByVal strValue As String)
        Dim param As Object
        Dim objConn As Object = CreateObject("ADODB.Connection")
        Call objConn.Open(DSN)
        Try

        Dim objRS As Object = CreateObject("ADODB.Recordset")
        ' Doubling single quotes keeps the value inside the SQL literal; with no WHERE clause,
        ' every row is updated.
        Dim SQL As Object = "update lfSystem set " & strFieldName & " = '" & Replace(strValue, "'", "''") & "'"

        Call objRS.Open(SQL, objConn)
        objRS = Nothing
        Finally
        objConn.Close()
        objConn = Nothing
        End Try

        Return param
    End Function
#End Region

End Class
