Imports System.IO
Imports System.Data.SqlClient
Imports System.Data.SqlServerCe

Module DataModule
    Private Const CEConnString As String = "Data Source =\program files\drabezo\cmartmb.sdf; Password=<password> "

    ''' <summary>
    ''' The first column of the first row on the local database; "" for no row or NULL.
    ''' </summary>
    Public Function String_ReturnCe(ByVal sql As String) As String
        Dim cn As New SqlCeConnection(CEConnString)
        Try
            cn.Open()
            Dim result As Object = New SqlCeCommand(sql, cn).ExecuteScalar()
            If result Is Nothing OrElse result Is DBNull.Value Then Return ""
            Return result.ToString
        Finally
            cn.Close()
        End Try
    End Function

    ''' <summary>
    ''' The same on the ERP server named by J50_01 and J50_02.
    ''' </summary>
    Public Function String_Return(ByVal sql As String) As String
        Dim cn As New SqlConnection("Data Source=" & String_ReturnCe("select J50_01 from J50 where 1=1 ") & ";Initial Catalog=" & String_ReturnCe("select J50_02 from J50 where 1=1 ") & ";Persist Security Info=True;" & ConfigurationManager.AppSettings("ServerLogin"))
        Try
            cn.Open()
            Dim result As Object = New SqlCommand(sql, cn).ExecuteScalar()
            If result Is Nothing OrElse result Is DBNull.Value Then Return ""
            Return result.ToString
        Finally
            cn.Close()
        End Try
    End Function

    ''' <summary>
    ''' Runs a statement on the local database with @key1, @key2 and @key3 bound to the values.
    ''' </summary>
    Public Sub DataChang(ByVal sql As String, ByVal key1 As Object, ByVal key2 As Object, ByVal key3 As Object)
        Dim cn As New SqlCeConnection(CEConnString)
        Try
            cn.Open()
            Dim cmd As New SqlCeCommand(sql, cn)
            cmd.Parameters.AddWithValue("@key1", key1)
            cmd.Parameters.AddWithValue("@key2", key2)
            cmd.Parameters.AddWithValue("@key3", key3)
            cmd.ExecuteNonQuery()
        Finally
            cn.Close()
        End Try
    End Sub

    ''' <summary>
    ''' True when the table is missing from the local database, False when it exists.
    ''' </summary>
    Public Function ChkTableExists(ByVal tableName As String, ByVal cmd As SqlCeCommand) As Boolean
        cmd.CommandText = "select count(*) from INFORMATION_SCHEMA.TABLES where TABLE_NAME=@TABLE_NAME "
        cmd.Parameters.Clear()
        cmd.Parameters.AddWithValue("@TABLE_NAME", tableName)
        Dim missing As Boolean = CInt(cmd.ExecuteScalar()) = 0
        cmd.Parameters.Clear()
        Return missing
    End Function

    Public Function CheckNull_Nam(ByVal row As DataRow, ByVal column As String) As String
        If row(column) Is DBNull.Value Then Return ""
        Return row(column).ToString
    End Function

    ''' <summary>
    ''' Appends a time-stamped line to the log while debug mode (J50_06) is "Y". kind 1 opens a
    ''' job, 2 closes it and 0 is a step within it.
    ''' </summary>
    Public Sub drabeZo_log(ByVal text As String, ByVal kind As Integer)
        Try
            If String_ReturnCe("select J50_06 from J50 where 1=1 ") <> "Y" Then Exit Sub
            Dim line As String = Now.ToString("yyyy/MM/dd HH:mm:ss") & IIf(kind = 0, "   ", " ").ToString & text & vbCrLf
            If kind = 1 Then line = vbCrLf & line
            File.AppendAllText("\Program Files\drabeZo\cmartlog.txt", line, System.Text.Encoding.Unicode)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The picture box fills the screen behind its controls, so the text of each visible label on
    ''' its parent is drawn onto it at the label's place.
    ''' </summary>
    Public Sub DrawLabelOnPictureBox(ByVal pic As PictureBox, ByVal g As Graphics)
        Try
            For Each ctl As Control In pic.Parent.Controls
                If TypeOf ctl Is Label AndAlso ctl.Visible Then
                    Dim lbl As Label = CType(ctl, Label)
                    Dim format As New StringFormat
                    If (lbl.TextAlign And (ContentAlignment.TopCenter Or ContentAlignment.MiddleCenter Or ContentAlignment.BottomCenter)) <> 0 Then
                        format.Alignment = StringAlignment.Center
                    ElseIf (lbl.TextAlign And (ContentAlignment.TopRight Or ContentAlignment.MiddleRight Or ContentAlignment.BottomRight)) <> 0 Then
                        format.Alignment = StringAlignment.Far
                    End If
                    Using brush As New SolidBrush(lbl.ForeColor)
                        g.DrawString(lbl.Text, lbl.Font, brush, New RectangleF(lbl.Left - pic.Left, lbl.Top - pic.Top, lbl.Width, lbl.Height), format)
                    End Using
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Makes the local database file and the settings table J50 with its one row when absent.
    ''' </summary>
    Public Sub CreateJ50()
        If Not File.Exists("\program files\drabezo\cmartmb.sdf") Then
            Dim engine As New SqlCeEngine(CEConnString)
            engine.CreateDatabase()
            engine.Dispose()
        End If
        Dim cn As New SqlCeConnection(CEConnString)
        Try
            cn.Open()
            Dim cmd As New SqlCeCommand("", cn)
            If ChkTableExists("J50", cmd) Then
                cmd.CommandText = "create table J50 (J50_00 nvarchar(1), J50_01 nvarchar(50), J50_02 nvarchar(50), J50_03 datetime, J50_04 nvarchar(1), J50_05 nvarchar(20), J50_06 nvarchar(1)) "
                cmd.ExecuteNonQuery()
                cmd.CommandText = "insert J50 values('1','','',getdate(),'N','','N') "
                cmd.ExecuteNonQuery()
            End If
        Finally
            cn.Close()
        End Try
    End Sub

    Public Sub ShowCEErrors(ByVal ex As SqlCeException)
        MsgBox(ex.Message)
    End Sub
End Module
