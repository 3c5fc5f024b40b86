' Runs a handheld pick-count screen. The user enters a pick number, scans item barcodes and types
' counted quantities into a local SQL Server CE database, then uploads the counts to a SQL Server
' host. Load and the pick-number Enter handler fill the header fields, the detail grid (bound by
' RefreshGrid, laid out by CreateGrid) and the two list boxes (GetJ54_01). The barcode handler,
' grid taps and grid cell changes load one grouped item line into the edit fields. UpdateJ54
' checks the count, spreads it over the item's J54 lines and patches the bound grid row, and
' BtnUL_Click sends the listed pick lists whose server status allows it to the server inside one
' transaction. State lives in the controls: J53_01 holds the pick number, whose first 11
' characters key J53_01A and J54_01A, and RowIndex holds the last row loaded by a cell change.
Imports System.Data.SqlServerCe
Imports System.Data.SqlClient
Public Class KMJ702

    ''' <summary>
    ''' Lays out the grid before any data is bound, then checks that local pick data is present. On
    ''' either failed check it shows the not-downloaded message, opens KMJ701 modally and returns
    ''' without binding the grid.
    ''' </summary>
    Private Sub KMJ702_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim JDataRows As Integer
        Dim strCEconn As String = "Data Source =\program files\drabezo\cmartmb.sdf; Password=<password> "
        Dim cn = New SqlCeConnection(strCEconn)
        Dim cm As SqlCeCommand

        ' A screen exactly 800 pixels tall gets a fixed grid height of 395 pixels; any other
        ' height keeps the designer height.
        If Screen.PrimaryScreen.Bounds.Height = 800 Then
            Me.Grid1.Height = 395
        End If

        '建立明細表單
        CreateGrid()

        ' This connection and command serve only DataModule.ChkTableExists; the row count below
        ' goes through DataModule.String_ReturnCe, which is given only the SQL text.
        cn.Open()
        cm = New SqlCeCommand("", cn)

        '檢查是否已有資料表，  無資料表-->NEW 
        If DataModule.ChkTableExists("J54", cm) = True Then
            ' Reached when ChkTableExists returns True for J54. KMJ701 is shown modally and Load
            ' ends without calling RefreshGrid.
            MsgBox("尚未下載揀貨單!!")
            cn.Close()
            Dim form As New KMJ701
            form.ShowDialog()
            Exit Sub
        End If

        '檢查是否有資料，  no 資料=0 
        JDataRows = CInt(DataModule.String_ReturnCe("select count(*) from J54 where 1=1 "))
        ' A count of zero, meaning an empty J54 table, takes the same download path as the check
        ' above.
        If JDataRows <= 0 Then
            MsgBox("尚未下載揀貨單!!")
            cn.Close()
            Dim form As New KMJ701
            form.ShowDialog()
            Exit Sub
        End If

        cn.Close()
        ' J53_01 is still empty here, so RefreshGrid filters on an empty pick number.
        RefreshGrid()
    End Sub

    ''' <summary>
    ''' Enter on the pick-number box looks the number up in J53 by J53_01. On a hit it fills the
    ''' header fields, cuts the box to 11 characters, locks it and fills the list boxes through
    ''' GetJ54_01; on a miss the box is cleared and reopened for another try.
    ''' </summary>
    Private Sub J53_01_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles J53_01.KeyDown
        Dim strCEconn As String
        Dim cm As SqlCeCommand
        Dim dr As SqlCeDataReader

        If e.KeyCode = Keys.Enter Then
            ' RefreshGrid runs before the lookup, using the first 11 characters of the text as
            ' typed, so the grid is rebound even when the number is not found. For a 13-character
            ' scan the grid filters on its first 11 characters.
            RefreshGrid()
            strCEconn = "Data Source =\program files\drabezo\cmartmb.sdf; Password=<password> "
            Dim cn = New SqlCeConnection(strCEconn)
            Try
                cm = New SqlCeCommand("select J53_03,J53_06,J53_21,J53_22,J53_23,J53_24,J53_25 from J53 where J53_01=@J53_01 ", cn)
                ' The full trimmed text is matched against J53_01, while the grid and list boxes
                ' use only its first 11 characters.
                cm.Parameters.Add("@J53_01", SqlDbType.NVarChar).Value = J53_01.Text.Trim
                cn.Open()
                dr = cm.ExecuteReader()

                If dr.Read = True Then
                    ' Setting RowIndex to 0 and selecting row 0 means a first tap on row 0 is
                    ' treated by Grid1_Click as a repeat tap on the current row.
                    RowIndex.Text = "0"
                    Grid1.CurrentRowIndex = 0
                    Grid1.Select(0)

                    J53_03.Text = dr("J53_03").ToString.Trim
                    J53_21.Text = dr("J53_21").ToString.Trim
                    J53_22.Text = dr("J53_22").ToString.Trim
                    J53_23.Text = dr("J53_23").ToString.Trim
                    J53_24.Text = dr("J53_24").ToString.Trim
                    J53_25.Text = dr("J53_25").ToString.Trim

                    ' Only the 11-character prefix is kept, and later queries bind it as J54_01A
                    ' and J53_01A. The grey, read-only box blocks edits until ClearData(0) unlocks
                    ' it.
                    J53_01.Text = Strings.Left(J53_01.Text.Trim, 11)
                    J53_01.ReadOnly = True
                    J53_01.BackColor = Color.Gainsboro
                    J54_23.Focus()

                    dr.Close()
                    cn.Close()
                    ' The reader and connection are closed before GetJ54_01, which opens its own
                    ' connection to the same database.
                    GetJ54_01(J53_01.Text.Trim)
                    Exit Sub
                Else
                    ' Pick number not found: header fields keep whatever they showed before; only
                    ' the number box is cleared and reopened for input.
                    MsgBox("查無該揀貨單號!!")
                    J53_01.ReadOnly = False
                    J53_01.BackColor = Color.White
                    J53_01.Text = ""
                    J53_01.Focus()
                    dr.Close()
                    cn.Close()
                    Exit Sub
                End If
            Catch ex As Exception
                ' Any failure while querying closes the connection and shows the exception text;
                ' the box keeps its current content and state.
                cn.Close()
                MsgBox(ex.Message)
            End Try

        End If
    End Sub

    Private Sub J53_06_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles J53_06.GotFocus

    End Sub

    ''' <summary>
    ''' Selecting all text lets the next scan replace the previous barcode instead of being appended
    ''' to it.
    ''' </summary>
    Private Sub J54_23_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles J54_23.GotFocus
        J54_23.SelectAll()
    End Sub

    ''' <summary>
    ''' Enter on the barcode box finds the grouped J54 line of the current pick whose J54_23 equals
    ''' the scanned text. It loads that line into the edit fields and moves focus to the count box
    ''' so the quantity can be typed at once.
    ''' </summary>
    Private Sub J54_23_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles J54_23.KeyDown

        If e.KeyCode = Keys.Enter Then
            Dim strCEconn As String
            Dim cm As SqlCeCommand
            Dim dr As SqlCeDataReader

            strCEconn = "Data Source =\program files\drabezo\cmartmb.sdf; Password=<password> "
            Dim cn = New SqlCeConnection(strCEconn)
            Try
                ' Lines are grouped by item, unit and the descriptive columns, so split lines are
                ' summed and rounded to one decimal; two lines with J54_51 of 2 and 3 read back as
                ' 5.0. When a barcode matches several groups, only the first by J54_05 and then
                ' J54_07 descending is loaded.
                cm = New SqlCeCommand("select J54_05,J54_07,J54_07A,J54_21,J54_22,convert(dec(9,1),sum(J54_51)) J54_51,convert(dec(9,1),sum(J54_52)) J54_52,J54_08 from J54 where J54_01A=@J54_01A and J54_23=@J54_23 group by J54_21,J54_22,J54_08,J54_05,J54_07,J54_07A order by J54_05,J54_07 desc ", cn)
                cm.Parameters.Add("@J54_01A", SqlDbType.NVarChar).Value = J53_01.Text.Trim
                cm.Parameters.Add("@J54_23", SqlDbType.NVarChar).Value = J54_23.Text.Trim
                cn.Open()
                dr = cm.ExecuteReader()

                If dr.Read = True Then
                    J54_05.Text = dr("J54_05").ToString
                    J54_21.Text = dr("J54_21").ToString
                    J54_51.Text = dr("J54_51").ToString
                    J54_52.Text = dr("J54_52").ToString
                    ' The packing box is ticked only when the stored flag is exactly Y.
                    J54_08.Checked = dr("J54_08").ToString = "Y"
                    J54_07.Text = dr("J54_07").ToString
                    J54_07A.Text = dr("J54_07A").ToString
                    ' Highlights the grid row of the loaded item before the count field takes
                    ' focus.
                    SetGridCurrentCell()
                    J54_52.Focus()
                    J54_52.SelectAll()
                    dr.Close()
                    cn.Close()
                    ' J53_06 comes from the J53 row owning a line of this item within the current
                    ' pick group; StringReturnCe turns no row or any error into an empty string.
                    J53_06.Text = StringReturnCe("select J53_06 from J53 left join J54 on J54_00=J53_00 and J54_01=J53_01 where J54_05=@p0 and J53_01A=@p1", J54_05.Text.Trim, J53_01.Text.Trim)
                    Exit Sub
                Else
                    ' Barcode not found: every item field, J53_06 included, is cleared and focus
                    ' returns to the barcode box.
                    MsgBox("查無該條碼!!")
                    J54_05.Text = ""
                    J54_23.Text = ""
                    J53_06.Text = ""
                    J54_21.Text = ""
                    J54_51.Text = ""
                    J54_52.Text = ""
                    J54_08.Checked = False
                    J54_07.Text = ""
                    J54_07A.Text = ""
                    J54_23.Focus()
                    dr.Close()
                    cn.Close()
                    Exit Sub
                End If
            Catch ex As Exception
                cn.Close()
                MsgBox(ex.Message)
            End Try
        End If

    End Sub
    ''' <summary>
    ''' Binds the grid to one row per item group of the current pick, with summed ordered (J54_51)
    ''' and counted (J54_52) quantities. The state column is * when the two sums differ, for example
    ''' ordered 12.0 against counted 10.0, and J54_08 shows V for Y. The DataTable is named J54 so
    ''' the table style from CreateGrid applies to it.
    ''' </summary>
    Private Sub RefreshGrid()
        Dim strCEconn As String = "Data Source =\program files\drabezo\cmartmb.sdf; Password=<password> "
        Dim sqlstr As String = "select J54_21,J54_22,J54_23,J54_05,J54_07,J54_07A,(case J54_08 when 'Y' then 'V' else '' end) J54_08,(case when sum(J54_51)<>sum(J54_52) then '*' else '' end) state,convert(dec(9,1),sum(J54_51)) J54_51,convert(dec(9,1),sum(J54_52)) J54_52 from J54 where J54_01A=@J54_01A group by J54_21,J54_22,J54_23,J54_05,J54_08,J54_07,J54_07A order by J54_05,J54_21,J54_07 desc  "

        Dim cn = New SqlCeConnection(strCEconn)
        Dim da = New SqlCeDataAdapter(sqlstr, cn)
        ' Only the first 11 characters of the pick box are used, matching the prefix held in
        ' J54_01A; an empty box gives an empty filter value.
        da.SelectCommand.Parameters.Add("@J54_01A", SqlDbType.NVarChar).Value = Strings.Left(Me.J53_01.Text, 11)
        Dim ds As New DataSet
        cn.Open()
        da.Fill(ds, "J54")

        ' UpdateJ54 relies on this SELECT's column order when it writes DataTable columns 6, 7 and
        ' 9 (J54_08, state and J54_52) back into the bound rows.
        Grid1.DataSource = ds.Tables("J54")
        cn.Close()
    End Sub
    ''' <summary>
    ''' Walks every row of the bound table, selecting the first whose J54_05 cell equals the loaded
    ''' item and unselecting all others. Later rows of the same item under another unit are
    ''' unselected too. Nothing happens when J54_05 is blank.
    ''' </summary>
    Private Sub SetGridCurrentCell()

        '設定Grid的CurrentCell
        If J54_05.Text.Trim <> "" Then
            Dim bfindgrid As Boolean = False
            Dim i As Integer
            For i = 0 To CType(Grid1.DataSource, DataTable).Rows.Count - 1
                ' Position 8 is the J54_05 column in CreateGrid's style order; the bfindgrid flag
                ' limits the selection to one row.
                If Grid1.Item(i, 8).ToString.Trim = J54_05.Text.Trim And bfindgrid = False Then
                    Grid1.CurrentRowIndex = i
                    Grid1.Select(i)
                    bfindgrid = True
                Else
                    Grid1.UnSelect(i)
                End If
            Next i
        End If

    End Sub

    ''' <summary>
    ''' Reloads the edit fields only when the tapped row equals RowIndex; moving to a different row
    ''' is handled by Grid1_CurrentCellChanged instead. Positions read here follow CreateGrid's
    ''' style order: 0 J54_21, 2 J54_51, 4 J54_52, 5 J54_23, 6 J54_07, 7 J54_07A, 8 J54_05, 9
    ''' J54_08.
    ''' </summary>
    Private Sub Grid1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Grid1.Click

        Try
            ' CInt throws on non-numeric RowIndex text and Grid1.Item throws on an empty grid;
            ' both end in the Catch.
            If Grid1.CurrentRowIndex = CInt(RowIndex.Text) Then
                J54_21.Text = Grid1.Item(Grid1.CurrentRowIndex, 0).ToString.Trim
                J54_23.Text = Grid1.Item(Grid1.CurrentRowIndex, 5).ToString.Trim
                J54_05.Text = Grid1.Item(Grid1.CurrentRowIndex, 8).ToString.Trim
                J54_51.Text = Grid1.Item(Grid1.CurrentRowIndex, 2).ToString.Trim
                J54_52.Text = Grid1.Item(Grid1.CurrentRowIndex, 4).ToString.Trim
                J54_08.Checked = Grid1.Item(Grid1.CurrentRowIndex, 9).ToString.Trim = "V"
                J54_07.Text = Grid1.Item(Grid1.CurrentRowIndex, 6).ToString.Trim
                J54_07A.Text = Grid1.Item(Grid1.CurrentRowIndex, 7).ToString.Trim
                J53_06.Text = StringReturnCe("select J53_06 from J53 left join J54 on J54_00=J53_00 and J54_01=J53_01 where J54_05=@p0 and J53_01A=@p1", J54_05.Text.Trim, J53_01.Text.Trim)
                Grid1.Select(Grid1.CurrentRowIndex)
                J54_52.Focus()
                J54_52.SelectAll()
            End If
        Catch ex As Exception
            '避免表單未傳入值
            J54_23.Focus()
        End Try

    End Sub

    ''' <summary>
    ''' Loads the newly current grid row into the edit fields, looks up its J53_06, selects the row
    ''' and puts the cursor in the count box, using the same column positions as Grid1_Click.
    ''' </summary>
    Private Sub Grid1_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Grid1.CurrentCellChanged
        J54_21.Text = Grid1.Item(Grid1.CurrentRowIndex, 0).ToString.Trim
        J54_23.Text = Grid1.Item(Grid1.CurrentRowIndex, 5).ToString.Trim
        J54_05.Text = Grid1.Item(Grid1.CurrentRowIndex, 8).ToString.Trim
        J54_51.Text = Grid1.Item(Grid1.CurrentRowIndex, 2).ToString.Trim
        J54_52.Text = Grid1.Item(Grid1.CurrentRowIndex, 4).ToString.Trim
        J54_08.Checked = Grid1.Item(Grid1.CurrentRowIndex, 9).ToString.Trim = "V"
        J54_07.Text = Grid1.Item(Grid1.CurrentRowIndex, 6).ToString.Trim
        J54_07A.Text = Grid1.Item(Grid1.CurrentRowIndex, 7).ToString.Trim
        J53_06.Text = StringReturnCe("select J53_06 from J53 left join J54 on J54_00=J53_00 and J54_01=J53_01 where J54_05=@p0 and J53_01A=@p1", J54_05.Text.Trim, J53_01.Text.Trim)
        Grid1.Select(Grid1.CurrentRowIndex)
        J54_52.Focus()
        J54_52.SelectAll()

        ' Stored after the fields are loaded so Grid1_Click can recognise a second tap on the
        ' same row.
        RowIndex.Text = CStr(Grid1.CurrentRowIndex)
    End Sub

    Private Sub J53_06_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles J53_06.KeyDown

    End Sub

    ''' <summary>
    ''' Enter in the count box saves the count, the same action as BtnOK.
    ''' </summary>
    Private Sub J54_52_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles J54_52.KeyDown
        If e.KeyCode = Keys.Enter Then
            UpdateJ54()
        End If
    End Sub
    ''' <summary>
    ''' Builds the single table style for the J54 DataTable. Widths scale from a 240-pixel design
    ''' width, so on a 480-pixel-wide screen the name column is 480 × 86 / 240 = 172 pixels, and
    ''' visible columns take 218 of the 240 units. J54_22, J54_23, J54_05, J54_07 and J54_50 get
    ''' width 0, which hides them on screen.
    ''' </summary>
    Public Sub CreateGrid()
        Dim ts As New DataGridTableStyle
        Dim tc0 As New DataGridTextBoxColumn
        Dim tc1 As New DataGridTextBoxColumn
        Dim tc2 As New DataGridTextBoxColumn
        Dim tc3 As New DataGridTextBoxColumn
        Dim tc4 As New DataGridTextBoxColumn
        Dim tc5 As New DataGridTextBoxColumn
        Dim tc6 As New DataGridTextBoxColumn
        Dim tc7 As New DataGridTextBoxColumn
        Dim tc8 As New DataGridTextBoxColumn
        Dim tc9 As New DataGridTextBoxColumn
        Dim tc10 As New DataGridTextBoxColumn

        tc2.Format = ""
        tc2.FormatInfo = Nothing
        tc2.HeaderText = "品名"
        tc2.MappingName = "J54_21"
        tc2.Width = CInt(Screen.PrimaryScreen.Bounds.Width * (86 / 240))

        tc3.Format = ""
        tc3.FormatInfo = Nothing
        tc3.HeaderText = ""
        tc3.MappingName = "J54_22"
        tc3.Width = 0
        tc4.Format = ""
        tc4.FormatInfo = Nothing
        tc4.HeaderText = ""
        tc4.MappingName = "J54_23"
        tc4.Width = 0
        tc0.Format = ""
        tc0.FormatInfo = Nothing
        tc0.HeaderText = ""
        tc0.MappingName = "J54_05"
        tc0.Width = 0

        tc5.Format = ""
        tc5.FormatInfo = Nothing
        tc5.HeaderText = "裝箱"
        tc5.MappingName = "J54_08"
        tc5.Width = CInt(Screen.PrimaryScreen.Bounds.Width * (27 / 240))

        tc1.Format = ""
        tc1.FormatInfo = Nothing
        tc1.HeaderText = ""
        tc1.MappingName = "J54_07"
        tc1.Width = 0
        tc10.Format = ""
        tc10.FormatInfo = Nothing
        tc10.HeaderText = "單位"
        tc10.MappingName = "J54_07A"
        tc10.Width = CInt(Screen.PrimaryScreen.Bounds.Width * (27 / 240))
        tc6.Format = ""
        tc6.FormatInfo = Nothing
        tc6.HeaderText = ""
        tc6.MappingName = "J54_50"
        tc6.Width = 0
        tc7.Format = ""
        tc7.FormatInfo = Nothing
        tc7.HeaderText = "訂單"
        tc7.MappingName = "J54_51"
        tc7.Width = CInt(Screen.PrimaryScreen.Bounds.Width * (34 / 240))
        tc8.Format = ""
        tc8.FormatInfo = Nothing
        tc8.HeaderText = "點貨"
        tc8.MappingName = "J54_52"
        tc8.Width = CInt(Screen.PrimaryScreen.Bounds.Width * (34 / 240))
        tc9.Format = ""
        tc9.FormatInfo = Nothing
        tc9.HeaderText = ""
        tc9.MappingName = "state"
        ' The narrow state column shows the * mismatch mark produced by RefreshGrid and UpdateJ54.
        tc9.Width = CInt(Screen.PrimaryScreen.Bounds.Width * (10 / 240))
        ' This Add order fixes the column positions read by Grid1.Item in SetGridCurrentCell,
        ' Grid1_Click and Grid1_CurrentCellChanged.
        ts.GridColumnStyles.Add(tc2)
        ts.GridColumnStyles.Add(tc6)
        ts.GridColumnStyles.Add(tc7)
        ts.GridColumnStyles.Add(tc3)
        ts.GridColumnStyles.Add(tc8)
        ts.GridColumnStyles.Add(tc4)
        ts.GridColumnStyles.Add(tc1)
        ts.GridColumnStyles.Add(tc10)
        ts.GridColumnStyles.Add(tc0)
        ts.GridColumnStyles.Add(tc5)
        ts.GridColumnStyles.Add(tc9)
        ' Must equal the DataTable name used by RefreshGrid; otherwise the grid falls back to
        ' default columns and the fixed positions no longer hold.
        ts.MappingName = "J54"

        Grid1.TableStyles.Add(ts)

    End Sub
    ''' <summary>
    ''' Saves the count typed for the loaded item. It checks the number, optionally adds the count
    ''' already stored, stamps the pick header and writes the packing flag. It then spreads the
    ''' total over the item's J54 lines in order and updates the bound grid row and the log. It
    ''' returns silently unless a pick number, an item (J54_05) and a unit (J54_07) are loaded.
    ''' </summary>
    Public Sub UpdateJ54()

        '執行點貨檢查
        If J53_01.Text.Trim = "" Or J54_05.Text.Trim = "" Or J54_07.Text.Trim = "" Then
            Exit Sub
        End If

        '點貨數的檢查-安全庫存量
        Dim safetyQTY As String
        Try
            Dim chkValue1, chkValue2 As Double
            ' CDec throws on empty or non-numeric text, and the Catch reports that with the same
            ' message as an out-of-range value. Accepted counts run from 0 up to, but not
            ' including, 100000000.
            chkValue2 = CDec(J54_52.Text)
            If chkValue2 >= 100000000 Or chkValue2 < 0 Then
                MsgBox("點貨數量異常!!")
                J54_52.Focus()
                J54_52.SelectAll()
                Exit Sub
            End If
            ' The threshold is I04_69 for the item, read through DataModule.String_Return. Quotes
            ' in the item code are doubled because the value is concatenated into the SQL, and an
            ' empty result means no threshold.
            safetyQTY = DataModule.String_Return("select I04_69 from I04 where I04_01='" & J54_05.Text.Trim.Replace("'", "''") & "'")
            If safetyQTY = "" Then
                chkValue1 = 0
            Else
                chkValue1 = CDec(safetyQTY)
            End If

            ' A positive threshold rejects any smaller count: I04_69 of 6 rejects 4 and 0 but
            ' accepts 6 or more, while a threshold of 0 accepts every count in range.
            If chkValue1 > 0 And chkValue1 > chkValue2 Then
                MsgBox("未達RF安全點貨量，請重新輸入!")
                J54_52.Focus()
                J54_52.SelectAll()
                Exit Sub
            End If
        Catch ex As Exception
            MsgBox("點貨數量異常!!")
            J54_52.Focus()
            J54_52.SelectAll()
            Exit Sub
        End Try


        '有重覆點貨的情況，是否加入原有數量
        Dim bChkOldQty As Boolean = False
        Dim JOldQTY As String = ""
        Dim iOldQTY As Double = 0
        ' Sums J54_52 already stored for this pick, item and unit; an empty result, from no rows
        ' or a failed query, counts as 0.
        JOldQTY = StringReturnCe("select sum(J54_52) from J54 where J54_01A=@p0 and J54_05=@p1 and J54_07=@p2 ", J53_01.Text, J54_05.Text.Trim, J54_07.Text.Trim)
        If JOldQTY = "" Then
            iOldQTY = 0
        Else
            iOldQTY = CDec(JOldQTY)
        End If
        ' When something is already counted, the request dialog asks whether to add to it. Only a
        ' YN value of Y turns accumulation on; any other answer replaces the old count. The
        ' captions are set back to the defaults before the dialog is disposed.
        If iOldQTY > 0 Then
            Dim yesOrNo As New request
            yesOrNo.Msg.Text = "該品項已有點貨數量，數量是否累加?"
            yesOrNo.Button2.Text = "是"
            yesOrNo.Button1.Text = "否"
            yesOrNo.ShowDialog()
            If yesOrNo.YN.Text.Trim = "Y" Then
                bChkOldQty = True
            End If
            yesOrNo.Button2.Text = "確定"
            yesOrNo.Button1.Text = "取消"
            yesOrNo.Dispose()
        End If

        ' Stamps the pick header with the user from Form1.UserID2 and the device time, for rows
        ' with J53_00 of 1 in this pick group, passing values in the order of the @key
        ' placeholders. BtnUL_Click later copies J53_08 and J53_09 into J23.
        DataModule.DataChang("update J53 set J53_08=@key1,J53_09=getdate() where J53_00='1' and J53_01A=@key2 ", Form1.UserID2.Text.Trim, J53_01.Text.Trim, "")

        '更新J54
        Dim strCEconn As String = "Data Source =\program files\drabezo\cmartmb.sdf; Password=<password> "
        Dim cn = New SqlCeConnection(strCEconn)
        Dim da As SqlCeDataAdapter
        Dim sqlstr As String
        Dim ds As New DataSet
        cn.Open()
        sqlstr = "select J54_05,J54_01,J54_50,J54_51,J54_52 from J54 where J54_01A=@J54_01A and J54_05=@J54_05 and J54_07=@J54_07 order by J54_01,J54_50 "
        da = New SqlCeDataAdapter(sqlstr, cn)
        da.SelectCommand.Parameters.Add("@J54_01A", SqlDbType.NVarChar).Value = J53_01.Text
        da.SelectCommand.Parameters.Add("@J54_05", SqlDbType.NVarChar).Value = J54_05.Text.Trim
        da.SelectCommand.Parameters.Add("@J54_07", SqlDbType.NVarChar).Value = J54_07.Text.Trim
        ' Ordering by J54_01 and then J54_50 decides which line receives the count first in the
        ' loop below.
        da.Fill(ds, "J54a")
        ' The packing flag is written to every line of this item and unit in the pick group, so
        ' RefreshGrid, which groups on J54_08, keeps them in one row.
        Dim cmPack As New SqlCeCommand("update J54 set J54_08=@J54_08 where J54_01A=@J54_01A and J54_05=@J54_05 and J54_07=@J54_07 ", cn)
        cmPack.Parameters.Add("@J54_08", SqlDbType.NVarChar).Value = IIf(J54_08.Checked, "Y", "N")
        cmPack.Parameters.Add("@J54_01A", SqlDbType.NVarChar).Value = J53_01.Text.Trim
        cmPack.Parameters.Add("@J54_05", SqlDbType.NVarChar).Value = J54_05.Text.Trim
        cmPack.Parameters.Add("@J54_07", SqlDbType.NVarChar).Value = J54_07.Text.Trim
        cmPack.ExecuteNonQuery()
        cn.Close()

        Dim i As Integer
        Dim drr As DataRow
        ' restQTY is the amount still to hand out and itotalQTY the final total shown and logged.
        ' With accumulation, an old count of 3 and a new entry of 10 give 13 for both.
        Dim restQTY As Double = CDec(J54_52.Text.Trim)
        Dim itotalQTY As Double = CDec(J54_52.Text.Trim)
        If bChkOldQty = True Then
            restQTY += iOldQTY
            itotalQTY += iOldQTY
        End If
        Dim orderQTY As Double = 0
        ' Fills each line up to its ordered quantity in turn, puts any excess on the last line and
        ' sets every line after the count runs out to 0. Lines ordered 5, 3, 4 get 5, 3, 2 for a
        ' total of 10; 5, 3, 7 for 15; and 4, 0, 0 for 4.
        For i = 0 To ds.Tables("J54a").Rows.Count - 1
            drr = ds.Tables("J54a").Rows(i)
            orderQTY = orderQTY + CDbl(drr("J54_51"))
            If restQTY > CDbl(drr("J54_51")) Then
                If i = ds.Tables("J54a").Rows.Count - 1 Then
                    ' Only the last line can end up above its ordered quantity, because earlier
                    ' lines are capped at J54_51.
                    DataModule.DataChang("update J54 set J54_52=@key1 where J54_01=@key2 and J54_50=@key3 ", restQTY, drr("J54_01"), drr("J54_50"))
                    restQTY = 0
                Else
                    DataModule.DataChang("update J54 set J54_52=@key1 where J54_01=@key2 and J54_50=@key3 ", drr("J54_51"), drr("J54_01"), drr("J54_50"))
                    restQTY = restQTY - CDbl(drr("J54_51"))
                End If
            Else
                DataModule.DataChang("update J54 set J54_52=@key1 where J54_01=@key2 and J54_50=@key3 ", restQTY, drr("J54_01"), drr("J54_50"))
                restQTY = 0
            End If
        Next
        ' Patches the bound row instead of calling RefreshGrid: DataTable column 9 is J54_52, 6 is
        ' J54_08 and 7 is state, in RefreshGrid's SELECT order. The total is formatted with one
        ' decimal, so 13 shows as 13.0.
        CType(Grid1.DataSource, DataTable).Rows(Grid1.CurrentRowIndex)(9) = Format(itotalQTY, "0.0")
        CType(Grid1.DataSource, DataTable).Rows(Grid1.CurrentRowIndex)(6) = IIf(J54_08.Checked, "V", "")
        ' orderQTY is the sum of J54_51 over the lines just read, so lines ordered 5, 3, 4 with a
        ' total of 10 are marked * and warned, while a total of 12 clears the mark.
        If itotalQTY <> orderQTY Then
            CType(Grid1.DataSource, DataTable).Rows(Grid1.CurrentRowIndex)(7) = "*"
        Else
            CType(Grid1.DataSource, DataTable).Rows(Grid1.CurrentRowIndex)(7) = ""
        End If
        If itotalQTY <> orderQTY Then
            MsgBox("注意：點貨數已更新，[點貨數]與[訂貨數]不同!! ")
        Else
            MsgBox("點貨數已更新!!")
        End If

        ' The log records the final total, accumulated amount included. ClearData(1) then keeps
        ' the pick loaded and returns focus to the barcode box for the next item.
        DataModule.drabeZo_log("揀貨單" & J53_01.Text.Trim & " 品號" & J54_05.Text.Trim & " 更新點貨數為 " & itotalQTY.ToString.Trim, 0)
        '清空
        ClearData(1)

    End Sub


    ''' <summary>
    ''' Drawing of the label area is handed to DataModule on every repaint.
    ''' </summary>
    Private Sub PictureBox1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PictureBox1.Paint
        DataModule.DrawLabelOnPictureBox(Me.PictureBox1, e.Graphics)
    End Sub

    Private Sub BtnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnExit.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Change pick: ClearData(0) resets every field, unlocks the pick box and rebinds the grid for
    ''' an empty pick number.
    ''' </summary>
    Private Sub BtnChg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnChg.Click
        ClearData(0)
    End Sub

    ''' <summary>
    ''' Re-download: the form is reset only when KMJ701 reports a loadstatus of 1 after its dialog
    ''' closes.
    ''' </summary>
    Private Sub BtnDL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnDL.Click
        Dim form As New KMJ701
        form.ShowDialog()
        If form.loadstatus.Text = "1" Then
            ClearData(0)
        End If
    End Sub

    Private Sub BtnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOK.Click
        UpdateJ54()
    End Sub
    ''' <summary>
    ''' Adds one entry per J53 row of the pick group: ListBox1 gets J53_01 and J53_21 joined by " -
    ''' ", and ListBox2 the last two characters of J53_01. Items are appended without clearing, and
    ''' ClearData(0) empties both lists. BtnUL_Click later splits ListBox1 entries at "-" to recover
    ''' J53_01.
    ''' </summary>
    Private Sub GetJ54_01(ByVal J53_01A As String)
        '抓取此揀貨單輸入項目
        Dim strCEconn As String = "Data Source =\program files\drabezo\cmartmb.sdf; Password=<password> "
        Dim cn = New SqlCeConnection(strCEconn)
        Dim da As SqlCeDataAdapter
        Dim sqlstr As String
        Dim ds As New DataSet
        Dim irow As Integer
        Dim drr As DataRow

        cn.Open()
        sqlstr = "select J53_01,J53_21 from J53 where J53_01A=@J53_01A "
        da = New SqlCeDataAdapter(sqlstr, cn)
        da.SelectCommand.Parameters.Add("@J53_01A", SqlDbType.NVarChar).Value = J53_01A.Trim
        da.Fill(ds, "J53")
        cn.Close()
        For irow = 0 To ds.Tables("J53").Rows.Count - 1
            drr = ds.Tables("J53").Rows(irow)
            Me.ListBox1.Items.Add(CStr(drr("J53_01")) & " - " & CStr(drr("J53_21")))
            Me.ListBox2.Items.Add(Strings.Right(CStr(drr("J53_01")), 2))
        Next
    End Sub

    ''' <summary>
    ''' Uploads counts to the server. It rebuilds ListBox1, warns about mismatched groups and asks
    ''' for confirmation, then reads the listed headers and each header's J23_16 status on the
    ''' server. In one transaction it updates J24 lines and J23 headers of pick lists in status 1 or
    ''' 9 and commits, then moves status 9 to 2 and may delete local data. UL_msg holds the current
    ''' stage so the outer Catch knows whether to roll back and what to report.
    ''' </summary>
    Private Sub BtnUL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnUL.Click

        DataModule.drabeZo_log("***點貨上傳作業開始***", 1)
        Dim UL_msg As String = ""
        Dim CEConnectString As String
        Dim strSQL, WhereStr As String
        Dim i As Integer

        '重新讀取J53，避免未上傳前，有新增揀貨單
        CEConnectString = "Data Source =\program files\drabezo\cmartmb.sdf; Password=<password> "
        Dim CECN = New SqlCeConnection(CEConnectString)
        Dim ds As New DataSet
        Dim da As SqlCeDataAdapter
        Dim drr As DataRow

        CECN.Open()
        ' ListBox1 is rebuilt from every local J53 row, not only the loaded pick group, so all
        ' downloaded pick lists are candidates for upload.
        strSQL = "select J53_01,J53_21 from J53 where 1=1 "
        da = New SqlCeDataAdapter(strSQL, CECN)
        da.Fill(ds, "J53A")
        CECN.Close()
        Me.ListBox1.Items.Clear()
        For i = 0 To ds.Tables("J53A").Rows.Count - 1
            drr = ds.Tables("J53A").Rows(i)
            Me.ListBox1.Items.Add(CStr(drr("J53_01")) & " - " & CStr(drr("J53_21")))
        Next

        '檢查是否所有資料都已完成點貨，如果否，則提示
        strSQL = "select count(*) cnt from ( " & _
                 "  select J54_01A,J54_21,J54_22,J54_23,J54_05,J54_07,J54_07A, " & _
                 " (case J54_08 when 'Y' then 'V' else '' end) J54_08, " & _
                 " (case when sum(J54_51)<>sum(J54_52) then '*' else '' end) state, " & _
                 " convert(dec(9,1),sum(J54_51)) J54_51, " & _
                 " convert(dec(9,1),sum(J54_52)) J54_52  " & _
                 " from J54  " & _
                 " where 1=1  " & _
                 " group by J54_01A,J54_21,J54_22,J54_23,J54_05,J54_08,J54_07,J54_07A" & _
                 " ) T where state='*' "
        ' The count query groups J54 across all pick groups the same way RefreshGrid does and
        ' counts groups marked *. Any such group adds the mismatch warning to the confirmation; an
        ' answer other than Y is logged as a cancellation.
        Dim confirmUpload As New request
        If CInt(DataModule.String_ReturnCe(strSQL)) > 0 Then
            confirmUpload.Msg2.Text = "尚有[訂單數]與[點貨數]不同資料!!"
            confirmUpload.Msg.Text = "是否確定要上傳點貨資料?"
        Else
            confirmUpload.Msg.Text = "確定要上傳點貨資料?"
        End If
        confirmUpload.ShowDialog()
        If confirmUpload.YN.Text.Trim <> "Y" Then
            DataModule.drabeZo_log("點貨資料上傳取消", 0)
            DataModule.drabeZo_log("***點貨上傳作業結束***", 2)
            Exit Sub
        End If
        ' Checked only after confirmation: with no J53 rows there is nothing to upload.
        If Me.ListBox1.Items.Count <= 0 Then
            MsgBox("至少選擇一筆揀貨單號!!")
            Exit Sub
        End If

        ' The form stays disabled for the whole upload; each failure path re-enables it and hides
        ' the progress bar.
        Me.Enabled = False
        Me.ProgressBar1.Visible = True
        ProgressBar1.Maximum = 100
        ProgressBar1.Value = 0
        CEConnectString = "Data Source =\program files\drabezo\cmartmb.sdf; Password=<password> "
        CECN = New SqlCeConnection(CEConnectString)
        ds = New DataSet
        WhereStr = ""
        ' pickNos holds the J53_01 part of each ListBox1 entry (text before the first "-"), and
        ' WhereStr a matching placeholder list; three entries give @J53_01_0,@J53_01_1,@J53_01_2.
        ' The same pair is reused for the final J23 status update, so they must stay in step.
        Dim pickNos(ListBox1.Items.Count - 1) As String
        DataModule.drabeZo_log("讀取點貨資料", 0)
        Try
            CECN.Open()
            For i = 0 To ListBox1.Items.Count - 1
                If WhereStr <> "" Then
                    WhereStr += ","
                End If
                pickNos(i) = Trim(ListBox1.Items(i).ToString.Split("-"c)(0))
                WhereStr += "@J53_01_" & i.ToString
            Next
            Dim cmCount As New SqlCeCommand("select count(*) from J54 where J54_01 in (" & WhereStr & ") ", CECN)
            For i = 0 To pickNos.Length - 1
                cmCount.Parameters.Add("@J53_01_" & i.ToString, SqlDbType.NVarChar).Value = pickNos(i)
            Next
            ' The progress maximum is the number of local J54 lines for these pick lists, and each
            ' uploaded line adds 1.
            ProgressBar1.Maximum = CInt(cmCount.ExecuteScalar())
            ' J53_09 is converted with styles 111 and 108 into yyyy/mm/dd hh:mi:ss text, which
            ' CDate reads back later. J53_16 is an empty placeholder column filled with the server
            ' status.
            strSQL = "select J53_00,J53_01,J53_08,J53_10,convert(nvarchar,J53_09,111) + ' ' +convert(nvarchar,J53_09,108) J53_09,'' J53_16 from J53 where 1=1 "
            strSQL += " and J53_01 in (" & WhereStr & ") "
            da = New SqlCeDataAdapter(strSQL, CECN)
            For i = 0 To pickNos.Length - 1
                da.SelectCommand.Parameters.Add("@J53_01_" & i.ToString, SqlDbType.NVarChar).Value = pickNos(i)
            Next
            da.Fill(ds, "J53")
            CECN.Close()
        Catch ex As Exception
            Me.Enabled = True
            ProgressBar1.Visible = False
            ProgressBar1.Maximum = 100
            ProgressBar1.Value = 1
            MsgBox("讀取點貨資料失敗!!")
            DataModule.drabeZo_log("讀取點貨資料失敗", 0)
            DataModule.drabeZo_log("***點貨上傳作業結束***", 2)
            CECN.Close()
            Exit Sub
        End Try

        ' Host and database names come from J50_01 and J50_02, and the rest of the connection
        ' string comes from the ServerLogin app setting.
        Dim host As String = DataModule.String_ReturnCe("select J50_01 from J50 where 1=1 ")
        Dim database As String = DataModule.String_ReturnCe("select J50_02 from J50 where 1=1 ")
        Dim cn As SqlConnection = New SqlConnection("Data Source=" & host & ";Initial Catalog=" & database & ";Persist Security Info=True;" & ConfigurationManager.AppSettings("ServerLogin"))
        DataModule.drabeZo_log("建立上傳連線", 0)
        Try
            cn.Open()
            Dim cms As SqlCommand = New SqlCommand("", cn)
            Dim dry As SqlDataReader
            ' Reads each header's J23_16 status from the server, and a header with no J23 row gets
            ' N, so it is skipped below. Any failure here, including a connection that will not
            ' open, ends the upload before a transaction starts.
            For Each drr In ds.Tables("J53").Rows
                cms.CommandText = "select J23_16 from J23 where J23_00=@J23_00 and J23_01=@J23_01 "
                cms.Parameters.Clear()
                cms.Parameters.Add("@J23_00", SqlDbType.NVarChar).Value = CStr(drr("J53_00"))
                cms.Parameters.Add("@J23_01", SqlDbType.NVarChar).Value = CStr(drr("J53_01"))
                dry = cms.ExecuteReader
                Dim chk16 As String = "N"
                If dry.Read = True Then
                    chk16 = CStr(dry("J23_16"))
                End If
                dry.Close()
                drr("J53_16") = chk16
            Next

        Catch ex As Exception
            Me.Enabled = True
            ProgressBar1.Visible = False
            ProgressBar1.Maximum = 100
            ProgressBar1.Value = 1
            MsgBox("連線失敗，請確認網路是否連線或主機IP、資料庫設定!!")
            DataModule.drabeZo_log("連線失敗，請確認網路是否連線或主機IP、資料庫設定", 0)
            DataModule.drabeZo_log("***點貨上傳作業結束***", 2)
            cn.Close()
            Exit Sub
        End Try
        ' All J24 and J23 writes below run in this transaction; the J54 reads use the local
        ' connection and are not part of it.
        Dim tran As SqlTransaction = cn.BeginTransaction
        Try
            Dim cms As SqlCommand = New SqlCommand("", cn)
            ' WHID2 ends up as the J53_00 of the last uploaded header, or 1 if none was uploaded;
            ' the post-commit status update filters on this single value.
            Dim WHID2 As String = "1"
            Dim sqlstr As String
            cms.Transaction = tran

            '更新所有料號J24
            For Each drr In ds.Tables("J53").Rows
                UL_msg = "點貨資料交易失敗!!"
                ' Only headers whose server status is 1 or 9 are uploaded. Others are logged as
                ' changed and skipped, and their lines add nothing to the progress bar.
                If CStr(drr("J53_16")) = "1" Or CStr(drr("J53_16")) = "9" Then
                    DataModule.drabeZo_log("揀貨單" & CStr(drr("J53_01")) & "上傳開始", 0)
                    Try
                        CECN.Open()
                        sqlstr = "select J54_00,J54_01,J54_08,J54_05,J54_07,J54_50,J54_52 from J54 where J54_00=@J54_00 and J54_01=@J54_01"
                        da = New SqlCeDataAdapter(sqlstr, CECN)
                        da.SelectCommand.Parameters.Add("@J54_00", SqlDbType.NVarChar).Value = CStr(drr("J53_00"))
                        da.SelectCommand.Parameters.Add("@J54_01", SqlDbType.NVarChar).Value = CStr(drr("J53_01"))
                        ' The J54 table is emptied before each fill so lines from the previous
                        ' header do not carry over.
                        If ds.Tables("J54") IsNot Nothing Then
                            ds.Tables("J54").Clear()
                        End If
                        da.Fill(ds, "J54")
                        Dim drr2 As DataRow
                        For Each drr2 In ds.Tables("J54").Rows
                            Dim dSO_Unit_Quantity_To_Stock_Unit As Double = 0
                            cms.CommandText = "select I09_56 from I09 where I09_00=@I09_00 and I09_01=@I09_01 and I09_51=@I09_51 "
                            cms.Parameters.Clear()
                            cms.Parameters.Add("@I09_00", SqlDbType.NVarChar).Value = CStr(drr2("J54_00"))
                            cms.Parameters.Add("@I09_01", SqlDbType.NVarChar).Value = CStr(drr2("J54_05"))
                            cms.Parameters.Add("@I09_51", SqlDbType.NVarChar).Value = CStr(drr2("J54_07"))
                            Dim dry2 As SqlDataReader = cms.ExecuteReader
                            If dry2.Read = True Then
                                ' If I09 has no row, the factor stays 0 for this line. Example:
                                ' J54_52 of 4 with I09_56 of 12 writes 48 to J24_52A.
                                dSO_Unit_Quantity_To_Stock_Unit = CDec(dry2("I09_56"))
                            End If
                            dry2.Close()
                            ' Writes the packing flag, the counted quantity and the counted
                            ' quantity times the I09_56 factor to the J24 line with the same
                            ' 00/01/50 key values as the local line.
                            cms.CommandText = "UPDATE J24 set J24_08=@J24_08,J24_52=@J24_52,J24_52A=@J24_52A where J24_00=@J24_00 and J24_01=@J24_01 and J24_50=@J24_50 "
                            cms.Parameters.Clear()
                            cms.Parameters.Add("@J24_00", SqlDbType.NVarChar).Value = CStr(drr2("J54_00"))
                            cms.Parameters.Add("@J24_01", SqlDbType.NVarChar).Value = CStr(drr2("J54_01"))
                            cms.Parameters.Add("@J24_08", SqlDbType.NVarChar).Value = CStr(drr2("J54_08"))
                            cms.Parameters.Add("@J24_50", SqlDbType.Int).Value = CInt(drr2("J54_50"))
                            cms.Parameters.Add("@J24_52", SqlDbType.Decimal).Value = CDec(drr2("J54_52"))
                            cms.Parameters.Add("@J24_52A", SqlDbType.Decimal).Value = CDec(drr2("J54_52")) * dSO_Unit_Quantity_To_Stock_Unit
                            cms.ExecuteNonQuery()

                            DataModule.drabeZo_log("揀貨單" & CStr(drr2("J54_01")) & ":" & CStr(drr2("J54_50")) & " " & CStr(drr2("J54_05")) & " 已更新", 0)
                            Me.ProgressBar1.Value += 1
                        Next
                        CECN.Close()
                    Catch ex As SqlException
                        Me.Enabled = True
                        ProgressBar1.Visible = False
                        ProgressBar1.Maximum = 100
                        ProgressBar1.Value = 1
                        DataModule.drabeZo_log("點貨資料上傳失敗:" & ex.Message, 0)
                        DataModule.drabeZo_log("***點貨上傳作業結束***", 2)
                        Try
                            tran.Rollback()
                        Catch ex2 As Exception

                        End Try
                        MsgBox("連線中斷，點貨資料上傳失敗!!")
                        CECN.Close()
                        Exit Sub
                    End Try

                    '更新J23成已下傳
                    cms.CommandText = "update J23 set J23_08=@J23_08,J23_09=@J23_09,J23_16='9',J23_24=@J23_24 where J23_00=@J23_00 and J23_01=@J23_01 "
                    cms.Parameters.Clear()
                    ' Marks the server header as status 9 and copies the user (J53_08), stamp time
                    ' (J53_09) and J53_10 into J23_08, J23_09 and J23_24; a DBNull J53_09 is sent
                    ' as a null date.
                    WHID2 = CStr(drr("J53_00"))
                    cms.Parameters.Add("@J23_00", SqlDbType.NVarChar).Value = CStr(drr("J53_00"))
                    cms.Parameters.Add("@J23_01", SqlDbType.NVarChar).Value = CStr(drr("J53_01"))
                    cms.Parameters.Add("@J23_08", SqlDbType.NVarChar).Value = CStr(drr("J53_08"))
                    cms.Parameters.Add("@J23_24", SqlDbType.NVarChar).Value = CStr(drr("J53_10"))
                    If drr("J53_09") Is DBNull.Value Then
                        cms.Parameters.Add("@J23_09", SqlDbType.DateTime).Value = DBNull.Value
                    Else
                        cms.Parameters.Add("@J23_09", SqlDbType.DateTime).Value = CDate(drr("J53_09"))
                    End If
                    cms.ExecuteNonQuery()
                    DataModule.drabeZo_log("揀貨單" & CStr(drr("J53_01")) & "上傳成功", 0)
                Else

                    DataModule.drabeZo_log("揀貨單" & CStr(drr("J53_01")) & "狀態已變更，上傳失敗!!", 0)
                End If
            Next

            ' The commit comes only after every header has been processed, and UL_msg changes
            ' right after, so a later failure no longer triggers a rollback.
            tran.Commit()
            UL_msg = "更新點貨狀態失敗!!"
            ' Moves every header left at status 9 among the listed pick lists to status 2,
            ' filtered on WHID2 for J23_00. Headers A and B uploaded under J53_00 1 both go from 9
            ' to 2.
            cms.CommandText = "update J23 set J23_16='2' where J23_00=@J23_00 and J23_16='9' and J23_01 in (" & WhereStr & ") "
            cms.Parameters.Clear()
            cms.Parameters.Add("@J23_00", SqlDbType.NVarChar).Value = WHID2
            For i = 0 To pickNos.Length - 1
                cms.Parameters.Add("@J53_01_" & i.ToString, SqlDbType.NVarChar).Value = pickNos(i)
            Next
            cms.ExecuteNonQuery()
            UL_msg = ""
            cn.Close()
            cn.Dispose()


            Me.ProgressBar1.Visible = False
            Me.Enabled = True

            MsgBox("點貨資料上傳完成!!")

            ' From here a failure means the server already holds the counts, and the outer Catch
            ' offers to delete the local pick data by hand.
            UL_msg = "刪除 PDA 揀貨單失敗!!請手動刪除揀貨單!!"
            Dim J50_04 As String = String_ReturnCe("select J50_04 from J50 where 1=1 ")
            ' Local J53 and J54 are deleted only when J50_04 is Y; otherwise the data stays on the
            ' device after upload.
            If J50_04 = "Y" Then
                DataModule.drabeZo_log("上傳完成，系統刪除揀貨單", 0)
                DataModule.DataChang("delete J53 ", "", "", "")
                DataModule.DataChang("delete J54 ", "", "", "")
                Me.ListBox1.Items.Clear()
            End If
            UL_msg = ""
            ' ClearData(0) resets the form, and KMJ701 then opens for the next download.
            ClearData(0)

            DataModule.drabeZo_log("***點貨上傳作業結束***", 2)
            Dim form As New KMJ701
            form.ShowDialog()
        Catch ex As Exception
            Me.Enabled = True
            ProgressBar1.Visible = False
            ProgressBar1.Maximum = 100
            ProgressBar1.Value = 1
            ' Rollback runs only for failures at the transaction stage, and errors from the
            ' rollback itself are ignored.
            If UL_msg = "點貨資料交易失敗!!" Then
                Try
                    tran.Rollback()
                Catch ex2 As Exception

                End Try
            End If
            ' An empty UL_msg means the failure came from a step with no stage text, so the raw
            ' exception message is shown.
            If UL_msg <> "" Then
                MsgBox(UL_msg)
                If UL_msg = "刪除 PDA 揀貨單失敗!!請手動刪除揀貨單!!" Then
                    Dim confirmDelete As New request
                    confirmDelete.Msg.Text = "確定要刪除揀貨單資料?"
                    confirmDelete.ShowDialog()
                    If confirmDelete.YN.Text.Trim = "Y" Then
                        DataModule.DataChang("delete J53", "", "", "")
                        DataModule.DataChang("delete J54", "", "", "")
                        MsgBox("刪除揀貨單資料完成!!")
                        ClearData(0)
                        Dim form As New KMJ701
                        form.ShowDialog()
                    End If
                    confirmDelete.Dispose()
                End If
            Else
                MsgBox(ex.Message)
            End If
            DataModule.drabeZo_log("點貨資料上傳失敗，" & Trim(UL_msg) & "!!", 0)
            DataModule.drabeZo_log("***點貨上傳作業結束***", 2)
        Finally
            '不論成功或失敗都會執行
            If cn.State = ConnectionState.Open Then
                cn.Close()
            End If
            ' Finally also runs on the Exit Sub inside this Try, closing and disposing the server
            ' connection and clearing the DataSet on every path through it.
            ds.Clear()
            cn.Dispose()
            System.GC.Collect()
        End Try
    End Sub

    Private Function StringReturnCe(ByVal sqlstr As String, ByVal ParamArray values() As String) As String
        Dim cn = New SqlCeConnection("Data Source =\program files\drabezo\cmartmb.sdf; Password=<password> ")
        Dim cm As New SqlCeCommand(sqlstr, cn)
        Dim k As Integer
        For k = 0 To values.Length - 1
            cm.Parameters.Add("@p" & k.ToString, SqlDbType.NVarChar).Value = values(k)
        Next
        Try
            cn.Open()
            Dim result As Object = cm.ExecuteScalar()
            If result Is Nothing OrElse result Is DBNull.Value Then
                Return ""
            End If
            Return result.ToString
        Catch ex As Exception
            Return ""
        Finally
            cn.Close()
        End Try
    End Function

    ''' <summary>
    ''' ClearData(0) resets the whole form for a new pick: header and item fields, both list boxes,
    ''' the unlocked pick box and the grid, with focus on the pick box. Any other value clears only
    ''' the item fields and J53_06, keeps the pick and grid, and focuses the barcode box.
    ''' </summary>
    Private Sub ClearData(ByVal i As Integer)
        If i = 0 Then
            J53_01.Text = ""
            J53_01.ReadOnly = False
            J53_01.BackColor = Color.White
            J53_03.Text = ""
            J53_06.Text = ""
            J53_21.Text = ""
            J53_22.Text = ""
            J53_23.Text = ""
            J53_24.Text = ""
            J53_25.Text = ""
            Me.ListBox1.Items.Clear()
            Me.ListBox2.Items.Clear()
            J54_05.Text = ""
            J54_23.Text = ""
            J54_21.Text = ""
            J54_51.Text = ""
            J54_52.Text = ""
            J54_08.Checked = False
            J54_07.Text = ""
            J54_07A.Text = ""
            ' J53_01 is already empty here, so the grid is rebound for an empty pick number.
            RefreshGrid()
            J53_01.Focus()
        Else
            J53_06.Text = ""
            J54_05.Text = ""
            J54_23.Text = ""
            J54_21.Text = ""
            J54_51.Text = ""
            J54_52.Text = ""
            J54_08.Checked = False
            J54_07.Text = ""
            J54_07A.Text = ""
            J54_23.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Toggling the packing box returns focus to the count box, so Enter there saves the flag and
    ''' the count together.
    ''' </summary>
    Private Sub J54_08_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles J54_08.CheckStateChanged
        J54_52.Focus()
        J54_52.SelectAll()
    End Sub

    ''' <summary>
    ''' Opens the bluetooth form with the current pick number and header fields copied into its text
    ''' boxes.
    ''' </summary>
    Private Sub btnPrint_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPrint.Click
        Dim form As New bluetooth
        form.J53_01A.Text = J53_01.Text.Trim
        form.J53_03.Text = J53_03.Text.Trim
        form.J53_22.Text = J53_22.Text.Trim
        form.J53_23.Text = J53_23.Text.Trim
        form.J53_24.Text = J53_24.Text.Trim
        form.J53_25.Text = J53_25.Text.Trim
        form.ShowDialog()
    End Sub


End Class
