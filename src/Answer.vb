''' <summary>
''' Holds one answer choice: its text, the number of the question it leads to, a stored value, a
''' height, and a sound tracked by file name. Callers create it with the next-question number, fill
''' the rest through properties, and can copy another answer's fields with SetEqualTo.
''' </summary>
Public Class Answer
    Dim m_Text As String
    Dim m_Next As Integer
    Dim m_Value As String
    Dim m_AHeight As Integer
    Dim m_Sound As Sound

    Public Sub New(ByVal nextQ As integer)
        m_Text = ""
        m_Next = nextQ
        m_Value = ""
        m_AHeight = 0
        m_Sound = New Sound("")
    End Sub

    Public Property QText() As String
        Get
            Return m_Text
        End Get
        Set(ByVal Value As String)
            m_Text = Value
        End Set
    End Property

    Public Property QNext() As Integer
        Get
            Return m_Next
        End Get
        Set(ByVal Value As Integer)
            m_Next = Value
        End Set
    End Property

    ' m_Value
    Public Property AValue() As String
        Get
            Return m_Value
        End Get
        Set(ByVal Value As String)
            m_Value = Value
        End Set
    End Property

    ' m_AHeight
    Public Property AHeight() As Integer
        Get
            Return m_AHeight
        End Get
        Set(ByVal Value As Integer)
            m_AHeight = Value
        End Set
    End Property

    'm_Sound
    Public Property SoundName() As String
        Get
            Return m_Sound.fName
        End Get
        Set(ByVal Value As String)
            ' When the current sound has an empty name, a new Sound is built from the value;
            ' otherwise the existing Sound object is renamed in place.
            If m_Sound.fName = "" Then
                m_Sound = New Sound(Value)
            Else
                m_Sound.fName = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Copies text, next number, value and height only; this answer keeps its own sound and
    ''' SoundName.
    ''' </summary>
    Public Sub SetEqualTo(ByRef answer As Answer)
        m_Text = answer.QText
        m_Next = answer.QNext
        m_Value = answer.AValue
        m_AHeight = answer.AHeight
    End Sub

End Class
