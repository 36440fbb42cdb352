' Reads settings and keeps comma-separated filter lists in the lfConfig and lfFilter tables
' through ADO, and quarantines a value by adding it to those lists and raising a message.
' Quarantine first asks CheckFilter whether the value is already on the type's "W" row. If it is
' not, Quarantine appends the value to the "Q" row and the plain row wherever it is missing, then
' reports through Messages. CheckFilter uses CleanFilter to normalise a stored list before
' matching, and inserts a blank row when the Type plus flag row is absent. Each function opens and
' closes its own connection from DSN.
Imports System
Imports System.ComponentModel
Imports System.ServiceProcess

Partial Public Class lfController
    Inherits System.ServiceProcess.ServiceBase

    ''' <summary>
    ''' Returns the String column of the first lfConfig row with Number 2 and this Name, or empty
    ''' text if there is none. An empty result for SAWInterval, SAWThreshold or SAWDisabled becomes
    ''' "6", "1000" or "0", and this also applies when the row exists but is blank.
    ''' </summary>
    Private Function GetConfig(ByVal strVar As String) As String
        Dim cnn As Object
        cnn = CreateObject("ADODB.Connection")
        cnn.Open(DSN)
        Dim rs As Object
        rs = CreateObject("ADODB.Recordset")
        Try
        rs.Open("SELECT TOP 1 String from lfConfig where Number = 2 and Name = '" & Replace(strVar, "'", "''") & "'", cnn)
        If Not rs.BOF And Not rs.EOF Then
            GetConfig = rs.Fields(0).Value
        Else
            GetConfig = ""
        End If
        rs.Close()
        If strVar = "SAWInterval" Then
            If GetConfig = "" Then
                GetConfig = "6"
            End If
        ElseIf strVar = "SAWThreshold" Then
            If GetConfig = "" Then
                GetConfig = "1000"
            End If
        ElseIf strVar = "SAWDisabled" Then
            If GetConfig = "" Then
                GetConfig = "0"
            End If
        End If
        Finally
            ' The Finally block closes the connection even when the query throws; the two releases
            ' after End Try run only on success.
            cnn.Close()
        End Try
        rs = Nothing
        cnn = Nothing
    End Function

    ''' <summary>
    ''' Returns Nothing when the value is already on the "W" row, or when building or sending the
    ''' message throws; otherwise it returns whatever Messages returns.
    ''' </summary>
    Private Function Quarantine( _
    ByVal strType As String, _
    ByVal strVar As String, _
    ByVal strValue As String, _
    ByVal intCount As Integer, _
    ByVal strHours As String) As String
        If CheckFilter(strType, strVar, strValue, "W") = 0 Then
            Dim cnn As Object
            cnn = CreateObject("ADODB.Connection")
            cnn.Open(DSN)
            Dim rs As Object
            Dim strSQL As String
            Dim strFields As String
            rs = CreateObject("ADODB.Recordset")
            ' CheckFilter inserts the "Q" row when it is missing, so by this select the row
            ' normally exists.
            If CheckFilter(strType, strVar, strValue, "Q") = 0 Then
                strSQL = "select top 1 " & strVar & _
                    " from lfFilter where Type = '" & _
                    Replace(strType, "'", "''") & "Q'"
                rs.Open(strSQL, cnn)
                If Not rs.BOF And Not rs.EOF Then
                    strFields = rs.Fields(0).Value
                    rs.Close()
                    ' An empty column takes the value alone; otherwise the value is appended, so
                    ' "a,b" plus "c" becomes "a,b,c".
                    If strFields = "" Then
                        strSQL = "update lfFilter set " & strVar & _
                            " = '" & Replace(strValue, "'", "''") & _
                            "' where Type = '" & Replace(strType, "'", "''") & "Q'"
                    Else
                        strSQL = "update lfFilter set " & strVar & _
                            " = '" & Replace(strFields, "'", "''") & _
                            "," & Replace(strValue, "'", "''") & _
                            "' where Type = '" & Replace(strType, "'", "''") & "Q'"
                    End If
                    rs.Open(strSQL, cnn)
                Else
                    rs.Close()
                End If
            End If
            ' This repeats the append on the row whose Type has no suffix.
            If CheckFilter(strType, strVar, strValue, "") = 0 Then
                strSQL = "select top 1 " & strVar & _
                    " from lfFilter where Type = '" & _
                    Replace(strType, "'", "''") & "'"
                rs.Open(strSQL, cnn)
                If Not rs.BOF And Not rs.EOF Then
                    strFields = rs.Fields(0).Value
                    rs.Close()
                    If strFields = "" Then
                        strSQL = "update lfFilter set " & strVar & _
                            " = '" & Replace(strValue, "'", "''") & _
                            "' where Type = '" & Replace(strType, "'", "''") & "'"
                    Else
                        strSQL = "update lfFilter set " & strVar & _
                            " = '" & Replace(strFields, "'", "''") & _
                            "," & Replace(strValue, "'", "''") & _
                            "' where Type = '" & Replace(strType, "'", "''") & "'"
                    End If
                    rs.Open(strSQL, cnn)
                Else
                    rs.Close()
                End If
            End If
            Try
                Dim intFacility As Integer = 10
                Dim strSource As String
                Dim strDescription As String
                Dim intCategory As Short
                Dim strCategory As String
                Dim strStyle As String
                ' Client login, computer and IP address filters on Agent are reported under the
                ' Logins category instead of Security.
                If strType = "Agent" And _
                    ((strVar = "ClientLoginFilter" Or strVar = "ComputerFilter") Or strVar = "IPAddressFilter") Then
                    strType = "Logins"
                End If
                strSource = Replace( _
                    Replace( _
                    Replace( _
                    Replace( _
                    Replace(strVar & _
                        ": " & strValue, "Filter", "") _
                    , "Login", "") _
                    , "Computer", "Target") _
                    , "IPAddress", "Source") _
                    , "Attribute", "Category")
                strDescription = "Generated " & intCount & _
                    " logs in the last " & strHours & " hour(s)."
                intCategory = 3
                ' For example, "Agent" gives "Security Quarantine", "NS" gives "App/System
                ' Quarantine" and "Logins" gives "Logins Quarantine".
                strCategory = Replace( _
                    Replace(strType, "Agent", "Security"), "NS", "App/System") & _
                    " Quarantine"
                strStyle = "#FF0000"
                Quarantine = Me.Messages(1, strSource, strDescription, intCategory, strCategory, strStyle, intFacility)
            Catch ex As Exception
            End Try
            cnn.Close()
            rs = Nothing
            cnn = Nothing
        End If
    End Function

    ''' <summary>
    ''' Trims every comma-separated entry and drops blank ones, so " a, ,b ," becomes "a,b". Input
    ''' with no non-blank entries returns no text.
    ''' </summary>
    Private Function CleanFilter(ByVal strFilter As String) As String
        Dim varFilters As Object
        Dim x As Integer
        varFilters = Split(strFilter, ",")
        If UBound(varFilters) >= 0 Then
            For x = 0 To UBound(varFilters)
                If Trim(varFilters(x)) <> "" Then
                    If CleanFilter = "" Then
                        CleanFilter = Trim(varFilters(x))
                    Else
                        CleanFilter = CleanFilter & "," & Trim(varFilters(x))
                    End If
                End If
            Next
        End If
        varFilters = Nothing
    End Function

    ''' <summary>
    ''' Returns 1 only when strValue exactly equals one entry in the strVar column of the row whose
    ''' Type is strType followed by strFlag, and returns 0 otherwise.
    ''' </summary>
    Private Function CheckFilter(ByVal strType As String, ByVal strVar As String, ByVal strValue As String, ByVal strFlag As String) As Short
        CheckFilter = 0
        Dim cnn As Object
        cnn = CreateObject("ADODB.Connection")
        cnn.Open(DSN)
        Dim rs As Object
        Dim strSQL As String
        rs = CreateObject("ADODB.Recordset")
        strSQL = "select top 1 " & strVar & _
            " from lfFilter where Type = '" & Replace(strType, "'", "''") & Replace(strFlag, "'", "''") & "'"
        rs.Open(strSQL, cnn)
        If Not rs.BOF And Not rs.EOF Then
            ' Wrapping both sides in commas matches whole entries only, so "ab" is not found in
            ' "cab,d" because ",ab," does not occur in ",cab,d,".
            If InStr("," & Me.CleanFilter(rs.Fields(0).Value) & ",", "," & strValue & ",") > 0 Then
                CheckFilter = 1
            End If
            rs.Close()
        Else
            rs.Close()
            ' When the row is missing, a row named type plus flag (such as "AgentQ") is created
            ' with every filter column blank, and the result stays 0.
            strSQL = "insert into lfFilter (Type, EventIDFilter, " & _
                "ClientFilter, TargetFilter, ClientLoginFilter, " & _
                "ComputerFilter, IPAddressFilter, " & _
                "AttributeFilter, ObjectFilter, ParamFilter) " & _
                "Values('" & Replace(strType, "'", "''") & Replace(strFlag, "'", "''") & "','','','','','','','','','')"
            rs.Open(strSQL, cnn)
        End If
        cnn.Close()
        rs = Nothing
        cnn = Nothing
    End Function

End Class
