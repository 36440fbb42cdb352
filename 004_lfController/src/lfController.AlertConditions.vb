' Builds query text and message lists from the lfAlertConditions rows of one alert. Each function
' opens its own ADODB connection on DSN, reads the rows, closes the connection and returns a
' string. GetConditionsString and GetContainsString return fragments that begin with " and", so
' they can follow an existing condition. GetContainsString2 and GetContainsString3 join the raw
' messages for IsNot 1 and IsNot 0 with the literal separator "[LCBR]".
Option Strict Off
Option Explicit On 

Imports System.ServiceProcess
Imports System.Configuration.Install

Partial Public Class lfController
    Inherits System.ServiceProcess.ServiceBase

#Region "Declarations"
#End Region

    ''' <summary>
    ''' IsNot codes 2 to 5 become inequality tests on the [String] column of aliases c, g, k and q,
    ''' and other codes are skipped. With no such rows the result stays Nothing. Example: IsNot 3
    ''' with Message O'Neil gives " and g.[String] &lt;&gt; 'O''Neil'".
    ''' </summary>
    Private Function GetConditionsString(ByVal intAlertID As Integer) As String
        Dim strNo As String
        Dim rs As Object
        Dim sql As Object
        Dim cn As Object

        cn = CreateObject("ADODB.Connection")
        cn.Open(DSN)
        rs = CreateObject("ADODB.Recordset")
        sql = "select IsNot, Message from lfAlertConditions where AlertID = " & intAlertID
        rs.Open(sql, cn)
        ' The loop stops at EOF. An empty recordset is both EOF and BOF, so the body never runs.
        While Not rs.EOF And Not rs.BOF
            If rs.Fields(0).Value = 2 Then
                strNo = strNo & " and c.[String] <> '" & Replace(rs.Fields(1).Value, "'", "''") & "'"
            ElseIf rs.Fields(0).Value = 3 Then
                strNo = strNo & " and g.[String] <> '" & Replace(rs.Fields(1).Value, "'", "''") & "'"
            ElseIf rs.Fields(0).Value = 4 Then
                strNo = strNo & " and k.[String] <> '" & Replace(rs.Fields(1).Value, "'", "''") & "'"
            ElseIf rs.Fields(0).Value = 5 Then
                strNo = strNo & " and q.[String] <> '" & Replace(rs.Fields(1).Value, "'", "''") & "'"
            End If
            rs.MoveNext()
        End While
        rs.Close()
        rs = Nothing
        cn.Close()
        cn = Nothing

        Return strNo

    End Function

    ''' <summary>
    ''' strString is inserted unescaped as the column argument of contains, while each message
    ''' becomes a quoted phrase inside one search condition.
    ''' </summary>
    Private Function GetContainsString(ByVal intAlertID As Integer, ByVal strString As String) As String
        Dim rs As Object
        Dim sql As Object
        Dim cn As Object
        Dim strReturn As String
        Dim strYes As String
        Dim blnOR As Boolean

        cn = CreateObject("ADODB.Connection")
        cn.Open(DSN)
        rs = CreateObject("ADODB.Recordset")
        ' Sorting by IsNot ascending means the first row decides the shape. If that first row has
        ' IsNot 1, blnOR is set and every phrase is joined with "or" under one "not contains".
        ' Otherwise later rows are added with "and" or "and not".
        sql = "select IsNot, Message from lfAlertConditions where AlertID = " & intAlertID & " order by IsNot asc"
        rs.Open(sql, cn)
        While Not rs.EOF And Not rs.BOF
            If strYes = "" And rs.Fields(0).Value = 1 Then
                blnOR = True
                ' Messages are escaped twice: single quotes are doubled for the SQL literal, and
                ' double quotes are doubled for the phrase. Example: rows (0,"a") and (1,"b") with
                ' column x give " and contains(x,'"a" and not "b"')".
                strYes = " and not contains(" & strString & ",'""" & Replace(Replace(rs.Fields(1).Value, "'", "''"), """", """""") & """"
            ElseIf strYes = "" Then
                strYes = " and contains(" & strString & ",'""" & Replace(Replace(rs.Fields(1).Value, "'", "''"), """", """""") & """"
            Else
                If blnOR Then
                    strYes = strYes & " or """ & Replace(Replace(rs.Fields(1).Value, "'", "''"), """", """""") & """"
                Else
                    If rs.Fields(0).Value = 1 Then
                        strYes = strYes & " and not """ & Replace(Replace(rs.Fields(1).Value, "'", "''"), """", """""") & """"
                    Else
                        strYes = strYes & " and """ & Replace(Replace(rs.Fields(1).Value, "'", "''"), """", """""") & """"
                    End If
                End If
            End If
            rs.MoveNext()
        End While
        rs.Close()
        rs = Nothing
        cn.Close()
        cn = Nothing
        ' The closing quote and parenthesis are added only when a phrase was built, so a missing
        ' row yields Nothing, not a broken fragment.
        If Not strYes = "" Then strReturn = strYes & "')"
        Return strReturn

    End Function

    Private Function GetContainsString2(ByVal intAlertID As Integer) As String
        Dim rs As Object
        Dim sql As Object
        Dim cn As Object
        Dim strReturn As String

        cn = CreateObject("ADODB.Connection")
        cn.Open(DSN)
        rs = CreateObject("ADODB.Recordset")
        ' The messages are returned unescaped and joined by "[LCBR]". The result is Nothing when
        ' no row has IsNot 1.
        sql = "select Message from lfAlertConditions where AlertID = " & intAlertID & " and IsNot = 1"
        rs.Open(sql, cn)
        While Not rs.EOF And Not rs.BOF
            If strReturn = "" Then
                strReturn = rs.Fields(0).Value
            Else
                strReturn = strReturn & "[LCBR]" & rs.Fields(0).Value
            End If
            rs.MoveNext()
        End While
        rs.Close()
        rs = Nothing
        cn.Close()
        cn = Nothing
        Return strReturn

    End Function

    Private Function GetContainsString3(ByVal intAlertID As Integer) As String
        Dim rs As Object
        Dim sql As Object
        Dim cn As Object
        Dim strReturn As String

        cn = CreateObject("ADODB.Connection")
        cn.Open(DSN)
        rs = CreateObject("ADODB.Recordset")
        ' This matches GetContainsString2 but selects the rows with IsNot 0.
        sql = "select Message from lfAlertConditions where AlertID = " & intAlertID & " and IsNot = 0"
        rs.Open(sql, cn)
        While Not rs.EOF And Not rs.BOF
            If strReturn = "" Then
                strReturn = rs.Fields(0).Value
            Else
                strReturn = strReturn & "[LCBR]" & rs.Fields(0).Value
            End If
            rs.MoveNext()
        End While
        rs.Close()
        rs = Nothing
        cn.Close()
        cn = Nothing
        Return strReturn

    End Function

End Class
