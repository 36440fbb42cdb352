' Builds two chart controls from statistics for a base DN and stores HTML fragments that place the
' chart images on a web view; it also holds helpers that read registry tokens and run RC4 over
' base64 text. DisplayChart or DisplayChartint41 fills the class-level dataSet field first.
' AssignColors then gives both charts one palette, BindDataView draws the rows tagged Amy on
' VbChartWin1, and AutoBindDataView draws the rows tagged Sue on VbChartWin3. WriteViews and
' WriteViewsint41 replace a DN's lfViews rows with two fragments whose img tags point at files
' under the GraphLocationWeb setting. GetDSN, EnDeCrypt and RC4Dec share no state with the
' charting code.
Imports System.Drawing
Imports Microsoft.Win32
Imports SolvoTro.IxsaVex
Imports SolvoTro.IxsaVex.Charting

Partial Public Class lfController
    Inherits System.ServiceProcess.ServiceBase
#Region "DSN Functionality Added 10-30/04"
    ' This method creates the pictures based on what different lfViews are in the database

#Region "Write Views new"
    ''' <summary>
    ''' Replaces every lfViews row for strBaseDN with two new rows, so calling it again for the same
    ''' DN leaves exactly two rows rather than piling up duplicates. The variables are untyped, so
    ''' all ADO calls are late-bound COM calls on the connection opened from DSN.
    ''' </summary>
    Private Function WriteViews(ByVal strPic1 As String, ByVal strPic2 As String, ByVal strBaseDN As String)
        Dim rs, sql, conn
        conn = CreateObject("ADODB.Connection")
        conn.Open(DSN)
        rs = CreateObject("ADODB.Recordset")
        'Delete from lfViews based on strBaseDN
        rs.Open("delete from lfViews where DNReference = '" & Replace(strBaseDN, "'", "''") & "'", conn)

        ' The Type 1 row's Part1 opens the div and table, writes both header cells, and leaves the
        ' second row open after the [LFPIC1] cell. Part2 is the img tag for strPic1. Every literal
        ' has its single quotes doubled so it fits inside the SQL string, and HTML attribute
        ' quotes are doubled for VB.
        sql = "insert into lfViews (Type,Part1,Part2,DNReference) values(1,'" & _
        "<div align=""center""><table border=""0"" cellspacing=""0"" cellpadding=""5"">" & _
              "<tr><td align=""left"" width=""450"" bgcolor=""#000000"">" & _
              "<b><font face=""Verdana"" size=""2"" color=""#FFFFFF"">All Activity Statistics Graph</font></b></td>" & _
              "<td align=""left"" width=""50"">&nbsp;</td>" & _
              "<td align=""left"" width=""450"" bgcolor=""#000000"">" & _
              "<b><font face=""Verdana"" size=""2"" color=""#FFFFFF"">Object Edit Statistics Graph</font></b></td></tr>" & _
              "<tr><td width=""450"" height=""300"" align=""center"" bgcolor=""#FFFFFF"">[LFPIC1]</td>" & _
              "<td width=""50"" align=""left"">&nbsp;</td>','<img border=""0"" src=""" & Replace(GetSystem("GraphLocationWeb") & strPic1, "'", "''") & """ width=""390"" height=""260"">','" & Replace(strBaseDN, "'", "''") & "')"
        ' Opening a Recordset with an INSERT only runs the statement. No rows come back, and rs is
        ' reused for the next statement.
        rs.Open(sql, conn)

        ' The Type 2 row's Part1 holds the [LFPIC2] cell and closes the row, table and div, so the
        ' markup is only well formed when both rows are used together. Part2 is the img tag for
        ' strPic2, with the same fixed 390 by 260 size.
        sql = "insert into lfViews (Type,Part1,Part2,DNReference) values(2,'" & _
              "<td width=""450"" height=""300"" align=""center"" bgcolor=""#FFFFFF"">[LFPIC2]</td></tr></table></div>" & _
              "','<img border=""0"" src=""" & Replace(GetSystem("GraphLocationWeb") & strPic2, "'", "''") & """ width=""390"" height=""260"">','" & Replace(strBaseDN, "'", "''") & "')"
        rs.Open(sql, conn)

        rs = Nothing
        ' The connection is closed only on the normal path. An error in any statement above leaves
        ' it open.
        conn.Close()
        conn = Nothing
    End Function
    ''' <summary>
    ''' Writes the same two lfViews rows as WriteViews, with the same delete-then-insert order,
    ''' headers and image sizes.
    ''' </summary>
    Private Function WriteViewsint41(ByVal strPic1 As String, ByVal strPic2 As String, ByVal strBaseDN As String)
        Dim rs, sql, conn
        conn = CreateObject("ADODB.Connection")
        conn.Open(DSN)
        rs = CreateObject("ADODB.Recordset")
        'Delete from lfViews based on strBaseDN
        rs.Open("delete from lfViews where DNReference = '" & Replace(strBaseDN, "'", "''") & "'", conn)

        sql = "insert into lfViews (Type,Part1,Part2,DNReference) values(1,'" & _
        "<div align=""center""><table border=""0"" cellspacing=""0"" cellpadding=""5"">" & _
              "<tr><td align=""left"" width=""450"" bgcolor=""#000000"">" & _
              "<b><font face=""Verdana"" size=""2"" color=""#FFFFFF"">All Activity Statistics Graph</font></b></td>" & _
              "<td align=""left"" width=""50"">&nbsp;</td>" & _
              "<td align=""left"" width=""450"" bgcolor=""#000000"">" & _
              "<b><font face=""Verdana"" size=""2"" color=""#FFFFFF"">Object Edit Statistics Graph</font></b></td></tr>" & _
              "<tr><td width=""450"" height=""300"" align=""center"" bgcolor=""#FFFFFF"">[LFPIC1]</td>" & _
              "<td width=""50"" align=""left"">&nbsp;</td>','<img border=""0"" src=""" & Replace(GetSystem("GraphLocationWeb") & strPic1, "'", "''") & """ width=""390"" height=""260"">','" & Replace(strBaseDN, "'", "''") & "')"
        rs.Open(sql, conn)

        sql = "insert into lfViews (Type,Part1,Part2,DNReference) values(2,'" & _
              "<td width=""450"" height=""300"" align=""center"" bgcolor=""#FFFFFF"">[LFPIC2]</td></tr></table></div>" & _
              "','<img border=""0"" src=""" & Replace(GetSystem("GraphLocationWeb") & strPic2, "'", "''") & """ width=""390"" height=""260"">','" & Replace(strBaseDN, "'", "''") & "')"
        rs.Open(sql, conn)

        rs = Nothing
        conn.Close()
        conn = Nothing
    End Function
#End Region
    ''' <summary>
    ''' The order matters: dataSet must be assigned before BindDataView and AutoBindDataView read
    ''' its Sales table, and the color lists are reset before either chart gets its series.
    ''' </summary>
    Private Function DisplayChart(ByVal strBaseDN As String)
        dataSet = CreateDataSet(strBaseDN)
        AssignColors()
        BindDataView()
        AutoBindDataView()
    End Function
    ''' <summary>
    ''' Same sequence as DisplayChart, but the data set also needs the owner ID for the syslog
    ''' counts in the Amy rows.
    ''' </summary>
    Private Function DisplayChartint41(ByVal intOwnerID As Integer, ByVal strBaseDN As String)
        dataSet = CreateDataSetint41(intOwnerID, strBaseDN)
        AssignColors()
        BindDataView()
        AutoBindDataView()
    End Function
    ''' <summary>
    ''' Rebuilds VbChartWin1 from scratch. The Amy rows become one series, with the Sales column as
    ''' values and the Month column as labels. Removing the old series first stops repeated calls
    ''' from stacking duplicate series.
    ''' </summary>
    Private Function BindDataView()
        VbChartWin1.Chart.RemoveAllSeries()

        Dim vwDataView As DataView = New DataView(dataSet.Tables("Sales"))
        vwDataView.RowFilter = "SalesPerson = 'Amy'"
        Dim dp As SeriesData.DataViewDataProvider
        dp = New SeriesData.DataViewDataProvider(vwDataView)

        Dim series As SeriesData.Series
        series = New SeriesData.Series
        series.SeriesName = "Sales"
        series.BindComponent(SeriesData.SeriesComponent.YValues, dp, "Sales")
        series.BindComponent(SeriesData.SeriesComponent.XLabels, dp, "Month")

        VbChartWin1.Chart.AddSeries(series)

        ' The same series also supplies the pie axis labels. RecalcLayout then applies the new
        ' series and labels to the layout.
        VbChartWin1.Chart.Grid.AxisPie.LabelSeries = series
        VbChartWin1.Chart.RecalcLayout()
    End Function
    ''' <summary>
    ''' Rebuilds VbChartWin3 from the Sue rows, binding one series per listed column against the
    ''' Month labels. Each Sue row fills only one of these columns and sets the rest to zero, so
    ''' each category shows up in its own column's series.
    ''' </summary>
    Private Function AutoBindDataView()
        VbChartWin3.Chart.RemoveAllSeries()

        'Create a DataView into the Sales table, restricting results to only those in which SalesPerson equals "Sue".
        'Then use this DataView to automatically bind the chart with series for the Sales and Commission columns.
        Dim vwAmySales As DataView = New DataView(dataSet.Tables("Sales"))
        vwAmySales.RowFilter = "SalesPerson = 'Sue'"
        ' These names must match the columns created in CreateDataSet and CreateDataSetint41. A
        ' name missing from the table would make the binding fail.
        Dim arColumns() As String = {"Sales", "Commission", "Commission2", "Commission3", "Commission4", "Commission5"}
        VbChartWin3.Chart.AutoBindData(vwAmySales, arColumns, "Month")

    End Function
    ''' <summary>
    ''' Returns a new data set holding one Sales table. The Amy rows feed VbChartWin1 and the Sue
    ''' rows feed VbChartWin3. Each GetStats code is queried for strBaseDN when its row is built.
    ''' </summary>
    Private Function CreateDataSet(ByVal strBaseDN) As System.Data.DataSet
        'Create data set.
        Dim dataSet As New System.Data.DataSet()
        'Create the Sales table.
        dataSet = New System.Data.DataSet()
        Dim salesTable As DataTable = dataSet.Tables.Add("Sales")
        'Specify the columns for the Sales table.  Yes, the data for Amy and Sue are in different columns, but that's because
        'it is being inserted manually by the code below.  When using AutoBindData, the data is all in the same column.
        salesTable.Columns.Add("SalesPerson", GetType(System.String))
        salesTable.Columns.Add("Month", GetType(System.String))
        salesTable.Columns.Add("Sales", GetType(System.Int32))
        salesTable.Columns.Add("Commission", GetType(System.Int32))
        salesTable.Columns.Add("Commission2", GetType(System.Int32))
        salesTable.Columns.Add("Commission3", GetType(System.Int32))
        salesTable.Columns.Add("Commission4", GetType(System.Int32))
        salesTable.Columns.Add("Commission5", GetType(System.Int32))
        'Now just add some rows to the table.
        AddDataTableRows(salesTable, "Amy", "Successful Logons", GetStats(strBaseDN, 26), 0, 0, 0, 0, 0)
        AddDataTableRows(salesTable, "Amy", "Failed Logons", GetStats(strBaseDN, 28), 0, 0, 0, 0, 0)
        ' This value is the sum of the six counts shown one by one in the Sue rows below. For
        ' example, counts of 3, 1, 0, 2, 0 and 4 give Object Edits = 10, which equals the total of
        ' the second chart.
        AddDataTableRows(salesTable, "Amy", "Object Edits", GetStats(strBaseDN, 14) + GetStats(strBaseDN, 16) + GetStats(strBaseDN, 18) + GetStats(strBaseDN, 20) + GetStats(strBaseDN, 22) + GetStats(strBaseDN, 24), 0, 0, 0, 0, 0)


        ' Each Sue row moves its count one column to the right. The "User" count goes in Sales,
        ' "Group" in Commission, and so on up to "Contact" in Commission5. This diagonal is what
        ' gives each category its own series and color.
        AddDataTableRows(salesTable, "Sue", "User", GetStats(strBaseDN, 14), 0, 0, 0, 0, 0)
        AddDataTableRows(salesTable, "Sue", "Group", 0, GetStats(strBaseDN, 16), 0, 0, 0, 0)
        AddDataTableRows(salesTable, "Sue", "Computer", 0, 0, GetStats(strBaseDN, 18), 0, 0, 0)
        AddDataTableRows(salesTable, "Sue", "OU", 0, 0, 0, GetStats(strBaseDN, 20), 0, 0)
        AddDataTableRows(salesTable, "Sue", "GPO", 0, 0, 0, 0, GetStats(strBaseDN, 22), 0)
        AddDataTableRows(salesTable, "Sue", "Contact", 0, 0, 0, 0, 0, GetStats(strBaseDN, 24))
        Return dataSet
    End Function
    ''' <summary>
    ''' Same table layout as CreateDataSet. The Amy rows take five counts from GetSyslogCount for
    ''' intOwnerID, and only five Sue rows are added, so every Commission5 value stays at its
    ''' default.
    ''' </summary>
    Private Function CreateDataSetint41(ByVal intOwnerID As Integer, ByVal strBaseDN As String) As System.Data.DataSet
        'Create data set.
        Dim dataSet As New System.Data.DataSet()
        'Create the Sales table.
        dataSet = New System.Data.DataSet()
        Dim salesTable As DataTable = dataSet.Tables.Add("Sales")
        'Specify the columns for the Sales table.  Yes, the data for Amy and Sue are in different columns, but that's because
        'it is being inserted manually by the code below.  When using AutoBindData, the data is all in the same column.
        salesTable.Columns.Add("SalesPerson", GetType(System.String))
        salesTable.Columns.Add("Month", GetType(System.String))
        salesTable.Columns.Add("Sales", GetType(System.Int32))
        salesTable.Columns.Add("Commission", GetType(System.Int32))
        salesTable.Columns.Add("Commission2", GetType(System.Int32))
        salesTable.Columns.Add("Commission3", GetType(System.Int32))
        salesTable.Columns.Add("Commission4", GetType(System.Int32))
        salesTable.Columns.Add("Commission5", GetType(System.Int32))
        'Now just add some rows to the table.
        AddDataTableRows(salesTable, "Amy", "Network", GetSyslogCount(108, intOwnerID), 0, 0, 0, 0, 0)
        AddDataTableRows(salesTable, "Amy", "Syslog", GetSyslogCount(109, intOwnerID), 0, 0, 0, 0, 0)
        AddDataTableRows(salesTable, "Amy", "Unix", GetSyslogCount(110, intOwnerID), 0, 0, 0, 0, 0)
        AddDataTableRows(salesTable, "Amy", "Mainframe", GetSyslogCount(111, intOwnerID), 0, 0, 0, 0, 0)
        AddDataTableRows(salesTable, "Amy", "Database", GetSyslogCount(101, intOwnerID), 0, 0, 0, 0, 0)


        ' These Sue rows use the same GetStats codes and the same diagonal column placement as
        ' CreateDataSet, but they stop at "GPO".
        AddDataTableRows(salesTable, "Sue", "User", GetStats(strBaseDN, 14), 0, 0, 0, 0, 0)
        AddDataTableRows(salesTable, "Sue", "Group", 0, GetStats(strBaseDN, 16), 0, 0, 0, 0)
        AddDataTableRows(salesTable, "Sue", "Computer", 0, 0, GetStats(strBaseDN, 18), 0, 0, 0)
        AddDataTableRows(salesTable, "Sue", "OU", 0, 0, 0, GetStats(strBaseDN, 20), 0, 0)
        AddDataTableRows(salesTable, "Sue", "GPO", 0, 0, 0, 0, GetStats(strBaseDN, 22), 0)
        Return dataSet
    End Function
    ''' <summary>
    ''' Builds one row from the table's schema and appends it. Every column name written here must
    ''' already exist in dataTable, or the indexer throws. The row joins the table only after all
    ''' eight values are set.
    ''' </summary>
    Private Sub AddDataTableRows(ByVal dataTable As DataTable, ByVal salesPerson As String, ByVal month As String, ByVal sales As Integer, ByVal commission As Integer, ByVal commission2 As Integer, ByVal commission3 As Integer, ByVal commission4 As Integer, ByVal commission5 As Integer)
        Dim row As DataRow = dataTable.NewRow()
        row("SalesPerson") = salesPerson
        row("Month") = month
        row("Sales") = sales
        row("Commission") = commission
        row("Commission2") = commission2
        row("Commission3") = commission3
        row("Commission4") = commission4
        row("Commission5") = commission5

        dataTable.Rows.Add(row)
    End Sub
    ''' <summary>
    ''' Clears both charts' marker color lists before refilling them. DisplayChart runs on every
    ''' refresh, so without the Clear the lists would grow by six colors each time.
    ''' </summary>
    Private Sub AssignColors()
        VbChartWin1.Chart.SeriesDefaults.MarkerColorList.Clear()
        VbChartWin3.Chart.SeriesDefaults.MarkerColorList.Clear()

        Dim color1 As Color = Color.FromArgb(Convert.ToByte(86), Convert.ToByte(126), Convert.ToByte(185))
        Dim color2 As Color = Color.FromArgb(Convert.ToByte(255), Convert.ToByte(194), Convert.ToByte(17))
        Dim color3 As Color = Color.FromArgb(Convert.ToByte(107), Convert.ToByte(189), Convert.ToByte(70))
        Dim color4 As Color = Color.FromArgb(Convert.ToByte(196), Convert.ToByte(229), Convert.ToByte(181))
        Dim color5 As Color = Color.FromArgb(Convert.ToByte(255), Convert.ToByte(231), Convert.ToByte(160))
        Dim color6 As Color = Color.FromArgb(Convert.ToByte(187), Convert.ToByte(203), Convert.ToByte(227))

        ' Both charts get the same six colors in the same order, so the nth series on each chart
        ' uses the same color.
        For Each c As Color In New Color() {color1, color2, color3, color4, color5, color6}
            VbChartWin1.Chart.SeriesDefaults.MarkerColorList.Add(c)
            VbChartWin3.Chart.SeriesDefaults.MarkerColorList.Add(c)
        Next
    End Sub
#Region "RC4 Code Added 5/3/5"
    ''' <summary>
    ''' Returns a six-slot string array. Slots 0 to 4 hold five registry values from the first token
    ''' set when intValue1 is 1, or from the second set when it is 2, and slot 5 is never filled.
    ''' Any other intValue1 leaves all slots Nothing.
    ''' </summary>
    Private Function GetDSN(ByVal intValue1 As Short) As Array
        Dim arrReturn(5) As String
        Dim regKey As RegistryKey
        Try
            ' The key is opened with write access. If that throws, the exception is swallowed and
            ' regKey stays Nothing, which leads to the empty-string branch below.
            regKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\CalriVel", True)
        Catch exp As Exception
        End Try
        If Not IsNothing(regKey) Then
            If intValue1 = 1 Then
                arrReturn(0) = regKey.GetValue("CToken1")
                arrReturn(1) = regKey.GetValue("CToken2")
                arrReturn(2) = regKey.GetValue("CToken3")
                arrReturn(3) = regKey.GetValue("CToken4")
                arrReturn(4) = regKey.GetValue("CToken5")
            ElseIf intValue1 = 2 Then
                arrReturn(0) = regKey.GetValue("CToken6")
                arrReturn(1) = regKey.GetValue("CToken7")
                arrReturn(2) = regKey.GetValue("CToken8")
                arrReturn(3) = regKey.GetValue("CToken9")
                arrReturn(4) = regKey.GetValue("CToken0")
            End If

            regKey.Close()
            regKey = Nothing
        Else
            ' When the key is missing or cannot be opened, slots 0 to 4 get empty strings instead
            ' of Nothing.
            arrReturn(0) = ""
            arrReturn(1) = ""
            arrReturn(2) = ""
            arrReturn(3) = ""
            arrReturn(4) = ""
        End If

        GetDSN = arrReturn
        arrReturn = Nothing
    End Function
    ''' <summary>
    ''' Implements RC4. The same call both encrypts and decrypts, because each character is XORed
    ''' with a keystream that depends only on psw. psw must be non-empty, since the key schedule
    ''' takes i Mod pwlength.
    ''' </summary>
    Private Function EnDeCrypt(ByVal plaintxt, ByVal psw)
        Dim a, i, j, swap
        Dim k, cipherby, cipher
        Dim x = 0, y = 0
        Dim key(255), box(255)
        Dim pwlength
        pwlength = Len(psw)
        ' Repeats psw's character codes cyclically to fill 256 key slots. For example, a
        ' three-character psw fills slots 0, 1, 2, 3 with characters 1, 2, 3, 1. Each box slot
        ' starts equal to its index.
        For i = 0 To 255
            key(i) = Asc(Mid(psw, (i Mod pwlength) + 1, 1))
            box(i) = i
        Next i
        j = 0
        ' Key scheduling: swapping box(i) with box(j) keeps box a permutation of 0 to 255 while
        ' mixing in the key.
        For i = 0 To 255
            j = (j + box(i) + key(i)) Mod 256
            swap = box(i)
            box(i) = box(j)
            box(j) = swap
        Next i
        ' Generation: each step advances x, moves y by box(x), swaps the two slots, and reads
        ' keystream byte k at (box(x) + box(y)) Mod 256. That byte is XORed with the input
        ' character's code.
        For a = 1 To Len(plaintxt)
            x = (x + 1) Mod 256
            y = (y + box(x)) Mod 256
            swap = box(x)
            box(x) = box(y)
            box(y) = swap
            k = box((box(x) + box(y)) Mod 256)
            cipherby = Asc(Mid(plaintxt, a, 1)) Xor k
            cipher = cipher & Chr(cipherby)
        Next a
        ' An empty plaintxt skips the loop, so the result is Nothing, not a string.
        EnDeCrypt = cipher
    End Function
    ''' <summary>
    ''' Base64-decodes strText, then runs the RC4 routine with strKey to recover the text.
    ''' </summary>
    Private Function RC4Dec(ByVal strText As String, ByVal strKey As String) As String
        RC4Dec = EnDeCrypt(base64_decode(strText), strKey)
    End Function
#End Region

#End Region

End Class
