' Claims the device's hardware buttons as hot keys for a window and receives the resulting
' messages. RegisterRecordKey passes each of seven hardware keys first to UnregisterFunc1 and then
' to RegisterHotKey for the given window, with the Windows modifier. myMessageWindow handles
' WM_HOTKEY in its WndProc by calling ButtonPressed.
Namespace PDAutils
Public Module RegisterHKeys
    Public Declare Function RegisterHotKey Lib "coredll.dll" (ByVal hWnd As IntPtr, ByVal id As Integer, ByVal Modifiers As KeyModifiers, ByVal key As Integer) As Boolean

    <System.Runtime.InteropServices.DllImport("coredll.dll", EntryPoint:="UnregisterFunc1")> _
    Private Function UnregisterFunc1(ByVal modifiers As KeyModifiers, ByVal keyID As Integer) As Boolean
    End Function

    ''' <summary>
    ''' Each key's code is also its hot key id, so the wParam of the resulting WM_HOTKEY names the
    ''' button that was pressed.
    ''' </summary>
    Sub RegisterRecordKey(ByVal hWnd As IntPtr)
        UnregisterFunc1(KeyModifiers.Windows, KeysHardware.Hardware1)
        RegisterHotKey(hWnd, KeysHardware.Hardware1, KeyModifiers.Windows, KeysHardware.Hardware1)
        UnregisterFunc1(KeyModifiers.Windows, KeysHardware.Hardware2)
        RegisterHotKey(hWnd, KeysHardware.Hardware2, KeyModifiers.Windows, KeysHardware.Hardware2)
        UnregisterFunc1(KeyModifiers.Windows, KeysHardware.Hardware3)
        RegisterHotKey(hWnd, KeysHardware.Hardware3, KeyModifiers.Windows, KeysHardware.Hardware3)
        UnregisterFunc1(KeyModifiers.Windows, KeysHardware.Hardware4)
        RegisterHotKey(hWnd, KeysHardware.Hardware4, KeyModifiers.Windows, KeysHardware.Hardware4)
        UnregisterFunc1(KeyModifiers.Windows, KeysHardware.Hardware5)
        RegisterHotKey(hWnd, KeysHardware.Hardware5, KeyModifiers.Windows, KeysHardware.Hardware5)
        UnregisterFunc1(KeyModifiers.Windows, KeysHardware.Hardware6)
        RegisterHotKey(hWnd, KeysHardware.Hardware6, KeyModifiers.Windows, KeysHardware.Hardware6)
        UnregisterFunc1(KeyModifiers.Windows, KeysHardware.Hardware7)
        RegisterHotKey(hWnd, KeysHardware.Hardware7, KeyModifiers.Windows, KeysHardware.Hardware7)
    End Sub

End Module

Public Class myMessageWindow : Inherits Microsoft.WindowsCE.Forms.MessageWindow
    Public Const WM_HOTKEY As Integer = &H312
    Private AppForm As frmMain
    Public Sub New(ByVal AppForm As frmMain)
        MyBase.New()
        Me.AppForm = AppForm
    End Sub

    ''' <summary>
    ''' Gives the same beep for every button.
    ''' </summary>
    Public Sub ButtonPressed(ByVal button As Integer)
        Beep()
    End Sub

    ''' <summary>
    ''' Only WM_HOTKEY is consumed here; every other message goes to the base class.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef msg As Microsoft.WindowsCE.Forms.Message)
        Select Case msg.Msg
            Case WM_HOTKEY
                Me.ButtonPressed(msg.WParam.ToInt32)
            Case Else
                MyBase.WndProc(msg)
        End Select
    End Sub


End Class

End Namespace
