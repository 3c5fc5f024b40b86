Imports System.Reflection
Imports System.Threading
Imports Mono.Data.Sqlite

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs the program's forms on one UI thread and answers what waits for a person: each message box
''' and request dialog is recorded in Shown and answered (request from Answers, True = 確定); any
''' other modal form is recorded by name and handed to OnDialog, or closed.
''' </summary>
Public Module Ui
    Public ReadOnly Shown As New List(Of String)
    Public ReadOnly Answers As New Queue(Of Boolean)
    Public OnDialog As Action(Of Form)
    Private ReadOnly handled As New HashSet(Of Form)
    Private invoker As Control
    Private ReadOnly watcher As Threading.Timer

    Sub New()
        ' The UI thread must not touch this module's fields before its initializer ends.
        Dim ready As New ManualResetEvent(False)
        Dim uiControl As Control = Nothing
        Dim thread As New Thread(Sub()
                                     uiControl = New Control
                                     Dim handle As IntPtr = uiControl.Handle
                                     ready.Set()
                                     Application.Run()
                                 End Sub)
        thread.IsBackground = True
        thread.SetApartmentState(ApartmentState.STA)
        thread.Start()
        ready.WaitOne()
        invoker = uiControl
        watcher = New Threading.Timer(AddressOf Watch, Nothing, 50, 50)
    End Sub

    Public Sub Reset()
        SyncLock Shown
            Shown.Clear()
        End SyncLock
        Answers.Clear()
        OnDialog = Nothing
    End Sub

    ''' <summary>Runs the action on the UI thread and rethrows what it throws.</summary>
    Public Sub Run(ByVal action As Action)
        Dim failure As Exception = Nothing
        invoker.Invoke(New MethodInvoker(Sub()
                                              Try
                                                  action()
                                              Catch ex As Exception
                                                  failure = ex
                                              End Try
                                          End Sub))
        If failure IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(failure).Throw()
    End Sub

    Public Sub WaitFor(ByVal condition As Func(Of Boolean), Optional ByVal what As String = "")
        Dim limit As Date = Now.AddSeconds(15)
        While Not condition()
            If Now > limit Then Assert.True(False, "timed out waiting for " & what & "; shown: " & String.Join(" | ", Texts()))
            Thread.Sleep(50)
        End While
    End Sub

    Public Function Texts() As String()
        SyncLock Shown
            Return Shown.ToArray()
        End SyncLock
    End Function

    ''' <summary>A key pressed on the control, through its KeyDown event.</summary>
    Public Sub Press(ByVal ctl As Control, ByVal key As Keys)
        GetType(Control).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(ctl, New Object() {New KeyEventArgs(key)})
    End Sub

    ''' <summary>A tap on the control, through its Click event.</summary>
    Public Sub Tap(ByVal ctl As Control)
        GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(ctl, New Object() {EventArgs.Empty})
    End Sub

    Private Sub Watch(ByVal state As Object)
        Dim forms As Form()
        Try
            forms = Application.OpenForms.Cast(Of Form).ToArray()
        Catch ex As Exception
            Return
        End Try
        For Each f As Form In forms
            If Not f.Modal OrElse Not f.Visible OrElse Not f.IsHandleCreated Then Continue For
            ' A form is taken once its Load has run and it is on screen (Mono's shown_raised).
            If f.GetType.Name <> "MessageBoxForm" AndAlso Not CBool(GetType(Form).GetField("shown_raised", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)) Then Continue For
            SyncLock handled
                If Not handled.Add(f) Then Continue For
            End SyncLock
            f.BeginInvoke(New MethodInvoker(Sub() Answer(f)))
        Next
    End Sub

    Private Sub Answer(ByVal f As Form)
        If f.GetType.Name = "MessageBoxForm" Then
            Record(CStr(f.GetType.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)))
            CType(f.GetType.GetField("buttons", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f), Button())(0).PerformClick()
        ElseIf TypeOf f Is request Then
            Dim r As request = CType(f, request)
            Record(r.Msg2.Text & r.Msg.Text)
            If Answers.Count > 0 AndAlso Answers.Dequeue() Then r.Button2.PerformClick() Else r.Button1.PerformClick()
        Else
            Record(f.GetType.Name)
            If OnDialog Is Nothing Then f.Close() Else OnDialog(f)
        End If
    End Sub

    Private Sub Record(ByVal text As String)
        SyncLock Shown
            Shown.Add(text)
        End SyncLock
    End Sub
End Module

''' <summary>
''' The handheld's folder and local database, reached through the program's own DataModule.
''' </summary>
Public Module Device
    Public Const Folder As String = "/Program Files/drabeZo/"

    ''' <summary>A device as new: no database file, no log, no answers queued.</summary>
    Public Sub Fresh()
        File.Delete(Folder & "cmartmb.sdf")
        File.Delete(Folder & "cmartlog.txt")
        Ui.Reset()
        Ui.Run(Sub()
                   Global.drabeZo.My.MyProject.Forms.Form1.UserID.Text = "Amy"
                   Global.drabeZo.My.MyProject.Forms.Form1.UserID2.Text = "U0001"
               End Sub)
    End Sub

    ''' <summary>KMJ700's settings, written as its 存檔 writes them.</summary>
    Public Sub Settings(ByVal host As String, ByVal catalog As String, Optional ByVal autoDelete As String = "N", Optional ByVal debug As String = "N", Optional ByVal mac As String = "")
        DataModule.CreateJ50()
        DataModule.DataChang("update J50 set J50_01=@key1,J50_02=@key2,J50_04=@key3,J50_05='" & mac & "',J50_06='" & debug & "' where J50_00='1' ", host, catalog, autoDelete)
    End Sub

    ''' <summary>KMJ701 run as a worker does: key each number, then 開始下載.</summary>
    Public Sub Download(ByVal ParamArray numbers() As String)
        Ui.Run(Sub()
                   Dim form As New KMJ701
                   form.Show()
                   For Each number As String In numbers
                       form.J23_01.Text = number
                       Ui.Press(form.J23_01, Keys.Enter)
                   Next
                   form.MenuItem2.PerformClick()
                   If Not form.IsDisposed Then form.Close()
               End Sub)
    End Sub

    ''' <summary>The counts (J54_52) of the lines that match, in J54_50 order, joined by commas.</summary>
    Public Function Counted(ByVal where As String) As String
        Return Local("select group_concat(J54_52, ',') from (select J54_52 from J54 where " & where & " order by J54_50)")
    End Function

    Public Function Local(ByVal sql As String) As String
        Return DataModule.String_ReturnCe(sql)
    End Function
End Module

''' <summary>
''' The stand-in ERP server, started once in this process on a port of its own, with a new
''' catalog for each test.
''' </summary>
Public Module Erp
    Public Const Host As String = "127.0.0.1,14333"
    Private ReadOnly server As TdsServer.Server = TdsServer.Server.Start(14333, Path.Combine(Path.GetTempPath(), "drabezo-erp-tests-" & Process.GetCurrentProcess().Id))

    Public Function NewCatalog() As String
        Dim catalog As String = "erp" & Guid.NewGuid().ToString("N").Substring(0, 8)
        server.CatalogPath(catalog)
        Return catalog
    End Function

    Public Sub Exec(ByVal catalog As String, ByVal sql As String)
        Using cn As New SqliteConnection("Data Source=" & server.CatalogPath(catalog))
            cn.Open()
            Using cmd As New SqliteCommand(sql, cn)
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Two pick lists waiting (J23_16 '1'): P202612160101 with lines of status 1, 3, 4 and one of
    ''' status 2 that is not downloaded, and P202612160201 with lines of status 6 and 8; I002 has a
    ''' safety count (I04_69) of 6.
    ''' </summary>
    Public Function Seeded() As String
        Dim catalog As String = NewCatalog()
        Exec(catalog, "insert into J23 (J23_00,J23_00A,J23_01,J23_01A,J23_02,J23_03,J23_06,J23_07,J23_15,J23_16,J23_18,J23_51) values " &
             "('1','A','P202612160101','P2026121601','2026-12-16 08:00:00','C001','25A','','J3A','1','S01',0)," &
             "('1','A','P202612160201','P2026121602','2026-12-16 09:00:00','C002','25A','','J3A','1','S01',3);" &
             "insert into J24 (J24_00,J24_00A,J24_01,J24_02,J24_04,J24_05,J24_07,J24_18,J24_49,J24_50,J24_51,J24_52) values " &
             "('1','A','P202612160101','2026-12-16 08:00:00','1','I001','1','S01',1,1,5,0)," &
             "('1','A','P202612160101','2026-12-16 08:00:00','3','I001','1','S01',2,2,3,0)," &
             "('1','A','P202612160101','2026-12-16 08:00:00','4','I002','1','S01',3,3,8,0)," &
             "('1','A','P202612160101','2026-12-16 08:00:00','2','I003','1','S01',4,4,9,0)," &
             "('1','A','P202612160201','2026-12-16 09:00:00','6','I001','1','S01',1,1,4,0)," &
             "('1','A','P202612160201','2026-12-16 09:00:00','8','I002','1','S01',2,2,1,0);" &
             "insert into I04 values ('I001','蘋果汁','AJ','4710001',0),('I002','柳橙汁','OJ','4710002',6),('I003','葡萄汁','GJ','4710003',0);" &
             "insert into I09 values ('1','I001','箱','1',12),('1','I002','瓶','1',1.5),('1','I003','瓶','1',1);" &
             "insert into V34 values ('C001','台北市中山路1號','大華超市',1,'02-2345-6789'),('C002','新竹市光復路2號','小明商店',1,'03-5678-1234');" &
             "insert into V32 values ('J3A','北區','J3'),('25A','一般','25');" &
             "insert into V08 values ('1','A','主倉');" &
             "insert into J02 values ('1','S01','中壢門市');")
        Return catalog
    End Function

    Public Function Scalar(ByVal catalog As String, ByVal sql As String) As String
        Using cn As New SqliteConnection("Data Source=" & server.CatalogPath(catalog))
            cn.Open()
            Using cmd As New SqliteCommand(sql, cn)
                Return Convert.ToString(cmd.ExecuteScalar())
            End Using
        End Using
    End Function
End Module
