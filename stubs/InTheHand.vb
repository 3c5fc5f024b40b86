' Stand-in for InTheHand.Net (32feet) Bluetooth sockets: the served package lacks the calls
' xxbluetooth.vb makes and this machine has no radio. The "Bluetooth" link is a TCP stream on
' 127.0.0.1: the listener listens at a port both sides take from the service Guid (or from the
' setting DRABEZO_BT_PORT), and the client connects there whatever the device address.
Imports System.Net
Imports System.Net.Sockets

Namespace InTheHand.Net

    Public Class BluetoothAddress
        Private ReadOnly m_address As Long

        Private Sub New(ByVal address As Long)
            m_address = address
        End Sub

        ' Takes "00:16:09:96:51:4A" or "00160996514A"; other text throws FormatException.
        Public Shared Function Parse(ByVal bluetoothString As String) As BluetoothAddress
            Dim hex As String = bluetoothString.Replace(":", "")
            If hex.Length <> 12 Then Throw New FormatException("Invalid Bluetooth address: " & bluetoothString)
            Return New BluetoothAddress(Long.Parse(hex, Globalization.NumberStyles.AllowHexSpecifier))
        End Function
    End Class

End Namespace

Namespace InTheHand.Net.Sockets

    Public Class BluetoothClient
        Private ReadOnly m_client As TcpClient

        Public Property Authenticate As Boolean
        Public Property Encrypt As Boolean

        Public Sub New()
            m_client = New TcpClient(AddressFamily.InterNetwork)
        End Sub

        Friend Sub New(ByVal client As TcpClient)
            m_client = client
        End Sub

        ' Loopback needs no pairing, so the PIN is not used.
        Public Sub SetPin(ByVal pin As String)
        End Sub

        Public Function BeginConnect(ByVal address As BluetoothAddress, ByVal service As Guid, ByVal callback As AsyncCallback, ByVal state As Object) As IAsyncResult
            Return m_client.BeginConnect(IPAddress.Loopback, ServicePort(service), callback, state)
        End Function

        Public Sub EndConnect(ByVal asyncResult As IAsyncResult)
            m_client.EndConnect(asyncResult)
        End Sub

        Public Function GetStream() As NetworkStream
            Return m_client.GetStream()
        End Function

        Public Sub Close()
            m_client.Close()
        End Sub

        Friend Shared Function ServicePort(ByVal service As Guid) As Integer
            Dim setting As String = Environment.GetEnvironmentVariable("DRABEZO_BT_PORT")
            If Not String.IsNullOrEmpty(setting) Then Return CInt(setting)
            Return 20000 + BitConverter.ToUInt16(service.ToByteArray(), 0) Mod 10000
        End Function
    End Class

    Public Class BluetoothListener
        Private ReadOnly m_listener As TcpListener
        Private m_stopped As Boolean

        Public Property Authenticate As Boolean
        Public Property Encrypt As Boolean

        Public Sub New(ByVal service As Guid)
            m_listener = New TcpListener(IPAddress.Loopback, BluetoothClient.ServicePort(service))
            m_listener.Server.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, True)
        End Sub

        Public Sub Start()
            m_stopped = False
            m_listener.Start()
        End Sub

        Public Sub [Stop]()
            m_stopped = True
            m_listener.Stop()
        End Sub

        Public Function BeginAcceptBluetoothClient(ByVal callback As AsyncCallback, ByVal state As Object) As IAsyncResult
            Return m_listener.BeginAcceptTcpClient(callback, state)
        End Function

        ' An accept ended by Stop throws ObjectDisposedException, as a closed Bluetooth socket does.
        Public Function EndAcceptBluetoothClient(ByVal asyncResult As IAsyncResult) As BluetoothClient
            Try
                Return New BluetoothClient(m_listener.EndAcceptTcpClient(asyncResult))
            Catch ex As SocketException When m_stopped
                Throw New ObjectDisposedException("Network", ex)
            End Try
        End Function
    End Class

End Namespace
