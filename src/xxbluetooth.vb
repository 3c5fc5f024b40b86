' Turns the device's Bluetooth radio on or off and sends or receives one text message over an
' RFCOMM link. The button labels follow the radio state reported by a system-state watcher. A send
' runs Button2_Click → SendData → BeginConnect → ConnectCallback → DoneConnect, and each callback
' is marshalled to the UI thread before it touches controls. The server path runs StartServer →
' accept callback → ServerDoneAccept and then a pool-thread reader. When the peer closes, the
' reader calls StartServer again on the UI thread, so the server keeps re-listening. Both paths
' use the same service GUID and big5 text encoding.
Imports InTheHand.Net
Imports InTheHand.Net.Sockets
Imports InTheHand.Net.Bluetooth

Public Class xxbluetooth

    ''' <summary>
    ''' Fills the target address box with a default, so a send works without typing.
    ''' </summary>
    Sub xxbluetooth_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        address.Text = "00:16:09:96:51:4A"

    End Sub

    ''' <summary>
    ''' bsp_Changed shows the radio as on only when NewValue is RadioMode.Connectable; any other
    ''' value is shown as off.
    ''' </summary>
    Friend WithEvents bsp As New Microsoft.WindowsMobile.Status.SystemState( _
   CType(146, Microsoft.WindowsMobile.Status.SystemProperty))

    ''' <summary>
    ''' These values are passed as-is to BthSetMode and compared against the system-state value in
    ''' bsp_Changed.
    ''' </summary>
    Public Enum RadioMode As Integer
        PowerOff = 0
        Connectable = 1
        Discoverable = 2
    End Enum

    ''' <summary>
    ''' P/Invoke declaration, so the body stays empty and the call goes straight into BthUtil.dll.
    ''' </summary>
    <Runtime.InteropServices.DllImport("BthUtil.dll", SetLastError:=True)> _
  Public Shared Function BthSetMode(ByVal dwMode As RadioMode) As Integer
    End Function

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' The button text acts as the current radio state, since bsp_Changed rewrites it whenever
        ' the radio mode changes.
        If Button1.Text = "關" Then
            BthSetMode(RadioMode.PowerOff)
        Else
            BthSetMode(RadioMode.Connectable)
        End If

    End Sub

    Private Sub bsp_Changed(ByVal sender As Object, ByVal args As Microsoft.WindowsMobile.Status.ChangeEventArgs) Handles bsp.Changed
        If args.NewValue = RadioMode.Connectable Then
            Button1.Text = "關"
        Else
            Button1.Text = "開"
        End If

    End Sub

    ''' <summary>
    ''' State for the client send path, which replaces it on each send. m_connecting is True from
    ''' BeginConnect until EndConnect succeeds.
    ''' </summary>
    Dim m_cli As BluetoothClient
    Dim m_strm As Net.Sockets.NetworkStream
    Dim m_wtr As IO.StreamWriter
    Dim m_encoding As System.Text.Encoding
    Dim m_connecting As Boolean
    Dim m_disconnecting As Boolean

    ''' <summary>
    ''' Both client and server call this, so they agree on the service. A parse failure yields
    ''' Guid.Empty, which each caller rejects with a beep and a message.
    ''' </summary>
    Public Function GetServerSelectedService() As Guid
        Dim str As String = "{00001101-0000-1000-8000-00805F9B34FB}"
        Try
            Return New Guid(str)
        Catch ex As OverflowException
        Catch ex As FormatException
        End Try
        Return Guid.Empty
    End Function

    Private Sub SendData()

        info.Items.Clear()

        ' Setup everything and start the Connect.

        Dim serviceGuid As Guid = GetServerSelectedService()
        If serviceGuid.Equals(Guid.Empty) Then
            Beep()
            MsgBox("Invalid Service UUID.")
            Return
        End If

        ' The link of an earlier send is closed before a new one is made.
        If Not m_cli Is Nothing Then
            m_cli.Close()
        End If
        ' A fresh client per send means each send opens its own connection.
        m_cli = New BluetoothClient

        ' Authentication and encryption are requested, and SetPin supplies the PIN used if pairing
        ' is needed.
        m_cli.Authenticate = True
        m_cli.Encrypt = True
        m_cli.SetPin("1234")

        Try
            ' GetEncoding throws ArgumentException for an unknown name. The server uses the same
            ' encoding, so the bytes decode to the same text.
            m_encoding = System.Text.Encoding.GetEncoding("big5")
        Catch ex As ArgumentException
            MsgBox("Unknown Encoding.")
            Return
        End Try

        info.Items.Add("Send Start!!")

        Dim bh As BluetoothAddress

        Try
            ' Malformed address text makes Parse throw, and the catches below show it.
            bh = BluetoothAddress.Parse(address.Text.Trim)
            Dim ac As AsyncCallback = New AsyncCallback(AddressOf ConnectCallback)
            m_connecting = True
            m_cli.BeginConnect(bh, serviceGuid, ac, Nothing)

        Catch ex As Net.Sockets.SocketException
            MsgBox(ex.Message.Trim)
            Return

        Catch ex As Exception
            MsgBox(ex.Message.Trim)
            Return

        End Try


    End Sub

    Public Sub ConnectCallback(ByVal ar As IAsyncResult)
        ' BeginConnect may call back on a worker thread. Invoke re-runs the work on the UI thread
        ' and passes ar through the object array, because the invokee updates controls.
        If labelState.InvokeRequired Then
            labelState.Invoke(New AsyncCallback( _
                            AddressOf ConnectCallback__Invokee), _
                        New Object() {ar})
        Else
            ConnectCallback__Invokee(ar)
        End If
    End Sub

    Private Sub ConnectCallback__Invokee(ByVal ar As IAsyncResult)
        Try
            ' EndConnect rethrows a failed connect. Null and disposed-object errors are reported
            ' as a cancel, and in every failure case DoneConnect is skipped.
            m_cli.EndConnect(ar)
            m_connecting = False
        Catch ex As NullReferenceException
            MsgBox("Connect cancelled.")
            Return
        Catch ex As ObjectDisposedException
            MsgBox("Connect cancelled.")
            Return
        Catch ex As Net.Sockets.SocketException
            MsgBox(ex.Message.Trim)
            Return
        End Try
        DoneConnect()
    End Sub

    Private Sub DoneConnect()
        info.Items.Add("Connect Successful!!")
        If labelState.InvokeRequired Then
            labelState.Invoke(New EventHandler( _
                              AddressOf DoneConnect__Invokee))
        Else
            DoneConnect__Invokee(Me, New EventArgs)
        End If
    End Sub

    Private Sub DoneConnect__Invokee(ByVal sender As Object, ByVal e As EventArgs)
        ' The writer wraps the connected stream with the chosen encoding; the link stays open
        ' after the write.
        m_strm = m_cli.GetStream
        m_wtr = New IO.StreamWriter(m_strm, m_encoding)
        If (m_wtr Is Nothing OrElse m_wtr.BaseStream Is Nothing) Then
        ElseIf m_wtr.BaseStream.CanWrite Then
            info.Items.Add("Data Sending...")
            ' Example: a box holding "  hi " sends "hi" followed by a carriage return, encoded as
            ' big5.
            Dim s As String = sendStr.Text.Trim & vbCr
            Try
                m_wtr.Write(s)
                m_wtr.Flush()
            Catch ex As IO.IOException
                MsgBox(ex.Message.Trim)
            End Try
        End If
        info.Items.Add("Data Sended")
        MsgBox("Send end!")
    End Sub

    ''' <summary>
    ''' Sizes the buffer from stream.Length and rewinds afterwards, so it needs a seekable stream
    ''' positioned at the start.
    ''' </summary>
    Public Function StreamToBytes(ByVal stream As IO.Stream) As Byte()
        Dim bts(stream.Length - 1) As Byte
        stream.Read(bts, 0, bts.Length)
        stream.Seek(0, IO.SeekOrigin.Begin)
        Return bts
    End Function


    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click

        SendData()

    End Sub

    ''' <summary>
    ''' State for the listening side, which StartServer rebuilds on each restart.
    ''' </summary>
    Private m_serverListener As BluetoothListener
    Private m_serverCli As BluetoothClient
    Private m_serverStrm As Net.Sockets.NetworkStream
    Private m_serverWtr As IO.StreamWriter
    Private m_serverEncoding As System.Text.Encoding
    Private m_serverAccepting As Boolean
    Private m_serverDisconnecting As Boolean

    Private Sub ButtonServerListen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonServerListen.Click
        StartServer()
    End Sub

    Private Sub StartServer()
        ' Releases any earlier listener and client first, and leaves m_serverAccepting unchanged
        ' so the next check can see a pending accept.
        StopBluetoothServer()
        m_serverCli = New BluetoothClient

        info.Items.Clear()

        Dim serviceGuid As Guid = GetServerSelectedService()
        If serviceGuid.Equals(Guid.Empty) Then
            Beep()
            MsgBox("Invalid Service UUID.")
            Return
        End If

        ' Accept errors are rethrown unless an accept was still pending on the listener just
        ' stopped: that one comes back later with an error, as a deliberate shutdown.
        m_serverDisconnecting = m_serverAccepting

        ' Setup everything and start the Service.
        labelState.Text = "Listening..."

        m_serverListener = New BluetoothListener(serviceGuid)
        m_serverListener.Authenticate = True
        m_serverListener.Encrypt = True

        Try
            m_serverEncoding = System.Text.Encoding.GetEncoding("big5")
        Catch ex As ArgumentException
            MsgBox("Unknown Encoding.")
            Return
        End Try

        ' The listener must be started before BeginAcceptBluetoothClient, or the accept cannot be
        ' issued.
        m_serverListener.Start()
        info.Items.Add("Service started!")

        Dim ac As New AsyncCallback(AddressOf ServerAcceptCallback)
        m_serverAccepting = True
        m_serverListener.BeginAcceptBluetoothClient(ac, Nothing)

    End Sub


    ''' <summary>
    ''' EventHandler has no slot for the IAsyncResult, so it travels through this field. Only one
    ''' accept is outstanding at a time, so a single field is enough.
    ''' </summary>
    Private m_ServerAcceptCallback_ar As IAsyncResult

    Public Sub ServerAcceptCallback(ByVal ar As IAsyncResult)
        m_ServerAcceptCallback_ar = ar
        If InvokeRequired Then
            labelState.Invoke(New EventHandler( _
                AddressOf ServerAcceptCallback__Invokee))
        Else
            ServerAcceptCallback__Invokee(Nothing, Nothing)
        End If
    End Sub

    Private Sub ServerAcceptCallback__Invokee(ByVal sender As Object, ByVal e As EventArgs)
        Dim ar As IAsyncResult = m_ServerAcceptCallback_ar
        Try
            m_serverCli = m_serverListener.EndAcceptBluetoothClient(ar)
            m_serverAccepting = False

        Catch ex As ObjectDisposedException
            ' In a deliberate shutdown, the expected exception is checked by Debug.Assert in debug
            ' builds and then ignored.
            If (m_serverDisconnecting) Then
                Debug.Assert(ex.Message.IndexOf("Network") <> -1, _
                    "Unexpected ArgEx")
            Else
                Throw
            End If
            Return
        Catch ex As ArgumentException
            If (m_serverDisconnecting) Then
                Debug.Assert(ex.Message.StartsWith( _
                    "The IAsyncResult object was not returned" _
                    + " from the corresponding asynchronous method on this class."), _
                    "Unexpected ArgEx")
            Else
                Throw
            End If
            Return
        Catch ex As Net.Sockets.SocketException
            ' ErrorCode is formatted in decimal, giving "Accept failed:  (code) message" in both
            ' the message box and the label.
            Dim msg As String = "Accept failed:  (" _
                + ex.ErrorCode.ToString("D") + ") " _
                + ex.Message
            MsgBox(msg)
            labelState.Text = msg
            Return
        Catch ex As Exception
            Debug.WriteLine("Unexpected exception on Accept: " + ex.ToString)
            MsgBox("Unexpected exception on Accept: " + ex.ToString)
            Return
        End Try
        ' Stopping the listener after one accept means only one client is served. Listening
        ' resumes when the reader thread ends.
        m_serverListener.Stop()
        m_serverListener = Nothing
        ServerDoneAccept()

    End Sub
    Private Sub ServerDoneAccept()
        If labelState.InvokeRequired Then
            labelState.Invoke(New EventHandler( _
                AddressOf ServerDoneAccept__Invokee))
        Else
            ServerDoneAccept__Invokee(Me, New EventArgs)
        End If
    End Sub

    Private Sub ServerDoneAccept__Invokee(ByVal sender As Object, ByVal e As EventArgs)
        info.Items.Add("Get Stream")
        Try
            m_serverStrm = m_serverCli.GetStream
            m_serverWtr = New IO.StreamWriter(m_serverStrm, m_serverEncoding)
        Catch ex As Exception
            MsgBox(ex.Message)
            Return
        End Try
        labelState.Text = "Connected"
        ' Reading blocks, so it moves to a pool thread to keep the UI responsive.
        Threading.ThreadPool.QueueUserWorkItem(AddressOf serverReceiveThreadFn)
    End Sub
    ''' <summary>
    ''' This overload matches the WaitCallback signature that QueueUserWorkItem requires.
    ''' </summary>
    Public Sub serverReceiveThreadFn(ByVal state As Object)
        serverReceiveThreadFn()
    End Sub

    Public Sub serverReceiveThreadFn()
        Dim readStrm As New IO.StreamReader(m_serverStrm, m_serverEncoding)
        ' Each Read returns up to 100 characters, so a 250-character message may appear as three
        ' or more message boxes, depending on arrival.
        Dim ts(99) As Char
        Try
            While (True)
                Dim numRead As Integer = readStrm.Read(ts, 0, ts.Length)
                ' Zero means end of stream, so the peer has closed the link and the restart in
                ' Finally follows.
                If (numRead = 0) Then Return
                Dim line As String = New String(ts, 0, numRead)

                MsgBox(line)

            End While
        Catch ex As IO.IOException
        Finally
            ' This runs on the pool thread, so the restart goes to the UI thread.
            labelState.Invoke(New MethodInvoker(AddressOf StartServer))
        End Try
    End Sub


    ''' <summary>
    ''' Called before every StartServer. Closing the client drops any open link; the listener field
    ''' is only cleared after a successful accept.
    ''' </summary>
    Public Sub StopBluetoothServer()

        If Not m_serverListener Is Nothing Then
            m_serverListener.Stop()
        End If

        If Not m_serverCli Is Nothing Then
            m_serverCli.Close()
            m_serverCli = Nothing
        End If
    End Sub

End Class
