' Keeps reusable pools of survey controls so a page of questions can be laid out again without
' creating new controls each time. The pools hold question panels, radio buttons and check boxes
' with paired answer labels, true/false groups, text boxes, drop-down lists and matrix labels.
' Each public indexer takes a one-based position. Asking for the position just past the pool, or
' for a free position, claims the first free control, resets and sizes it, and throws
' IndexOutOfRangeException if that is not the position asked for, so positions must be claimed in
' order 1, 2, 3. The Width setter fixes the widths the Get functions use, so it must come before
' any claim. ClearGUI frees and hides everything, and the Max properties count the claimed run
' from the start.
Partial Public Class GUIFactory
    Private frmSurvey As frmSurveyClass
    ''' <summary>
    ''' Column geometry shared by every Get function: numWidth is the left edge of the question
    ''' column and the width of the number label, queWidth is the question column's width, _Indent
    ''' is where answer labels start, and fontHeight is the height of one-line controls; pnlWidth
    ''' and queWidth stay 0 until Width is set.
    ''' </summary>
    Private pnlWidth, numWidth, queWidth, _Indent, fontHeight As Integer
    ''' <summary>
    ''' Set only by the Width setter and read through LineSpacing; it is 0 until Width is first set.
    ''' </summary>
    Public _lineSpacing As Single
    Public Sub New(ByRef parent As frmSurveyClass)
        Me.frmSurvey = parent
        Me.pnlArray = New _pnlArray
        Me.cbxArray = New _cbxArray
        Me.rbnArray = New _rbnArray
        Me.TFArray = New _tfArray
        Me.lblQSingle = New _lblArray
        Me.lblQMulti = New _lblArray
        Me.txtArray = New _txtArray
        Me.lstArray = New _lstArray
        Me.lblMatrixArray = New _lblArray
        ' With these values a radio button or check box is 56 - 32 = 24 pixels wide, the same as
        ' fontHeight.
        Me.numWidth = 32
        Me._Indent = 56
        Me.fontHeight = 24
    End Sub

    ''' <summary>
    ''' Must be set before any control is claimed, since the Get functions size controls from
    ''' pnlWidth and queWidth; controls already claimed keep their old sizes. For example, 240 gives
    ''' a question column of 240 - 32 = 208 and line spacing 1, while 241 gives 209 and 1.5.
    ''' </summary>
    Public WriteOnly Property Width() As Integer
        Set(ByVal Value As Integer)
            Me.pnlWidth = Value
            Me.queWidth = Me.pnlWidth - Me.numWidth
            If Me.pnlWidth > 240 Then
                Me._lineSpacing = 1.5 ' we need to use the same line spacing for single and multi select too.
            Else
                Me._lineSpacing = 1
            End If
        End Set

    End Property

    Public ReadOnly Property LineSpacing() As Single
        Get
            Return Me._lineSpacing
        End Get
    End Property

    ''' <summary>
    ''' Typed view over an ArrayList: the indexer casts each element, so storing anything but a
    ''' QPanel fails on the next read, while Add and Count come from ArrayList unchanged; the other
    ''' nested list classes follow the same pattern.
    ''' </summary>
    Private Class _pnlArray
        Inherits ArrayList
        Default Public Property Item(ByVal index As Integer) As QPanel
            Get
                Return CType(MyBase.Item(index), QPanel)
            End Get
            Set(ByVal Value As QPanel)
                MyBase.Item(index) = Value
            End Set
        End Property
    End Class
    Private pnlArray As _pnlArray
    ''' <summary>
    ''' Returns the zero-based index of the claimed panel: the first one not in use, or a new panel
    ''' appended at the end when all are taken, so the result equals the old Count only when the
    ''' pool had to grow.
    ''' </summary>
    Private Function GetQPanel() As Integer
        Dim index As Integer = 0
        While index < pnlArray.Count
            If Not pnlArray(index).InUse Then Exit While
            index += 1
        End While
        Dim newpanel As QPanel
        If index >= pnlArray.Count Then
            newpanel = New QPanel
            pnlArray.Add(newpanel)
        Else
            newpanel = pnlArray(index)
            Dim child As Control
            ' Every child of a reused panel, the number and question labels included, is hidden so
            ' controls from the previous page do not show through; the caller must make visible
            ' what it needs.
            For Each child In newpanel.Controls
                child.Visible = False
            Next
        End If

        newpanel.Nlabel.Top = 0
        newpanel.Nlabel.Left = 0
        newpanel.Nlabel.Width = Me.numWidth

        newpanel.Qlabel.Top = 0
        newpanel.Qlabel.Left = Me.numWidth
        newpanel.Qlabel.Width = Me.queWidth

        newpanel.Qlabel.BackColor = System.Drawing.Color.Transparent
        newpanel.Answer = ""
        newpanel.Left = 0
        newpanel.Width = Me.pnlWidth
        newpanel.InUse = True
        newpanel.BackColor = Color.Transparent
        ' The panel is claimed but left hidden and with its Top unchanged; placing and showing it
        ' is up to the caller.
        newpanel.Visible = False
        Return index
    End Function

    ''' <summary>
    ''' One-based: position n is index n - 1. Asking for the position just past the pool, or for a
    ''' free one, claims through GetQPanel, which takes the first free panel; if that is not the one
    ''' asked for, IndexOutOfRangeException is thrown after that panel has been claimed. With three
    ''' claimed panels, Qpanel(4) appends a fourth; after ClearGUI, Qpanel(1) reuses the first. A
    ''' claimed position comes back without reset, and 0 or anything beyond Count + 1 raises
    ''' ArrayList's own out-of-range error.
    ''' </summary>
    Default Public ReadOnly Property Qpanel(ByVal index As Integer) As QPanel
        Get
            index -= 1
            If index = pnlArray.Count Then
                If Me.GetQPanel <> index Then Throw New IndexOutOfRangeException ' turn off so we can not use it if we can not get a panel
            End If
            If Not pnlArray(index).InUse Then
                If Me.GetQPanel <> index Then Throw New IndexOutOfRangeException
            End If
            Return pnlArray(index)
        End Get
    End Property

    ''' <summary>
    ''' Counts claimed panels from the start up to the first free one; because positions are claimed
    ''' in order, this is the number claimed since the last ClearGUI, so five pooled panels with
    ''' three claimed give 3. Reading it claims nothing.
    ''' </summary>
    Public ReadOnly Property MaxPanel() As Integer
        Get
            Dim counter As Integer = 0
            While counter < pnlArray.Count
                If Not pnlArray(counter).InUse Then Exit While
                counter += 1
            End While
            Return counter

        End Get
    End Property


#Region " SINGLE SELECT QUESTIONS "

    Private Class _rbnArray
        Inherits ArrayList
        Default Public Property Item(ByVal index As Integer) As QRadioButton
            Get
                Return CType(MyBase.Item(index), QRadioButton)
            End Get
            Set(ByVal Value As QRadioButton)
                MyBase.Item(index) = Value
            End Set
        End Property
    End Class
    Private rbnArray As _rbnArray

    ''' <summary>
    ''' Returns the zero-based index of the first free radio button and grows the pool, with a
    ''' matching answer label in lblQSingle, when every button is taken. The button comes back
    ''' unchecked at the left of the question column, its label to its right; a grid row moves and
    ''' sizes it again.
    ''' </summary>
    Private Function GetSingleSelect() As Integer
        Dim index As Integer = 0
        While index < rbnArray.Count
            If Not rbnArray(index).InUse Then Exit While
            index += 1
        End While
        Dim newbutton As QRadioButton
        If index >= rbnArray.Count Then
            newbutton = New QRadioButton
            ' Handlers are attached only when a button is created; a reused button keeps the ones
            ' it already has.
            AddHandler newbutton.Click, AddressOf frmSurvey.RadioButton_Clicked
            AddHandler newbutton.CheckedChanged, AddressOf frmSurvey.RadioButton_CheckedChanged
            rbnArray.Add(newbutton)
            ' Adding the answer label in the same step keeps lblQSingle exactly as long as
            ' rbnArray, so button i and label i always pair up; SingleLabel and ClearGUI rely on
            ' that.
            lblQSingle.Add(New QTextLabel)
        Else
            newbutton = rbnArray(index)
        End If

        ' Unchecking a reused button must not reach the answer of the question it showed last.
        RemoveHandler newbutton.CheckedChanged, AddressOf frmSurvey.RadioButton_CheckedChanged
        newbutton.Checked = False
        AddHandler newbutton.CheckedChanged, AddressOf frmSurvey.RadioButton_CheckedChanged
        newbutton.Toggle = False
        newbutton.Left = Me.numWidth
        newbutton.Width = Me._Indent - Me.numWidth
        newbutton.Height = Me.fontHeight
        ' The label starts where the button ends, at 56, and runs to the panel's right edge: with
        ' a 240 panel it is 240 - 56 = 184 wide. Its Top and text are left to the caller.
        lblQSingle(index).Left = Me._Indent
        lblQSingle(index).Width = Me.pnlWidth - Me._Indent
        newbutton.InUse = True
        Return index
    End Function


    ''' <summary>
    ''' The same claim-in-order rules as Qpanel, over the radio button pool: after ClearGUI,
    ''' QSingleSelect(1), QSingleSelect(2) and onward must be asked for in sequence, and a claimed
    ''' button is returned without reset.
    ''' </summary>
    Public ReadOnly Property QSingleSelect(ByVal index As Integer) As QRadioButton
        Get
            index -= 1
            ' Kind of ugly to self test and call, but I think it is the simplest to test
            If index = rbnArray.Count Then
                If Me.GetSingleSelect <> index Then Throw New IndexOutOfRangeException ' turn off so we can not use it if we can not get a panel
            End If
            If Not rbnArray(index).InUse Then
                If Me.GetSingleSelect <> index Then Throw New IndexOutOfRangeException
            End If
            Return rbnArray(index)
        End Get
    End Property

    Public ReadOnly Property MaxSingleSelect() As Integer
        Get
            Dim counter As Integer = 0
            While counter < rbnArray.Count
                If Not rbnArray(counter).InUse Then Exit While
                counter += 1
            End While
            Return counter
        End Get
    End Property

    ''' <summary>
    ''' Answer labels paired by index with rbnArray; only GetSingleSelect adds them, always together
    ''' with a button.
    ''' </summary>
    Private lblQSingle As _lblArray
    Private Class _lblArray
        Inherits ArrayList
        Default Public Property Item(ByVal index As Integer) As QTextLabel
            Get
                Return CType(MyBase.Item(index), QTextLabel)
            End Get
            Set(ByVal Value As QTextLabel)
                MyBase.Item(index) = Value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Never claims: the position must already hold a claimed button, otherwise
    ''' IndexOutOfRangeException is thrown, so QSingleSelect(n) must be read before SingleLabel(n).
    ''' The label is checked only through its button's InUse flag.
    ''' </summary>
    Public ReadOnly Property SingleLabel(ByVal index As Integer) As Label
        Get
            index -= 1
            If index >= rbnArray.Count Then Throw New IndexOutOfRangeException()
            If Not rbnArray(index).InUse Then Throw New IndexOutOfRangeException
            Return lblQSingle(index)
        End Get
    End Property

#End Region

#Region " MULTI SELECT QUESTIONS "
    Private Class _cbxArray
        Inherits ArrayList
        Default Public Property Item(ByVal index As Integer) As QCheckBox
            Get
                Return CType(MyBase.Item(index), QCheckBox)
            End Get
            Set(ByVal Value As QCheckBox)
                MyBase.Item(index) = Value
            End Set
        End Property
    End Class
    Private cbxArray As _cbxArray

    ''' <summary>
    ''' The same as GetSingleSelect for check boxes, with their answer labels in lblQMulti.
    ''' </summary>
    Private Function GetMultiSelect() As Integer
        Dim index As Integer = 0
        While index < cbxArray.Count
            If Not cbxArray(index).InUse Then Exit While
            index += 1
        End While
        Dim newbox As QCheckBox
        If index >= cbxArray.Count Then
            newbox = New QCheckBox
            ' As with radio buttons, the handler is attached once, at creation, and lblQMulti
            ' grows in step with cbxArray.
            AddHandler newbox.CheckedChanged, AddressOf frmSurvey.CheckBox_CheckedChanged
            cbxArray.Add(newbox)
            lblQMulti.Add(New QTextLabel)
        Else
            newbox = cbxArray(index)
        End If

        ' The remove-then-add pair around the reset leaves exactly one CheckedChanged
        ' subscription, both for a box wired just now and for a reused one.
        RemoveHandler newbox.CheckedChanged, AddressOf frmSurvey.CheckBox_CheckedChanged
        newbox.Checked = False
        AddHandler newbox.CheckedChanged, AddressOf frmSurvey.CheckBox_CheckedChanged
        newbox.Left = Me.numWidth
        newbox.Width = Me._Indent - Me.numWidth
        newbox.Height = Me.fontHeight
        ' Same geometry as the single-select label: from 56 to the panel's right edge.
        lblQMulti(index).Left = Me._Indent
        lblQMulti(index).Width = Me.pnlWidth - Me._Indent
        newbox.InUse = True
        Return index
    End Function
    Public ReadOnly Property QMultiSelect(ByVal index As Integer) As QCheckBox
        Get
            index -= 1
            If index = cbxArray.Count Then
                If Me.GetMultiSelect <> index Then Throw New IndexOutOfRangeException
            End If
            If Not cbxArray(index).InUse Then
                If Me.GetMultiSelect <> index Then Throw New IndexOutOfRangeException
            End If
            Return cbxArray(index)
        End Get
    End Property
    Public ReadOnly Property MaxMultiSelect() As Integer
        Get
            Dim counter As Integer = 0
            While counter < cbxArray.Count
                If Not cbxArray(counter).InUse Then Exit While
                counter += 1
            End While
            Return counter
        End Get
    End Property
    Private lblQMulti As _lblArray

    ''' <summary>
    ''' Needs QMultiSelect(n) to have claimed the box first; it never claims and throws
    ''' IndexOutOfRangeException otherwise.
    ''' </summary>
    Public ReadOnly Property MultiLabel(ByVal index As Integer) As Label

        Get
            index -= 1
            If index >= cbxArray.Count Then Throw New IndexOutOfRangeException()
            If Not cbxArray(index).InUse Then Throw New IndexOutOfRangeException
            Return lblQMulti(index)
        End Get
    End Property


#End Region

#Region " TRUE FALSE QUESTIONS "
    Private Class _tfArray
        Inherits ArrayList
        Default Public Property Item(ByVal index As Integer) As QTrueFalse
            Get
                Return CType(MyBase.Item(index), QTrueFalse)
            End Get
            Set(ByVal Value As QTrueFalse)
                MyBase.Item(index) = Value
            End Set
        End Property
    End Class
    Private TFArray As _tfArray

    ''' <summary>
    ''' Returns the zero-based index of the first free true/false control, growing the pool when
    ''' all are taken. Its three buttons stand side by side in the question column, one line high,
    ''' and come back unchecked.
    ''' </summary>
    Private Function GetTF() As Integer
        Dim index As Integer = 0
        While index < TFArray.Count
            If Not TFArray(index).InUse Then Exit While
            index += 1
        End While
        Dim newTF As QTrueFalse
        If index >= TFArray.Count Then
            newTF = New QTrueFalse
            TFArray.Add(newTF)
        Else
            newTF = TFArray(index)
        End If

        ' Each button is as wide as its text and the round box before it, next to the one before.
        Dim buttonLeft As Integer = 0
        Dim button As QRadioButton
        For Each button In New QRadioButton() {newTF.QTrue, newTF.QFalse, newTF.QNotSure}
            ' The remove-then-add pair also does the first wiring: a new QTrueFalse has no handler
            ' until this loop, and a reused one ends with one subscription, not two.
            RemoveHandler button.CheckedChanged, AddressOf frmSurvey.TFButton_CheckedChanged
            button.Checked = False
            AddHandler button.CheckedChanged, AddressOf frmSurvey.TFButton_CheckedChanged
            button.Top = 0
            button.Left = buttonLeft
            ' The width is the measured caption plus fontHeight for the round box: if the first
            ' caption measures 40 pixels the button is 64 wide, and the second button starts at
            ' 64.
            button.Width = TextRenderer.MeasureText(button.Text, frmSurvey.Font).Width + Me.fontHeight
            button.Height = Me.fontHeight
            buttonLeft = button.Right
        Next
        ' The group sits in the question column, 32 from the panel's left and one line high; with
        ' a 240 panel it is 208 wide.
        newTF.Left = Me.numWidth
        newTF.Width = Me.queWidth
        newTF.Height = Me.fontHeight
        newTF.InUse = True
        Return index
    End Function
    Public ReadOnly Property QTF(ByVal index As Integer) As QTrueFalse
        Get
            index -= 1
            If index = TFArray.Count Then
                If Me.GetTF <> index Then Throw New IndexOutOfRangeException
            End If
            If Not TFArray(index).InUse Then
                If Me.GetTF <> index Then Throw New IndexOutOfRangeException
            End If
            Return TFArray(index)
        End Get
    End Property
    Public ReadOnly Property MaxTrueFalse() As Integer
        Get
            Dim counter As Integer = 0
            While counter < TFArray.Count
                If Not TFArray(counter).InUse Then Exit While
                counter += 1
            End While
            Return counter

        End Get
    End Property
#End Region

#Region " FILLIN QUESTIONS "

    Private Class _txtArray
        Inherits ArrayList
        Default Public Property Item(ByVal index As Integer) As QTextBox
            Get
                Return CType(MyBase.Item(index), QTextBox)
            End Get
            Set(ByVal Value As QTextBox)
                MyBase.Item(index) = Value
            End Set
        End Property
    End Class
    Private txtArray As _txtArray

    ''' <summary>
    ''' Returns the zero-based index of the first free text box, growing the pool when all are
    ''' taken. It spans the question column.
    ''' </summary>
    Private Function GetFillin() As Integer
        Dim index As Integer = 0
        While index < txtArray.Count
            If Not txtArray(index).InUse Then Exit While
            index += 1
        End While
        Dim newtext As QTextBox
        If index >= txtArray.Count Then
            newtext = New QTextBox
            ' Focus and validation handlers are attached once, at creation; a reused box keeps
            ' them and whatever else it held, since only position, width and InUse are set here.
            AddHandler newtext.GotFocus, AddressOf frmSurvey.TxtFillin_GotFocus
            AddHandler newtext.LostFocus, AddressOf frmSurvey.TxtFillin_LostFocus
            AddHandler newtext.Validating, AddressOf frmSurvey.TxtFillin_Validating
            txtArray.Add(newtext)
        Else
            newtext = txtArray(index)
        End If
        newtext.Left = Me.numWidth
        newtext.Width = Me.queWidth
        newtext.InUse = True
        Return index
    End Function

    Public ReadOnly Property QFillin(ByVal index As Integer) As QTextBox
        Get
            index -= 1
            If index = txtArray.Count Then
                If Me.GetFillin <> index Then Throw New IndexOutOfRangeException
            End If
            If Not txtArray(index).InUse Then
                If Me.GetFillin <> index Then Throw New IndexOutOfRangeException
            End If
            Return txtArray(index)
        End Get
    End Property
    Public ReadOnly Property MaxFillin() As Integer
        Get
            Dim counter As Integer = 0
            While counter < txtArray.Count
                If Not txtArray(counter).InUse Then Exit While
                counter += 1
            End While
            Return counter
        End Get
    End Property
#End Region

#Region " LIST QUESTIONS "

    Private Class _lstArray
        Inherits ArrayList
        Default Public Property Item(ByVal index As Integer) As QListBox
            Get
                Return CType(MyBase.Item(index), QListBox)
            End Get
            Set(ByVal Value As QListBox)
                MyBase.Item(index) = Value
            End Set
        End Property
    End Class
    Private lstArray As _lstArray

    ''' <summary>
    ''' Returns the zero-based index of the first free list, growing the pool when all are taken.
    ''' It is a drop-down list across the question column, as the device's combo box always is.
    ''' </summary>
    Private Function GetListBox() As Integer
        Dim index As Integer = 0
        While index < lstArray.Count
            If Not lstArray(index).InUse Then Exit While
            index += 1
        End While
        Dim newlist As QListBox
        If index >= lstArray.Count Then
            newlist = New QListBox
            ' The drop-down style is set once, when the list is created; a reused list keeps its
            ' style and its items, since only position, width and InUse are set on each claim.
            newlist.DropDownStyle = ComboBoxStyle.DropDownList
            AddHandler newlist.SelectedIndexChanged, AddressOf frmSurvey.CbxList_SelectedIndexChanged
            lstArray.Add(newlist)
        Else
            newlist = lstArray(index)
        End If
        newlist.Left = Me.numWidth
        newlist.Width = Me.queWidth
        newlist.InUse = True
        Return index
    End Function

    Public ReadOnly Property QCombobox(ByVal index As Integer) As QListBox
        Get
            index -= 1
            If index = lstArray.Count Then
                If Me.GetListBox <> index Then Throw New IndexOutOfRangeException
            End If
            If Not lstArray(index).InUse Then
                If Me.GetListBox <> index Then Throw New IndexOutOfRangeException
            End If
            Return lstArray(index)
        End Get
    End Property
    Public ReadOnly Property MaxComboBox() As Integer
        Get
            Dim counter As Integer = 0
            While counter < lstArray.Count
                If Not lstArray(counter).InUse Then Exit While
                counter += 1
            End While
            Return counter
        End Get
    End Property

#End Region

#Region " MATRIX QUESTIONS "

    ''' <summary>
    ''' Matrix labels have no partner control; their Sound and colour are reset in ClearGUI, not
    ''' when claimed.
    ''' </summary>
    Private lblMatrixArray As _lblArray

    ''' <summary>
    ''' Claims the first free matrix label or appends one; only Left and InUse are set, so width,
    ''' top and text are the caller's job.
    ''' </summary>
    Private Function GetQMatrixlabel() As Integer
        Dim index As Integer = 0
        While index < lblMatrixArray.Count
            If Not lblMatrixArray(index).InUse Then Exit While
            index += 1
        End While
        Dim newlabel As QTextLabel
        If index >= lblMatrixArray.Count Then
            newlabel = New QTextLabel()
            lblMatrixArray.Add(newlabel)
        Else
            newlabel = lblMatrixArray(index)
        End If
        newlabel.Left = Me.numWidth
        newlabel.InUse = True
        Return index
    End Function

    Public ReadOnly Property QMatrixLabel(ByVal index As Integer) As QTextLabel
        Get
            index -= 1
            If index = lblMatrixArray.Count Then
                If Me.GetQMatrixlabel <> index Then Throw New IndexOutOfRangeException
            End If
            If Not lblMatrixArray(index).InUse Then
                If Me.GetQMatrixlabel <> index Then Throw New IndexOutOfRangeException
            End If
            Return lblMatrixArray(index)
        End Get
    End Property

    Public ReadOnly Property MaxQMatrixLabel() As Integer
        Get
            Dim counter As Integer = 0
            While counter < lblMatrixArray.Count
                If Not lblMatrixArray(counter).InUse Then Exit While
                counter += 1
            End While
            Return counter
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Frees every pooled control so the next page claims from position 1 again; nothing is removed
    ''' or disposed, so the pools only grow. Panels are also re-enabled and lose their sound,
    ''' answer-sound flag and question colour, and matrix labels lose sound and colour.
    ''' </summary>
    Public Sub ClearGUI()
        Dim index As Integer
        For index = 0 To Me.pnlArray.Count - 1 Step 1
            pnlArray(index).InUse = False

            pnlArray(index).Visible = False
            pnlArray(index).Enabled = True 'Reset enabled user setting
            pnlArray(index).Sound = ""
            pnlArray(index).Qlabel.ForeColor = SystemColors.WindowFrame
            pnlArray(index).AnswerSounds = False
        Next

        ' Answer labels are hidden with their buttons by the same index, which works because each
        ' label list is exactly as long as its button list.
        For index = 0 To cbxArray.Count - 1
            cbxArray(index).InUse = False
            cbxArray(index).Visible = False
            lblQMulti(index).Visible = False
        Next

        For index = 0 To rbnArray.Count - 1
            rbnArray(index).InUse = False
            rbnArray(index).Visible = False
            lblQSingle(index).Visible = False
        Next

        For index = 0 To TFArray.Count - 1
            TFArray(index).InUse = False
            TFArray(index).Visible = False
        Next

        For index = 0 To txtArray.Count - 1
            txtArray(index).InUse = False
            txtArray(index).Visible = False
        Next

        For index = 0 To Me.lstArray.Count - 1
            Me.lstArray(index).InUse = False
            Me.lstArray(index).Visible = False
        Next

        For index = 0 To lblMatrixArray.Count - 1
            lblMatrixArray(index).InUse = False
            lblMatrixArray(index).Visible = False
            lblMatrixArray(index).Sound = ""
            lblMatrixArray(index).ForeColor = SystemColors.WindowFrame
        Next

    End Sub

End Class
