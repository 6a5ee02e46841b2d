''' <summary>
''' Presses and releases a key as if typed on the phone, through coredll's keybd_event.
''' </summary>
Class SendKB
    Const KEYEVENTF_KEYUP As Integer = &H2

    <DllImport("coredll.dll", EntryPoint:="keybd_event")> _
    Public Shared Sub keybd_event(ByVal bVk As Byte, ByVal bScan As Byte, ByVal dwFlags As Integer, ByVal dwExtraInfo As Integer)
    End Sub

    Public Sub Sendkey(ByVal bVk As Byte)
        keybd_event(bVk, 0, 0, 0)
    End Sub

    Public Sub Releasekey(ByVal bVk As Byte)
        keybd_event(bVk, 0, KEYEVENTF_KEYUP, 0)
    End Sub
End Class
