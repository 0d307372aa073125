' Stand-in for SharpDX.XInput: a pad is a device that can't be had here.
' A pad counts as connected while the Linux joystick node js<N> (N = user index, 0 to 3) exists
' in the folder named by XINPUT_DEVICE_DIR, or in /dev/input when that variable is not set.
Namespace SharpDX.XInput

    Public Enum UserIndex As Byte
        One = 0
        Two = 1
        Three = 2
        Four = 3
    End Enum

    Public Class Controller
        Private ReadOnly _userIndex As UserIndex

        Public Sub New(userIndex As UserIndex)
            _userIndex = userIndex
        End Sub

        Public ReadOnly Property IsConnected As Boolean
            Get
                Dim dir = Environment.GetEnvironmentVariable("XINPUT_DEVICE_DIR")
                If String.IsNullOrEmpty(dir) Then dir = "/dev/input"
                Return File.Exists(Path.Combine(dir, "js" & CInt(_userIndex).ToString()))
            End Get
        End Property
    End Class

End Namespace
