''' <summary>
''' Stand-in for the Compact Framework's Message: one window message as MessageWindow.WndProc
''' receives it.
''' </summary>
Public Structure Message
    Public Msg As Integer
    Public WParam As IntPtr
End Structure
