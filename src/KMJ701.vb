' Downloads the pick lists the user enters (pick-list numbers, as the messages call them) from a
' SQL Server database into a local SQL Server CE file. Numbers typed into J23_01 collect in
' J23_list. MenuItem2_Click reads the matching J23 header rows in one query, then reads each
' header's J24 detail rows. It copies headers into local table J53 and details into J54, and
' writes the current user back to J23_24 on the server. Each run empties J53 and J54 first, so the
' local file holds only the latest download. loadstatus changes from "0" to "1" only when the
' whole download succeeds.
Imports System.IO
Imports System.Data.SqlClient
Imports System.Data.SqlServerCe

Public Class KMJ701

    Inherits System.Windows.Forms.Form
#Region " Windows Form 設計工具產生的程式碼 "

    Public Sub New()
        MyBase.New()

        'Windows Form 設計工具需要此項呼叫。
        InitializeComponent()

    End Sub

#End Region
    Private Sub MenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub
    Private Sub MenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem2.Click
        Dim conn As SqlConnection
        Dim connCE As SqlCeConnection
        Dim sqlcmdCE As SqlCeCommand
        Dim pickNoA, pickNo As String
        Dim sql, cn2 As String
        Dim da As SqlDataAdapter
        Dim rowJ23, rowJ24 As DataRow
        Dim ds As DataSet
        Dim dar1 As SqlDataAdapter
        Dim sqlcmd As SqlCommand
        Dim sql24 As String

        Dim host, database, connStrCE As String
        Dim pickNoList As String
        Dim engine As SqlCeEngine

        ' An empty list stops the download before any logging or database work.
        If Me.J23_list.Items.Count <= 0 Then
            MsgBox("至少輸入一筆揀貨單號!!")
            Exit Sub
        End If

        ' Logging follows a fixed pattern: the start message uses level 1, each closing "結束"
        ' message uses level 2, and all messages in between use level 0.
        drabeZo_log("***揀貨單下載作業開始***", 1)

        ' The form stays disabled during the download, and every exit path below enables it again.
        Me.Enabled = False
        Me.ProgressBar1.Visible = True

        Me.ProgressBar1.Maximum = 100
        Me.ProgressBar1.Value = 0

        ' Creates the local database file if it is missing, so the SqlCeConnection opened later
        ' always has a file to open.
        If File.Exists("\program files\drabezo\cmartmb.sdf") Then
        Else
            connStrCE = "Data Source =\program files\drabezo\cmartmb.sdf; Password =<password>"
            engine = New SqlCeEngine(connStrCE)
            engine.CreateDatabase()
            engine.Dispose()
        End If

        ds = New DataSet

        ' The server name and catalog come from columns J50_01 and J50_02. The login part of the
        ' connection string is appended from the ServerLogin app setting.
        host = String_ReturnCe("select J50_01 from J50 where 1=1 ")
        database = String_ReturnCe("select J50_02 from J50 where 1=1 ")
        conn = New SqlConnection("Data Source=" & host & ";Initial Catalog=" & database & ";Persist Security Info=True;" & ConfigurationManager.AppSettings("ServerLogin"))
        drabeZo_log("建立下載連線", 0)
        Try
            conn.Open()
            Dim k As Integer
            pickNoList = ""
            ' Builds a SQL IN list from the entered numbers and doubles any single quote. For
            ' example, items A1 and O'B become 'A1','O''B'.
            For k = 0 To Me.J23_list.Items.Count - 1
                If pickNoList <> "" Then
                    pickNoList = pickNoList + ","
                End If
                pickNoList = pickNoList + "'" + Me.J23_list.Items(k).ToString.Replace("'", "''") + "'"
            Next
            ' The progress maximum is the number of J24 rows whose J24_01 is in the list. The bar
            ' is later advanced once for each J54 row inserted.
            Me.ProgressBar1.Maximum = CInt(String_Return("select count(*) from J24 where J24_01 in (" & pickNoList & ") "))
            ' The WHERE clause tests J24_04 on the left-joined J24, so a header with no detail row
            ' in statuses 1, 3, 4, 6 or 8 is dropped. DISTINCT collapses the repeated header rows
            ' that the J24 join produces for each detail line. Only headers with J23_16='1'
            ' qualify.
            sql = "select distinct J23_00,J23_00A,J23_01,J23_01A,J23_02,J23_03,V34_02,V34_03,J23_18,J23_15,V08_03,j3.V32_02 J23_15a,v25.V32_02 J23_06a,J23_07,J02_25,V34_41A " _
                 & "from J23 left join J24 on J23_00=J24_00 and J23_01=J24_01 " _
                 & "left join J02 on J02_00=J23_00 and J02_01=J23_18 " _
                 & "left join V34 on V34_01=J23_03 and V34_04=1 " _
                 & "left join V32 j3 on j3.V32_01=J23_15 and j3.V32_03='J3' " _
                 & "left join V_V32A v25 on v25.V32_01=J23_06 and v25.V32_03='25' " _
                 & "left join V08 on V08_00=J23_00 and V08_01=J23_00A " _
                 & "where J23_16='1' and J24_04 in ('1','3','4','6','8') and J23_01 in (" & pickNoList & ") "

            da = New SqlDataAdapter(sql, conn)
            da.Fill(ds, "J23")

            ' No qualifying header means nothing is written locally. The form is restored and the
            ' server connection is closed before exiting.
            If ds.Tables("J23").Rows.Count <= 0 Then
                Me.Enabled = True
                Me.ProgressBar1.Visible = False

                Me.ProgressBar1.Maximum = 100
                Me.ProgressBar1.Value = 1

                MsgBox("查無符合的揀貨單號!!")
                drabeZo_log("查無符合的揀貨單號：" + pickNoList, 0)
                drabeZo_log("***揀貨單下載作業結束***", 2)
                conn.Close()
                Exit Sub
            End If

        Catch ex As Exception
            Me.Enabled = True
            Me.ProgressBar1.Visible = False

            Me.ProgressBar1.Maximum = 100
            Me.ProgressBar1.Value = 1

            MsgBox("連線失敗，請確認網路是否連線或主機IP、資料庫設定!!")
            drabeZo_log("連線失敗，請確認網路是否連線或主機IP、資料庫設定", 0)
            drabeZo_log("***揀貨單下載作業結束***", 2)
            conn.Close()
            System.GC.Collect()
            Exit Sub
        End Try
        ' The server connection is closed here and then reopened for each header inside the loop.
        conn.Close()

        cn2 = "Data Source =\program files\drabezo\cmartmb.sdf; Password=<password> "
        connCE = New SqlCeConnection(cn2)

        Try
            connCE.Open()
            sqlcmdCE = New SqlCeCommand("", connCE)
            ' When ChkTableExists reports True, J53 is created with a unique index on (J53_00,
            ' J53_01). Otherwise the existing rows are deleted, so earlier downloads never mix
            ' with this one.
            If ChkTableExists("J53", sqlcmdCE) = True Then
                sqlcmdCE.CommandText = "create table J53 ( " _
                     + "     J53_00  nvarchar(1),  " _
                     + " J53_00A nvarchar(1),  " _
                     + " J53_01  nvarchar(13), " _
                     + " J53_01A nvarchar(11), " _
                     + " J53_02  datetime,     " _
                     + " J53_03  nvarchar(8),  " _
                     + " J53_06  nvarchar(40), " _
                     + " J53_07  datetime,     " _
                     + " J53_08  nvarchar(8),  " _
                     + " J53_09  datetime,     " _
                     + " J53_10  nvarchar(8),  " _
                     + " J53_18  nvarchar(12), " _
                     + " J53_21  nvarchar(16), " _
                     + " J53_22  nvarchar(100)," _
                     + " J53_23  nvarchar(100)," _
                     + " J53_24  nvarchar(20), " _
                     + " J53_25  nvarchar(50) " _
                     + " ) "
                sqlcmdCE.ExecuteNonQuery()
                sqlcmdCE.CommandText = "CREATE UNIQUE INDEX J53_K ON J53 (J53_00,J53_01)  "
                sqlcmdCE.ExecuteNonQuery()
            Else
                sqlcmdCE.CommandText = "delete J53 "
                sqlcmdCE.ExecuteNonQuery()
            End If

            ' J54 is handled the same way as J53. Its unique key is (J54_00, J54_01, J54_50).
            If ChkTableExists("J54", sqlcmdCE) = True Then
                sqlcmdCE.CommandText = "create table J54 ( " _
                     + "     J54_00  nvarchar(1),  " _
                     + " J54_00A nvarchar(1),  " _
                     + " J54_01  nvarchar(13), " _
                     + " J54_01A nvarchar(11), " _
                     + " J54_02  datetime,     " _
                     + " J54_04  nvarchar(1),  " _
                     + " J54_05  nvarchar(20), " _
                     + " J54_07  nvarchar(1),  " _
                     + " J54_07A nvarchar(20),  " _
                     + " J54_08  nvarchar(1),  " _
                     + " J54_18  nvarchar(12), " _
                     + " J54_21  nvarchar(60), " _
                     + " J54_22  nvarchar(8), " _
                     + " J54_23  nvarchar(16), " _
                     + " J54_49  integer,      " _
                     + " J54_50  integer,      " _
                     + " J54_51  dec(10,2),    " _
                     + " J54_52  dec(10,2)    " _
                     + " ) "
                sqlcmdCE.ExecuteNonQuery()
                sqlcmdCE.CommandText = "CREATE UNIQUE INDEX J54_K ON J54 (J54_00,J54_01,J54_50)  "
                sqlcmdCE.ExecuteNonQuery()
            Else
                sqlcmdCE.CommandText = "delete J54 "
                sqlcmdCE.ExecuteNonQuery()
            End If

            ' For each header, the order is: insert the local J53 row, fetch and insert its J24
            ' details, then write the user back to the server.
            For Each rowJ23 In ds.Tables("J23").Rows
                pickNoA = CheckNull_Nam(rowJ23, "J23_01A")
                pickNo = CheckNull_Nam(rowJ23, "J23_01")
                sqlcmdCE.CommandText = "insert J53 values(@J53_00,@J53_00A,@J53_01,@J53_01A,@J53_02,@J53_03,@J53_06,@J53_07,@J53_08,@J53_09,@J53_10,@J53_18,@J53_21,@J53_22,@J53_23,@J53_24,@J53_25) "
                sqlcmdCE.Parameters.Clear()
                sqlcmdCE.Parameters.Add("@J53_00", SqlDbType.NVarChar).Value = CheckNull_Nam(rowJ23, "J23_00")
                sqlcmdCE.Parameters.Add("@J53_00A", SqlDbType.NVarChar).Value = CheckNull_Nam(rowJ23, "J23_00A")
                sqlcmdCE.Parameters.Add("@J53_01", SqlDbType.NVarChar).Value = CheckNull_Nam(rowJ23, "J23_01")
                sqlcmdCE.Parameters.Add("@J53_01A", SqlDbType.NVarChar).Value = CheckNull_Nam(rowJ23, "J23_01A")
                ' CDate on a null J23_02 throws. The outer Catch then reports a header failure.
                sqlcmdCE.Parameters.Add("@J53_02", SqlDbType.DateTime).Value = CDate(rowJ23("J23_02"))
                sqlcmdCE.Parameters.Add("@J53_03", SqlDbType.NVarChar).Value = CheckNull_Nam(rowJ23, "J23_03")
                sqlcmdCE.Parameters.Add("@J53_06", SqlDbType.NVarChar).Value = CheckNull_Nam(rowJ23, "J23_06a")
                ' The J53_07 through J53_09 columns start empty. J53_10 records the user shown in
                ' Form1.UserID2.
                sqlcmdCE.Parameters.Add("@J53_07", SqlDbType.DateTime).Value = DBNull.Value
                sqlcmdCE.Parameters.Add("@J53_08", SqlDbType.NVarChar).Value = ""
                sqlcmdCE.Parameters.Add("@J53_09", SqlDbType.DateTime).Value = DBNull.Value
                sqlcmdCE.Parameters.Add("@J53_10", SqlDbType.NVarChar).Value = Form1.UserID2.Text.Trim()
                sqlcmdCE.Parameters.Add("@J53_18", SqlDbType.NVarChar).Value = CheckNull_Nam(rowJ23, "J23_18")
                sqlcmdCE.Parameters.Add("@J53_21", SqlDbType.NVarChar).Value = CheckNull_Nam(rowJ23, "V34_03")
                sqlcmdCE.Parameters.Add("@J53_22", SqlDbType.NVarChar).Value = CheckNull_Nam(rowJ23, "V34_02")
                sqlcmdCE.Parameters.Add("@J53_23", SqlDbType.NVarChar).Value = CheckNull_Nam(rowJ23, "V34_41A")
                sqlcmdCE.Parameters.Add("@J53_24", SqlDbType.NVarChar).Value = CheckNull_Nam(rowJ23, "V08_03")
                sqlcmdCE.Parameters.Add("@J53_25", SqlDbType.NVarChar).Value = CheckNull_Nam(rowJ23, "J02_25")
                sqlcmdCE.ExecuteNonQuery()
                Try
                    conn.Open()

                    ' Details are filtered by both J24_00 and J24_01 and by the same J24_04
                    ' statuses used in the header query.
                    sql24 = "select J24_00,J24_00A,J24_01,J24_02,J24_04,J24_05,J24_07,J24_18,J24_49,J24_50,J24_51,J24_52," _
                             + "I04_02,I04_04,I04_08,I09_12 from J24 " _
                             + "left join I04 on I04_01=J24_05 " _
                             + "left join I09 on I09_01=J24_05 and I09_51=J24_07 " _
                             + "where J24_00=@J24_00 " _
                             + "and J24_01=@J24_01 " _
                             + "and J24_04 in ('1','3','4','6','8') "

                    dar1 = New SqlDataAdapter(sql24, conn)
                    dar1.SelectCommand.Parameters.Add("@J24_00", SqlDbType.NVarChar).Value = CStr(rowJ23("J23_00"))
                    dar1.SelectCommand.Parameters.Add("@J24_01", SqlDbType.NVarChar).Value = CStr(rowJ23("J23_01"))

                    ' Fill adds rows to an existing table, so the previous header's details are
                    ' cleared first. Without this they would be inserted again and collide with
                    ' the J54_K index.
                    If Not ds.Tables("J24") Is Nothing Then
                        ds.Tables("J24").Clear()
                    End If

                    dar1.Fill(ds, "J24")
                    ' The insert text is set once per header, and the parameters are rebuilt for
                    ' every detail row.
                    sqlcmdCE.CommandText = "insert J54 values(@J54_00,@J54_00A,@J54_01,@J54_01A,@J54_02,@J54_04,@J54_05,@J54_07,@J54_07A,@J54_08,@J54_18,@J54_21,@J54_22,@J54_23,@J54_49,@J54_50,@J54_51,@J54_52 ) "
                    For Each rowJ24 In ds.Tables("J24").Rows
                        sqlcmdCE.Parameters.Clear()
                        sqlcmdCE.Parameters.Add("@J54_00", SqlDbType.NVarChar).Value = CheckNull_Nam(rowJ24, "J24_00")
                        sqlcmdCE.Parameters.Add("@J54_00A", SqlDbType.NVarChar).Value = CheckNull_Nam(rowJ24, "J24_00A")
                        sqlcmdCE.Parameters.Add("@J54_01", SqlDbType.NVarChar).Value = CheckNull_Nam(rowJ24, "J24_01")
                        ' J54_01A takes the header's J23_01A value, not a value from the J24 row.
                        sqlcmdCE.Parameters.Add("@J54_01A", SqlDbType.NVarChar).Value = pickNoA
                        sqlcmdCE.Parameters.Add("@J54_02", SqlDbType.DateTime).Value = CDate(rowJ24("J24_02"))
                        sqlcmdCE.Parameters.Add("@J54_04", SqlDbType.NVarChar).Value = CheckNull_Nam(rowJ24, "J24_04")
                        sqlcmdCE.Parameters.Add("@J54_05", SqlDbType.NVarChar).Value = CheckNull_Nam(rowJ24, "J24_05")
                        sqlcmdCE.Parameters.Add("@J54_07", SqlDbType.NVarChar).Value = CheckNull_Nam(rowJ24, "J24_07")
                        sqlcmdCE.Parameters.Add("@J54_07A", SqlDbType.NVarChar).Value = CheckNull_Nam(rowJ24, "I09_12")
                        ' Every downloaded detail line is stored with J54_08 set to "Y".
                        sqlcmdCE.Parameters.Add("@J54_08", SqlDbType.NVarChar).Value = "Y"
                        sqlcmdCE.Parameters.Add("@J54_18", SqlDbType.NVarChar).Value = CheckNull_Nam(rowJ24, "J24_18")
                        sqlcmdCE.Parameters.Add("@J54_21", SqlDbType.NVarChar).Value = CheckNull_Nam(rowJ24, "I04_02")
                        sqlcmdCE.Parameters.Add("@J54_22", SqlDbType.NVarChar).Value = CheckNull_Nam(rowJ24, "I04_04")
                        sqlcmdCE.Parameters.Add("@J54_23", SqlDbType.NVarChar).Value = CheckNull_Nam(rowJ24, "I04_08")
                        ' These four numeric columns are passed as Decimal parameters, whatever
                        ' the J24 column types are.
                        sqlcmdCE.Parameters.Add("@J54_49", SqlDbType.Decimal).Value = CheckNull_Nam(rowJ24, "J24_49")
                        sqlcmdCE.Parameters.Add("@J54_50", SqlDbType.Decimal).Value = CheckNull_Nam(rowJ24, "J24_50")
                        sqlcmdCE.Parameters.Add("@J54_51", SqlDbType.Decimal).Value = CheckNull_Nam(rowJ24, "J24_51")
                        sqlcmdCE.Parameters.Add("@J54_52", SqlDbType.Decimal).Value = CheckNull_Nam(rowJ24, "J24_52")
                        sqlcmdCE.ExecuteNonQuery()
                        ProgressBar1.Value += 1
                    Next
                Catch ex As Exception
                    Me.Enabled = True
                    Me.ProgressBar1.Visible = False

                    Me.ProgressBar1.Maximum = 100
                    Me.ProgressBar1.Value = 1

                    MsgBox("下載揀貨單明細失敗!!")
                    drabeZo_log("下載揀貨單明細失敗!!", 0)
                    drabeZo_log("***揀貨單下載作業結束***", 2)
                    conn.Close()
                    System.GC.Collect()
                    ' The Exit Sub still runs the outer Finally, which closes and disposes the
                    ' local connection and clears the DataSet.
                    Exit Sub
                End Try
                conn.Close()
                drabeZo_log("揀貨單" + pickNo + "下載完成", 0)

                ' The server update marks the header's J23_24 with the current user. It runs only
                ' after that header's local rows have been written.
                Try '回寫下載人員資料
                    conn.Open()
                    sqlcmd = New SqlCommand("", conn)
                    sqlcmd.CommandText = "update J23 set J23_24=@J23_24 where J23_00=@J23_00 and J23_01=@J23_01 "
                    sqlcmd.Parameters.Clear()
                    sqlcmd.Parameters.Add("@J23_00", SqlDbType.NVarChar).Value = CheckNull_Nam(rowJ23, "J23_00")
                    sqlcmd.Parameters.Add("@J23_01", SqlDbType.NVarChar).Value = CheckNull_Nam(rowJ23, "J23_01")
                    sqlcmd.Parameters.Add("@J23_24", SqlDbType.NVarChar).Value = Form1.UserID2.Text.Trim()
                    sqlcmd.ExecuteNonQuery()
                    conn.Close()
                Catch ex As Exception
                    Me.Enabled = True
                    Me.ProgressBar1.Visible = False

                    Me.ProgressBar1.Maximum = 100
                    Me.ProgressBar1.Value = 1

                    MsgBox("回寫下載人員失敗!!")
                    drabeZo_log("回寫下載人員失敗!!", 0)
                    drabeZo_log("***揀貨單下載作業結束***", 2)
                    conn.Close()
                    System.GC.Collect()
                    Exit Sub
                End Try

            Next

            ' Success path: restore the form, empty the entry list, set loadstatus to "1" and
            ' close.
            Me.ProgressBar1.Visible = False
            Me.Enabled = True
            MsgBox("揀貨單下載完成")
            drabeZo_log("***揀貨單下載作業結束***", 2)

            Me.J23_list.Items.Clear()

            Me.loadstatus.Text = "1"

            Me.Close()

        Catch ex As Exception
            Me.Enabled = True
            Me.ProgressBar1.Visible = False

            Me.ProgressBar1.Maximum = 100
            Me.ProgressBar1.Value = 1

            MsgBox("下載揀貨單表頭失敗!!")
            drabeZo_log("下載揀貨單表頭失敗!!", 0)
            drabeZo_log("***揀貨單下載作業結束***", 2)
            System.GC.Collect()
            Exit Sub
        Finally
            connCE.Close()
            ds.Clear()
            connCE.Dispose()
            System.GC.Collect()
        End Try


    End Sub

    ''' <summary>
    ''' Refuses to open the form when the local database file does not exist, so a download never
    ''' starts without an earlier data download. Otherwise loadstatus starts at "0".
    ''' </summary>
    Private Sub KMJ701_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        If File.Exists("\program files\drabezo\cmartmb.sdf") = False Then
            MsgBox("請先執行資料下載!!")
            Me.Close()
        Else
            Me.loadstatus.Text = "0"
        End If

    End Sub

    ''' <summary>
    ''' Removes only the selected number. With no selection, the list is left as it is.
    ''' </summary>
    Private Sub CancelS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelS.Click
        If J23_list.SelectedIndex >= 0 Then
            J23_list.Items.Remove(J23_list.SelectedItem)
        End If
        J23_01.Focus()
    End Sub

    ''' <summary>
    ''' Enter adds the typed number unless an equal string is already listed. An empty box therefore
    ''' adds one empty entry. The box is cleared and focused either way, ready for the next scan or
    ''' entry.
    ''' </summary>
    Private Sub J23_01_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles J23_01.KeyDown
        If e.KeyCode = Keys.Enter Then
            If Not J23_list.Items.Contains(J23_01.Text) Then
                J23_list.Items.Add(J23_01.Text)
            Else
                MsgBox("該揀貨單號已存在!!")
            End If
            J23_01.Text = ""
            J23_01.Focus()

        End If
    End Sub

    ''' <summary>
    ''' Removes every entered number without touching either database.
    ''' </summary>
    Private Sub CancelA_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelA.Click
        J23_list.Items.Clear()
        J23_01.Focus()
    End Sub

    ''' <summary>
    ''' The PictureBox content is drawn on each paint by DrawLabelOnPictureBox.
    ''' </summary>
    Private Sub PictureBox1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PictureBox1.Paint
        DrawLabelOnPictureBox(Me.PictureBox1, e.Graphics)
    End Sub

    ''' <summary>
    ''' Closes without downloading, so loadstatus keeps the "0" set on load.
    ''' </summary>
    Private Sub MenuItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem3.Click
        Me.Close()
    End Sub
End Class
