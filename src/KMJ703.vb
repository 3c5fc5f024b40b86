''' <summary>
''' A two-tab picking-count form over a local SQL Server CE database. On load it closes unless the
''' J54 check passes and J54 has rows, then lists J53 pick lists in Grid1. Tapping a list copies its
''' number to J53_01 and moves to tab 1, where RefreshGrid shows that list's J54 lines grouped per
''' item in Grid2. Each item's count in J54_52 is saved by Enter or MenuItem2 (enabled only on tab
''' 1) through UpdateJ54, which spreads the count over the item's rows and reloads the grid.
''' CreateGrid must run before binding, since Grid1 and Grid2 read cells by the column order of its
''' table styles.
''' </summary>
Public Class KMJ703

    Private Sub MenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem1.Click
        Me.Close()
    End Sub

    Private Sub KMJ703_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim strconn As String = "Data Source =\program files\drabezo\cmartmb.sdf; Password=<password> "
        Dim Conn As New SqlServerCe.SqlCeConnection(strconn)
        Conn.Open()
        Dim Cmd As New SqlServerCe.SqlCeCommand("", Conn)

        ' A True result from this check closes the form with the not-downloaded message before any
        ' row count is tried.
        If DataModule.ChkTableExists("J54", Cmd) Then
            MsgBox("尚未下載揀貨單!!")
            Conn.Close()
            Me.Close()
            Exit Sub
        End If

        ' A count of zero or less also closes the form, so Grid1 is only filled when J54 holds
        ' lines.
        Dim i As Integer = DataModule.String_ReturnCe("select count(*) from J54 where 1=1 ")
        If i <= 0 Then
            MsgBox("尚未下載揀貨單!!")
            Conn.Close()
            Me.Close()
            Exit Sub
        End If

        Conn.Close()

        Dim Ds As New DataSet
        Dim strSql As String

        ' Heights follow screen height H; for H = 320 the tab is 240 + 24 - 24 = 240, Grid1 is
        ' 210, and Grid2 is Math.Round(157.5) = 158.
        TabControl1.Height = Math.Round(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height * 0.75) + Math.Round(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height * 0.075) - 24
        Grid1.Height = Math.Round(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height * 0.875 * 0.75)
        Grid2.Height = Math.Round(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height * 0.875 * 0.75 * 0.75)
        '設定datagrid的datamember
        CreateGrid()
        Conn.Open()
        strSql = "select J53_01,J53_21 from J53 where 1=1 "
        Dim da As New SqlServerCe.SqlCeDataAdapter(strSql, Conn)
        da.Fill(Ds, "J53")
        Grid1.DataSource = Ds.Tables("J53")
        Conn.Close()

        MenuItem2.Enabled = False

    End Sub
    Private Sub Grid1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Grid1.Click
        ' Cells are read by the column order set in CreateGrid: 0 is J53_01 and 1 is J53_21.
        J53_01.Text = Grid1(Grid1.CurrentRowIndex, 0).ToString.Trim
        J53_21.Text = Grid1(Grid1.CurrentRowIndex, 1).ToString.Trim
        TabControl1.SelectedIndex = 1
        RefreshGrid()
    End Sub
    Private Sub RefreshGrid()

        Dim strconn As String = "Data Source =\program files\drabezo\cmartmb.sdf; Password=<password> "
        Dim Conn As New SqlServerCe.SqlCeConnection(strconn)
        Dim Ds As New DataSet
        Dim strSql As String
        If Not Ds.Tables("J54") Is Nothing Then
            Ds.Tables("J54").Clear()
        End If

        Conn.Open()
        ' Rows are grouped per item and both quantities summed; state is '*' when order and
        ' counted totals differ, and sorting on state desc puts those unmatched items first.
        strSql = "select J54_21,sum(J54_51) J54_51,sum(J54_52) J54_52,J54_23,J54_05,(case when sum(J54_51)<>sum(J54_52) then '*' else '' end) state from J54 where J54_01=@J54_01 group by J54_21,J54_23,J54_05 order by state desc,J54_05,J54_21 "

        Dim da As New SqlServerCe.SqlCeDataAdapter(strSql, Conn)
        ' The list number comes from J53_01, which Grid1_Click fills, so this runs only after a
        ' list is picked.
        da.SelectCommand.Parameters.Add(New SqlServerCe.SqlCeParameter("@J54_01", J53_01.Text))
        da.Fill(Ds, "J54")
        Grid2.DataSource = Ds.Tables("J54")
        Conn.Close()
        ' Row 0 is read only when the list has item lines; otherwise nothing is picked.
        If Ds.Tables("J54").Rows.Count > 0 Then
            Grid2.Select(0)
            ' Index 4 is the zero-width J54_23 column and index 2 is J54_52, as ordered in ts2 by
            ' CreateGrid.
            J54_23.Text = Grid2(Grid2.CurrentRowIndex, 4).ToString.Trim
            J54_52.Text = Grid2(Grid2.CurrentRowIndex, 2).ToString.Trim
        Else
            J54_23.Text = ""
            J54_52.Text = ""
        End If
        J54_52.Focus()
        J54_52.SelectAll()
    End Sub

    Private Sub Grid2_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Grid2.CurrentCellChanged
        J54_23.Text = Grid2(Grid2.CurrentRowIndex, 4).ToString.Trim
        J54_52.Text = Grid2(Grid2.CurrentRowIndex, 2).ToString.Trim
        ' Re-selecting highlights the whole row, and focus returns to the count box so the next
        ' entry overwrites it.
        Grid2.Select(Grid2.CurrentRowIndex)
        J54_52.Focus()
        J54_52.SelectAll()
    End Sub

    Private Sub MenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem2.Click
        UpdateJ54()
    End Sub

    Private Sub TabControl1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabControl1.SelectedIndexChanged
        If TabControl1.SelectedIndex = 1 Then
            ' Saving is only offered on the item tab, where J53_01 and J54_23 have been set.
            MenuItem2.Enabled = True
        Else
            MenuItem2.Enabled = False
        End If
    End Sub
    Sub CreateGrid()
        'datagrid的畫法
        'setting the mappingname is very important, otherwise
        'you will just see the blank datagrid
        '設定標頭檔1
        Dim ts1 As DataGridTableStyle
        Dim cs1 As New DataGridTextBoxColumn
        Dim cs2 As New DataGridTextBoxColumn
        cs1.Format = ""
        cs1.FormatInfo = Nothing
        cs1.HeaderText = "揀貨單號"
        cs1.MappingName = "J53_01"
        ' Widths are laid out for a 240-pixel-wide screen and scaled; on a 480-wide screen this
        ' column is 200.
        cs1.Width = 100 / 240 * Screen.PrimaryScreen.Bounds.Width

        cs2.Format = ""
        cs2.FormatInfo = Nothing
        cs2.HeaderText = "客戶名稱"
        cs2.MappingName = "J53_21"
        cs2.Width = 130 / 240 * Screen.PrimaryScreen.Bounds.Width


        ' 設定table style、將欄位style加入至table style、設定table style
        ts1 = New DataGridTableStyle
        ts1.GridColumnStyles.Add(cs1)
        ts1.GridColumnStyles.Add(cs2)
        ts1.MappingName = "J53"
        Grid1.TableStyles.Add(ts1)
        '設定標頭檔2
        Dim ts2 As DataGridTableStyle
        Dim cs3 As New DataGridTextBoxColumn
        Dim cs4 As New DataGridTextBoxColumn
        Dim cs5 As New DataGridTextBoxColumn
        Dim cs6 As New DataGridTextBoxColumn
        Dim cs7 As New DataGridTextBoxColumn


        cs3.Format = ""
        cs3.FormatInfo = Nothing
        cs3.HeaderText = ""
        cs3.MappingName = "state"
        cs3.Width = 10 / 240 * Screen.PrimaryScreen.Bounds.Width

        cs4.Format = ""
        cs4.FormatInfo = Nothing
        cs4.HeaderText = "品名"
        cs4.MappingName = "J54_21"
        cs4.Width = 130 / 240 * Screen.PrimaryScreen.Bounds.Width


        cs5.Format = ""
        cs5.FormatInfo = Nothing
        cs5.MappingName = "J54_23"
        ' Width 0 hides J54_23 but keeps it at index 4, where the handlers read the item key.
        cs5.Width = 0

        cs6.Format = ""
        cs6.FormatInfo = Nothing
        cs6.HeaderText = "訂單數"
        cs6.MappingName = "J54_51"
        cs6.Width = 40 / 240 * Screen.PrimaryScreen.Bounds.Width
        cs7.Format = ""
        cs7.FormatInfo = Nothing
        cs7.HeaderText = "點貨數"
        cs7.MappingName = "J54_52"
        cs7.Width = 40 / 240 * Screen.PrimaryScreen.Bounds.Width

        ' 設定table style、將欄位style加入至table style、設定table style
        ts2 = New DataGridTableStyle
        ' This add order sets the indexes the handlers use: J54_21 is 0, J54_51 is 1, J54_52 is 2,
        ' state is 3, J54_23 is 4.
        ts2.GridColumnStyles.Add(cs4)
        ts2.GridColumnStyles.Add(cs6)
        ts2.GridColumnStyles.Add(cs7)
        ts2.GridColumnStyles.Add(cs3)
        ts2.GridColumnStyles.Add(cs5)


        ts2.MappingName = "J54"
        Grid2.TableStyles.Add(ts2)

    End Sub


    Private Sub J54_52_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles J54_52.KeyDown
        If e.KeyCode = Keys.Enter Then
            UpdateJ54()
        End If
    End Sub
    Sub UpdateJ54()

        ' A count that is not a number is refused before anything is written.
        If Not IsNumeric(J54_52.Text.Trim) Then
            MsgBox("點貨數量異常!!")
            J54_52.Focus()
            J54_52.SelectAll()
            Exit Sub
        End If
        ' The list row is stamped with the user ID from Form1 and the time on every save, before
        ' the count is written.
        DataModule.DataChang("update J53 set J53_08=@key1,J53_09=getdate() where J53_00='1' and J53_01=@key2 " _
                  , Form1.UserID.Text.Trim, J53_01.Text.Trim, "")

        Dim strconn As String = "Data Source =\program files\drabezo\cmartmb.sdf; Password=<password> "
        Dim Conn As New SqlServerCe.SqlCeConnection(strconn)
        Dim Ds As New DataSet
        Dim strSql As String

        Conn.Open()

        ' Ordering by J54_50 fixes which rows take the count first in the loop below.
        strSql = "select J54_05,J54_50,J54_51,J54_52 from J54 where J54_01=@J54_01 and J54_23=@J54_23 order by J54_50 "
        Dim da As New SqlServerCe.SqlCeDataAdapter(strSql, Conn)
        da.SelectCommand.Parameters.Add(New SqlServerCe.SqlCeParameter("@J54_01", J53_01.Text))
        da.SelectCommand.Parameters.Add(New SqlServerCe.SqlCeParameter("@J54_23", J54_23.Text.Trim))
        da.Fill(Ds, "J54a")
        Conn.Close()
        Dim i As Integer = 0
        Dim dr As DataRow

        ' restQTY is what is still to be placed; each row gets at most its J54_51 except the last,
        ' which takes all that remains.
        Dim restQTY As Double = CDec(J54_52.Text.Trim)
        For i = 0 To Ds.Tables("J54a").Rows.Count - 1
            dr = Ds.Tables("J54a").Rows(i)
            ' For rows with J54_51 of 5, 3, 4: a count of 10 writes 5, 3, 2; a count of 15 writes
            ' 5, 3, 7; a count of 6 writes 5, 1, 0.
            If restQTY > CDbl(dr("J54_51")) Then
                If i = Ds.Tables("J54a").Rows.Count - 1 Then
                    DataModule.DataChang("update J54 set J54_52=@key1 where J54_01=@key2 and J54_50=@key3 " _
                       , restQTY, J53_01.Text.Trim, dr("J54_50"))
                    restQTY = 0.0
                Else
                    DataModule.DataChang("update J54 set J54_52=@key1 where J54_01=@key2 and J54_50=@key3 " _
                       , dr("J54_51"), J53_01.Text.Trim, dr("J54_50"))
                    restQTY -= CDbl(dr("J54_51"))
                End If
            Else
                ' Once restQTY reaches 0, this branch writes 0 to every later row, clearing counts
                ' saved earlier.
                DataModule.DataChang("update J54 set J54_52=@key1 where J54_01=@key2 and J54_50=@key3 " _
                               , restQTY, J53_01.Text.Trim, dr("J54_50"))
                restQTY = 0.0
            End If
        Next
        RefreshGrid()
        ' After the reload the first row is picked again, which is the first unmatched item when
        ' any remain.
        If CType(Grid2.DataSource, DataTable).Rows.Count > 0 Then
            Grid2.Select(0)
            J54_23.Text = Grid2(Grid2.CurrentRowIndex, 4).ToString.Trim
            J54_52.Text = Grid2(Grid2.CurrentRowIndex, 2).ToString.Trim
        End If
        J54_52.Focus()
        J54_52.SelectAll()


    End Sub

    Private Sub PictureBox1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PictureBox1.Paint
        ' Both picture boxes draw through the same DataModule call, each passing itself and its
        ' paint Graphics.
        DataModule.DrawLabelOnPictureBox(PictureBox1, e.Graphics)

    End Sub

    Private Sub PictureBox2_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PictureBox2.Paint
        DataModule.DrawLabelOnPictureBox(PictureBox2, e.Graphics)

    End Sub

End Class
