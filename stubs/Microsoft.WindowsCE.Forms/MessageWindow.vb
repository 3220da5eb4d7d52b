''' <summary>
''' Stand-in for the Compact Framework's MessageWindow: a hidden window whose messages reach
''' WndProc, so that native code can post to Hwnd.
''' </summary>
Public Class MessageWindow

    Private m_window As New HiddenWindow(Me)

    Public Sub New()
        m_window.Create()
    End Sub

    Public ReadOnly Property Hwnd() As IntPtr
        Get
            Return m_window.Handle
        End Get
    End Property

    ''' <summary>
    ''' Messages that a subclass does not handle come back here and get the default handling.
    ''' </summary>
    Protected Overridable Sub WndProc(ByRef m As Message)
        m_window.DefaultHandling()
    End Sub

    Private Class HiddenWindow
        Inherits NativeWindow
        Private m_owner As MessageWindow
        Private m_current As System.Windows.Forms.Message

        Public Sub New(ByVal owner As MessageWindow)
            m_owner = owner
        End Sub

        Public Sub Create()
            Dim cp As New CreateParams
            cp.Caption = "MessageWindow"
            Me.CreateHandle(cp)
        End Sub

        Public Sub DefaultHandling()
            Me.DefWndProc(m_current)
        End Sub

        Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
            Dim ceMsg As New Message
            ceMsg.Msg = m.Msg
            ceMsg.WParam = m.WParam
            m_current = m
            m_owner.WndProc(ceMsg)
            m = m_current
        End Sub
    End Class

End Class
