' Uploads picking results from a local SQL Server Compact database to a SQL Server database in one
' transaction. Load lists the local J53 picking numbers in ListBox1, and btnDel and btnAdd move
' entries between ListBox1 and ListBox2 so that only the numbers left in ListBox1 are uploaded.
' The upload reads J53 headers and J54 lines locally, updates J24 lines and J23 headers on the
' server, and then may clear the local tables. The server host and database come from local table
' J50, and the login part of the connection string comes from the ServerLogin app setting.
Imports System.Data.SqlClient
Imports System.Data.SqlServerCe

Partial Public Class KMJ704
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        '此為 Windows Form 設計工具所需的呼叫。
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Filled only by Load, with the J53 rows used to build ListBox1; MenuItem2_Click declares its
    ''' own local DataSet with the same name, which hides this field there.
    ''' </summary>
    Private ds As New DataSet

    Private Sub MenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem1.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Shows the download message and closes the form when ChkTableExists returns True for J54 or
    ''' when J54 has no rows; otherwise each J53 row becomes a ListBox1 entry of the form "J53_01 -
    ''' J53_21".
    ''' </summary>
    Private Sub KMJ704_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim ConnStr As String = "Data Source =\program files\drabezo\cmartmb.sdf; Password=<password> "
        Dim Conn2 As New SqlCeConnection(ConnStr)
        Conn2.Open()

        Dim sqlcmd As New SqlCeCommand("", Conn2)
        If ChkTableExists("J54", sqlcmd) = True Then
            MsgBox("尚未下載揀貨單!!")
            Conn2.Close()
            Me.Close()
            Exit Sub
        End If

        Dim Rec As Integer
        Rec = String_ReturnCe("select count(*) from J54 where 1=1 ")
        If Rec <= 0 Then
            MsgBox("尚未下載揀貨單!!")
            Conn2.Close()
            Me.Close()
            Exit Sub
        End If

        Conn2.Close()
        Conn2.Open()

        Dim sqlstr As String
        sqlstr = "select J53_01,J53_21 from J53 where 1=1 "
        Dim da As New SqlCeDataAdapter(sqlstr, Conn2)
        da.Fill(ds, "J53")
        Conn2.Close()
        Dim i As Integer
        Dim dr As DataRow
        For i = 0 To ds.Tables("J53").Rows.Count - 1
            dr = ds.Tables("J53").Rows(i)
            ListBox1.Items.Add(CStr(dr("J53_01")) + " - " + CStr(dr("J53_21")))
        Next
    End Sub

    ''' <summary>
    ''' Runs the upload for every number still in ListBox1, whether or not it is selected. The form
    ''' is disabled while it runs, and the progress bar advances once per uploaded J54 line.
    ''' </summary>
    Private Sub MenuItem2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem2.Click
        If ListBox1.Items.Count <= 0 Then
            MsgBox("至少選擇一筆揀貨單號!!")
            Exit Sub
        End If
        Me.Enabled = False
        ProgressBar1.Visible = True
        ProgressBar1.Maximum = 100
        ProgressBar1.Value = 0

        Dim ConnStr As String
        Dim Connsql As SqlConnection
        Dim database As String
        Dim host As String
        ConnStr = "Data Source =\program files\drabezo\cmartmb.sdf; Password=<password> "
        Dim Conn As New SqlCeConnection(ConnStr)

        Dim I As Integer
        Dim sqlWhere As String = ""
        Dim ds As New DataSet
        Try
            Conn.Open()
            ' Builds a quoted IN list from the part of each entry before the first "-". For
            ' example, "A001 - X" and "O'K - Y" give 'A001','O''K', because quotes are doubled
            ' before the value is put into the SQL text.
            For I = 0 To ListBox1.Items.Count - 1
                If sqlWhere <> "" Then
                    sqlWhere += ","
                End If
                sqlWhere += "'" + Trim(ListBox1.Items(I).ToString.Split("-"c)(0)).Replace("'", "''") + "'"
            Next I
            ' The maximum is the count of server J24 rows for these numbers, which matches the
            ' one-step-per-line progress in the loop below.
            ProgressBar1.Maximum = String_Return("select count(*) from J24 where J24_01 in (" + sqlWhere + ") ")

            Dim strSql As String
            ' Styles 111 and 108 give date and time text joined by a space, which CDate parses
            ' again when J23_09 is set.
            strSql = "select J53_00,J53_01,J53_08,convert(nvarchar,J53_09,111) + ' ' +convert(nvarchar,J53_09,108) J53_09 from J53 where 1=1 "
            strSql += " and J53_01 in (" + sqlWhere + ") "
            Dim da As New SqlCeDataAdapter(strSql, Conn)
            da.Fill(ds, "J53")
        Catch ex As Exception
            Me.Enabled = True
            ProgressBar1.Visible = False
            ProgressBar1.Maximum = 100
            ProgressBar1.Value = 1
            MsgBox("讀取點貨資料失敗!!")
            Conn.Close()
            Exit Sub
        End Try
        Conn.Close()

        host = String_ReturnCe("select J50_01 from J50 where 1=1 ")
        database = String_ReturnCe("select J50_02 from J50 where 1=1 ")
        ' Host and database are the values that String_ReturnCe returns for J50_01 and J50_02.
        Connsql = New SqlConnection("Data Source=" + host + ";Initial Catalog=" + database + ";Persist Security Info=True;" + ConfigurationManager.AppSettings("ServerLogin"))
        Try
            Connsql.Open()
        Catch ex As SqlException
            Me.Enabled = True
            ProgressBar1.Visible = False
            MsgBox("連線失敗，請確認網路是否連線或主機IP、資料庫設定!!")
            Exit Sub
        End Try
        Dim sqlTran As SqlTransaction

        ' Every J24 and J23 update below runs in this single transaction, so nothing reaches the
        ' server unless all headers succeed.
        sqlTran = Connsql.BeginTransaction
        Try
            Dim Cmd As New SqlCommand("", Connsql)
            Cmd.Transaction = sqlTran

            Dim DRM As DataRow
            For Each DRM In ds.Tables("J53").Rows

                Dim dSO_Unit_Quantity_To_Stock_Unit As Double
                Try
                    ' The local connection is opened again for each header and closed after that
                    ' header's lines, or before leaving on failure.
                    Conn.Open()
                    Dim strSql As String
                    Dim dr As DataRow
                    strSql = "select J54_00,J54_01,J54_05,J54_07,J54_50,J54_52 from J54 " + _
                    "where J54_00=@J54_00 and J54_01=@J54_01"
                    Dim da As New SqlCeDataAdapter(strSql, Conn)
                    da.SelectCommand.Parameters.AddWithValue("@J54_00", CStr(DRM("J53_00")))
                    da.SelectCommand.Parameters.AddWithValue("@J54_01", CStr(DRM("J53_01")))
                    ' Fill appends to an existing table, so this clear stops the previous header's
                    ' J54 lines from being updated a second time.
                    If Not ds.Tables("J54") Is Nothing Then
                        ds.Tables("J54").Clear()
                    End If
                    da.Fill(ds, "J54")

                    For Each dr In ds.Tables("J54").Rows

                        Cmd.CommandText = "select I09_56 from I09 where I09_00=@I09_00 and I09_01=@I09_01 and I09_51=@I09_51 "
                        Cmd.Parameters.Clear()
                        Cmd.Parameters.Add("@I09_00", SqlDbType.NVarChar).Value = CStr(dr("J54_00"))
                        Cmd.Parameters.Add("@I09_01", SqlDbType.NVarChar).Value = CStr(dr("J54_05"))
                        Cmd.Parameters.Add("@I09_51", SqlDbType.NVarChar).Value = CStr(dr("J54_07"))
                        ' If no I09 row matches, the factor stays 0 for this line.
                        dSO_Unit_Quantity_To_Stock_Unit = 0
                        ' The reader is closed before the update runs, because the same connection
                        ' and command are reused for it.
                        Dim dr2 As SqlDataReader = Cmd.ExecuteReader()
                        If dr2.Read Then
                            dSO_Unit_Quantity_To_Stock_Unit = CDec(dr2("I09_56"))
                        End If
                        dr2.Close()

                        '更新點貨資料
                        Cmd.CommandText = "update J24 set J24_52=@J24_52,J24_52A=@J24_52A where J24_00=@J24_00 and J24_01=(select J23_01 from J23 where J23_00=J24_00 and J23_01=@J24_01 and J23_16='1') and J24_50=@J24_50 "
                        Cmd.Parameters.Clear()
                        Cmd.Parameters.Add("@J24_00", SqlDbType.NVarChar).Value = CStr(dr("J54_00"))
                        Cmd.Parameters.Add("@J24_01", SqlDbType.NVarChar).Value = CStr(dr("J54_01"))
                        Cmd.Parameters.Add("@J24_50", SqlDbType.Int).Value = CInt(dr("J54_50"))
                        Cmd.Parameters.Add("@J24_52", SqlDbType.Decimal).Value = CDec(dr("J54_52"))
                        ' J24_52A is the picked quantity times the I09_56 factor, so 12 picked
                        ' with a factor of 6 gives 72.
                        Cmd.Parameters.Add("@J24_52A", SqlDbType.Decimal).Value = CDec(dr("J54_52")) * dSO_Unit_Quantity_To_Stock_Unit
                        Cmd.ExecuteNonQuery()
                        ProgressBar1.Value += 1
                    Next
                Catch ex As Exception
                    sqlTran.Rollback()
                    Me.Enabled = True
                    MsgBox("點貨資料上傳失敗!!")
                    Conn.Close()
                    Exit Sub
                End Try
                Conn.Close()

                ' Marks the header as uploaded by moving J23_16 from '1' to '2', and copies J53_08
                ' and J53_09 onto it. A header already at '2' is left unchanged.
                Cmd.CommandText = "update J23 set J23_08=@J23_08,J23_09=@J23_09,J23_16='2' where J23_00=@J23_00 and J23_01=@J23_01 and J23_16='1' "
                Cmd.Parameters.Clear()
                Cmd.Parameters.Add("@J23_00", SqlDbType.NVarChar).Value = CStr(DRM("J53_00"))
                Cmd.Parameters.Add("@J23_01", SqlDbType.NVarChar).Value = CStr(DRM("J53_01"))
                Cmd.Parameters.Add("@J23_08", SqlDbType.NVarChar).Value = CStr(DRM("J53_08"))
                ' A null J53_09 is sent as a fixed fallback date, because CDate cannot convert
                ' DBNull.
                If DRM("J53_09") Is DBNull.Value Then
                    Cmd.Parameters.Add("@J23_09", SqlDbType.DateTime).Value = CDate("1899/12/30")
                Else
                    Cmd.Parameters.Add("@J23_09", SqlDbType.DateTime).Value = CDate(DRM("J53_09"))
                End If
                Cmd.ExecuteNonQuery()
            Next

            ' The local J53 and J54 rows are deleted only after the commit and only when J50_04 is
            ' "Y". Otherwise they stay on the device and the lists keep their entries.
            sqlTran.Commit()
            '刪除揀貨資料
            Dim J50_04 As String
            J50_04 = String_ReturnCe("select J50_04 from J50 where 1=1 ")
            If J50_04 = "Y" Then
                DataChang("delete J53 ", "", "", "")
                DataChang("delete J54 ", "", "", "")
                ListBox1.Items.Clear()
                ListBox2.Items.Clear()
            End If
            ProgressBar1.Visible = False
            Me.Enabled = True
            MsgBox("點貨資料上傳完成!!")
        Catch ex As SqlCeException
            sqlTran.Rollback()
            ShowCEErrors(ex)
        Catch ex As SqlException
            sqlTran.Rollback()
            Me.Enabled = True
            MsgBox("點貨資料上傳失敗!!")
        Finally
            Connsql.Close()
            ds.Clear()
            Connsql.Dispose()
            GC.Collect()
        End Try
    End Sub

    ''' <summary>
    ''' Moves the selected ListBox1 entry into ListBox2, inserting it before the first entry that
    ''' compares greater as a string. For example, "A002 - z" goes between "A001 - x" and "A003 -
    ''' y". With no selection, SelectedIndex is -1, indexing throws, and the message is shown
    ''' instead.
    ''' </summary>
    Private Sub btnDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDel.Click
        Try
            Dim I2 As Integer = 0
            Dim atEnd As Boolean = True
            If ListBox2.Items.Count = 0 Then
                Me.ListBox2.Items.Add(Me.ListBox1.Items(Me.ListBox1.SelectedIndex).ToString)
            Else
                For I2 = 0 To ListBox2.Items.Count - 1
                    If ListBox2.Items(I2).ToString > ListBox1.Items(Me.ListBox1.SelectedIndex).ToString Then
                        atEnd = False
                        Me.ListBox2.Items.Insert(I2, Me.ListBox1.Items(Me.ListBox1.SelectedIndex).ToString)
                        Exit For
                    End If
                Next I2
                If atEnd = True Then
                    Me.ListBox2.Items.Add(Me.ListBox1.Items(Me.ListBox1.SelectedIndex).ToString)
                End If
            End If
            ' Removes the entry by its text, which removes the first ListBox1 entry that has the
            ' same string.
            Me.ListBox1.Items.Remove(Me.ListBox1.Items(Me.ListBox1.SelectedIndex).ToString)
        Catch ex As Exception
            MsgBox("請選擇要刪除的單號!!")
        End Try
    End Sub

    ''' <summary>
    ''' Mirror of btnDel_Click: it puts the selected ListBox2 entry back into ListBox1 at its sorted
    ''' position, so that number is uploaded again.
    ''' </summary>
    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        Try
            Dim I2 As Integer = 0
            Dim atEnd As Boolean = True
            If ListBox1.Items.Count = 0 Then
                Me.ListBox1.Items.Add(Me.ListBox2.Items(Me.ListBox2.SelectedIndex).ToString)
            Else
                For I2 = 0 To ListBox1.Items.Count - 1
                    If ListBox1.Items(I2).ToString > ListBox2.Items(Me.ListBox2.SelectedIndex).ToString Then
                        atEnd = False
                        Me.ListBox1.Items.Insert(I2, Me.ListBox2.Items(Me.ListBox2.SelectedIndex).ToString)
                        Exit For
                    End If
                Next I2
                If atEnd = True Then
                    Me.ListBox1.Items.Add(Me.ListBox2.Items(Me.ListBox2.SelectedIndex).ToString)
                End If
            End If
            Me.ListBox2.Items.Remove(Me.ListBox2.Items(Me.ListBox2.SelectedIndex).ToString)
        Catch ex As Exception
            MsgBox("請選擇要新增的單號!!")
        End Try
    End Sub

    Private Sub PictureBox1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PictureBox1.Paint
        DrawLabelOnPictureBox(PictureBox1, e.Graphics)
    End Sub
End Class
