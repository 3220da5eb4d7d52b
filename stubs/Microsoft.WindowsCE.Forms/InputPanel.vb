''' <summary>
''' Stand-in for the Compact Framework's InputPanel, the soft keyboard. A desktop has a hardware
''' keyboard, so this one covers no part of the screen: Bounds is an empty strip at the bottom
''' edge of the primary screen.
''' </summary>
Public Class InputPanel
    Inherits System.ComponentModel.Component

    Private m_enabled As Boolean = False

    Public Event EnabledChanged As EventHandler

    Public Property Enabled() As Boolean
        Get
            Return m_enabled
        End Get
        Set(ByVal Value As Boolean)
            If m_enabled <> Value Then
                m_enabled = Value
                RaiseEvent EnabledChanged(Me, EventArgs.Empty)
            End If
        End Set
    End Property

    Public ReadOnly Property Bounds() As Rectangle
        Get
            Dim screenBounds As Rectangle = Screen.PrimaryScreen.Bounds
            Return New Rectangle(screenBounds.Left, screenBounds.Bottom, screenBounds.Width, 0)
        End Get
    End Property

End Class
