' Stand-in for Windows Mobile's Microsoft.WindowsMobile.Status (part of the device's OS, not to be
' had here). Only the radio property that bluetooth.vb and xxbluetooth.vb watch is served: a
' Windows Forms Timer asks the radio stand-in (BthUtil.dll, stubs/native/BthUtil.c) for its mode
' and raises Changed on the UI thread each time the mode changes, with NewValue the mode
' (0 off, 1 connectable, 2 discoverable).
Imports System.Runtime.InteropServices

Namespace Microsoft.WindowsMobile.Status

    Public Enum SystemProperty As Integer
        BluetoothRadioMode = 146
    End Enum

    Public Class ChangeEventArgs
        Inherits EventArgs

        Private ReadOnly m_newValue As Object

        Public Sub New(ByVal newValue As Object)
            m_newValue = newValue
        End Sub

        Public ReadOnly Property NewValue() As Object
            Get
                Return m_newValue
            End Get
        End Property
    End Class

    Public Delegate Sub ChangeEventHandler(ByVal sender As Object, ByVal args As ChangeEventArgs)

    Public Class SystemState
        Private WithEvents m_timer As New System.Windows.Forms.Timer
        Private m_mode As Integer

        Public Event Changed As ChangeEventHandler

        <DllImport("BthUtil.dll")> _
        Private Shared Function BthGetMode(ByRef dwMode As Integer) As Integer
        End Function

        Public Sub New(ByVal [property] As SystemProperty)
            If [property] <> SystemProperty.BluetoothRadioMode Then Return
            BthGetMode(m_mode)
            m_timer.Interval = 200
            m_timer.Enabled = True
        End Sub

        Private Sub m_timer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles m_timer.Tick
            Dim mode As Integer
            BthGetMode(mode)
            If mode <> m_mode Then
                m_mode = mode
                RaiseEvent Changed(Me, New ChangeEventArgs(mode))
            End If
        End Sub
    End Class

End Namespace
