''' <summary>
''' Pooled survey controls: each adds a public InUse flag, which GUIFactory sets when it hands the
''' control out and clears in ClearGUI, plus plain fields for values and sounds. QPanel carries a
''' number label and an HTMLlabel for the question, and QTrueFalse groups three captioned radio
''' buttons in one panel.
''' </summary>
Public Class QPanel
    Inherits Panel
    Public InUse As Boolean = False
    Public Qnum As Integer
    ''' <summary>
    ''' GUIFactory blanks Answer each time the panel is claimed.
    ''' </summary>
    Public Answer As String
    Public Nlabel As New Label
    Public Qlabel As New HTMLlabel

    Public Sound As String = ""
    Public AnswerSounds As Boolean = False

    Public Sub New()
        Me.Controls.Add(Me.Nlabel)
        Me.Controls.Add(Me.Qlabel)
    End Sub
End Class

Public Class QRadioButton
    Inherits RadioButton
    Public InUse As Boolean = False
    Public Value As String  'fictitious property must be set manually
    Public Toggle As Boolean = False   'may not be needed
End Class
Public Class QCheckBox
    Inherits CheckBox
    Public InUse As Boolean = False
    Public Value As String  'fictitious property must be set manually
End Class

Public Class QTrueFalse
    Inherits Panel
    Public InUse As Boolean
    Public Answer As String                     'set to current selection
    Public QTrue As New QRadioButton
    Public QFalse As New QRadioButton
    Public QNotSure As New QRadioButton

    Public Sub New()
        MyBase.New()
        Me.InUse = False
        Me.QTrue = New QRadioButton
        Me.QTrue.Text = "TRUE"
        Me.QFalse = New QRadioButton
        Me.QFalse.Text = "FALSE"
        Me.QNotSure = New QRadioButton
        Me.QNotSure.Text = "NOT SURE"
        ' Sharing one panel makes the three buttons one group, so checking one unchecks the other
        ' two.
        Me.Controls.Add(Me.QTrue)
        Me.Controls.Add(Me.QFalse)
        Me.Controls.Add(Me.QNotSure)
    End Sub
End Class
Public Class QTextBox
    Inherits TextBox
    Public InUse As Boolean = False
    Public Value As String
End Class

Public Class QListBox
    Inherits ComboBox
    Public InUse As Boolean = False
    Public Value As String
End Class

Public Class QTextLabel
    Inherits Label
    Public InUse As Boolean = False
    Public Value As String
    ''' <summary>
    ''' ClearGUI empties Sound on matrix labels.
    ''' </summary>
    Public Sound As String = ""
End Class
