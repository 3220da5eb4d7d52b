' Holds one question: its text and kind, page and layout data, an array of Answer objects, a
' Sound, and logic fields that CompareTo uses. The index property sets the highest answer slot and
' resizes the array, so it must be raised before higher slots are read or written. SetEqualTo
' depends on that by setting index before it copies answers. screenHeight turns the stored heights
' into a pixel height for each QType. The playback methods pass through to the owned Sound, which
' is always built from a file name here.
Imports System
Imports System.Windows.Forms
Public Class Question
	Public QID As String
	Public QType As QType
	Public Text As String
	Public QNumber As Integer
   Private m_index As Integer
   ''' <summary>
   ''' Holds slots 0 to m_index. Slot 0 is left out of the screenHeight sums, and its QNext seeds
   ''' any slot added later.
   ''' </summary>
   Private m_answer() As Answer
   Private m_Sound As Sound
   Private m_CheckBox As Boolean
   Private m_AdminPage As Boolean
   Private m_PageBrk As Boolean
   Private m_QHeight As Integer
   Private m_Page As Integer
   Private m_SecHdr As Integer
   Private m_DefaultAnswer As String
	Private m_LogicCompare As String
   Private m_LogicQ As Integer
   Private m_LogicConst As String
   Private m_LogicPrompt As String
   Public Property Height() As Integer
      Get
         Height = m_QHeight
      End Get
      Set(ByVal Value As Integer)
         m_QHeight = Value
      End Set
   End Property
   Public Property DefaultAnswer() As String
      Get
         DefaultAnswer = m_DefaultAnswer
      End Get
      Set(ByVal Value As String)
			m_DefaultAnswer = Value
      End Set
   End Property
   Public Property index() As Integer
      Get
         index = m_index
      End Get
      Set(ByVal Value As Integer)
         Dim i As Integer
         ' ReDim Preserve keeps the existing answers. A smaller Value cuts the array down, and
         ' then the loop does not run.
         ReDim Preserve m_answer(Value)
         ' Only slots above the old m_index are filled. For example, going from 1 to 3 creates
         ' slots 2 and 3, each taking slot 0's QNext.
         For i = m_index + 1 To Value
            m_answer(i) = New Answer(m_answer(0).QNext)
         Next i
         m_index = Value
      End Set
   End Property
	Public Property SoundName() As String
		Get
			SoundName = m_Sound.fName
		End Get
		Set(ByVal Value As String)
			' When the current name is empty, a new Sound is built; otherwise only the name of the
			' existing one changes.
			If (m_Sound.fName = "") Then
				m_Sound = New Sound(Value)
			Else
				m_Sound.fName = Value
			End If
		End Set
	End Property
   ''' <summary>
   ''' No bounds check is made, so index must be between 0 and the index property.
   ''' </summary>
   Default Public Overridable Property Answer(ByVal index As Integer) As Answer
      Get
         Answer = m_answer(index)
      End Get
      Set(ByVal Value As Answer)
         m_answer(index) = Value
      End Set
   End Property
   Public Overridable Property AnswerText(ByVal index As Integer) As String
      Get
         AnswerText = m_answer(index).QText
      End Get
      Set(ByVal Value As String)
         m_answer(index).QText = Value
      End Set
   End Property
   Public Overridable Property AnswerNext(ByVal index As Integer) As Integer
      Get
         AnswerNext = m_answer(index).QNext
      End Get
      Set(ByVal Value As Integer)
         m_answer(index).QNext = Value
      End Set
   End Property
   Public Overridable Property AnswerValue(ByVal index As Integer) As String
      Get
         AnswerValue = m_answer(index).AValue
      End Get
      Set(ByVal Value As String)
         m_answer(index).AValue = Value
      End Set
   End Property
   Public Overridable Property AnswerHeight(ByVal index As Integer) As Integer
      Get
         AnswerHeight = m_answer(index).AHeight
      End Get
      Set(ByVal Value As Integer)
         m_answer(index).AHeight = Value
      End Set
   End Property
   Public Property CheckBox() As Boolean
      Get
         CheckBox = m_CheckBox
      End Get
      Set(ByVal Value As Boolean)
         m_CheckBox = Value
      End Set
   End Property
   Public Property PageBrk() As Boolean
      Get
         PageBrk = m_PageBrk
      End Get
      Set(ByVal Value As Boolean)
         m_PageBrk = Value
      End Set
   End Property
   Public Property AdminPage() As Boolean
      Get
         AdminPage = m_AdminPage
      End Get
      Set(ByVal Value As Boolean)
         m_AdminPage = Value
      End Set
   End Property
   Public Property Page() As Integer
      Get
         Page = m_Page
      End Get
      Set(ByVal Value As Integer)
         m_Page = Value
      End Set
   End Property
   Public Property SectionHeader() As Integer
      Get
         SectionHeader = m_SecHdr
      End Get
      Set(ByVal Value As Integer)
         m_SecHdr = Value
      End Set
   End Property
   ''' <summary>
   ''' The result depends on QType, and a kind not listed leaves it unset.
   ''' </summary>
   Public ReadOnly Property screenHeight()
      Get
			' This gets the height in pixels of the question object.
			Dim QA As Integer
			Select Case QType
				Case QType.SectionHeader
					screenHeight = m_QHeight + 12	' 12 for underline
				Case QType.Label
					screenHeight = m_QHeight + 24
				Case QType.MultipleChoiceChooseOne
					screenHeight = Height + 12
               ' Each answer adds its height plus a 6-pixel gap. For example, Height 20 with
               ' answers of 15 and 18 gives 20+12+21+24 = 77.
               For QA = 1 To m_index
                  screenHeight = screenHeight + m_answer(QA).AHeight + 6
               Next
				Case QType.MultipleChoiceChooseMultiple
					screenHeight = Height + 12
               For QA = 1 To m_index
                  screenHeight = screenHeight + m_answer(QA).AHeight + 6
               Next
				Case QType.MatrixColumnHeader
					screenHeight = m_QHeight + 12
				Case QType.TrueFalse
					screenHeight = Height + 30
				Case QType.List
					screenHeight = Height + 48
				Case QType.FillIn
					screenHeight = Height + 48
			End Select
		End Get
	End Property
   Public Property LogicQ() As Integer
      Get
         LogicQ = m_LogicQ
      End Get
      Set(ByVal Value As Integer)
         m_LogicQ = Value
      End Set
   End Property
	Public Property LogicCompare() As String
		Get
			LogicCompare = m_LogicCompare
		End Get
		Set(ByVal Value As String)
			m_LogicCompare = Value
		End Set
	End Property
   Public Property LogicConst() As String
      Get
         LogicConst = m_LogicConst
      End Get
      Set(ByVal Value As String)
			m_LogicConst = Value
      End Set
   End Property
	Public Property LogicPrompt() As String
		Get
			LogicPrompt = m_LogicPrompt
		End Get
		Set(ByVal Value As String)
			m_LogicPrompt = Value
		End Set
	End Property
   Public Sub New(ByVal QID As String, ByVal NextQ As Integer)
		Me.QID = QID
		m_Sound = New Sound("")
		Text = ""
		QType = QType.Label
		m_CheckBox = False
		m_AdminPage = False
		m_PageBrk = False
		' A new question starts with two slots, 0 and 1, and both point to NextQ.
		m_index = 1
      m_QHeight = 0
      m_DefaultAnswer = ""
      Dim QA As Integer
      ReDim m_answer(1)
      For QA = 0 To 1
         m_answer(QA) = New Answer(NextQ)
      Next QA
		m_LogicCompare = ""
      m_LogicQ = -1
      ' Starting at "0" lets CompareTo's numeric path add zero to DefaultAnswer unless a constant
      ' is set.
      m_LogicConst = "0"
      m_LogicPrompt = ""
   End Sub
   Public Sub SetEqualTo(ByRef question As Question)
      Dim QA As Integer
      QID = question.QID
      QType = question.QType
      Text = question.Text
      QNumber = question.QNumber
      m_QHeight = question.Height
      m_DefaultAnswer = question.DefaultAnswer
      ' Setting index first makes the array as large as the source's before the loop below copies
      ' slots 0 to m_index.
      index = question.index
      ' A fresh Sound is made from the source's name, so the two questions do not share one
      ' object.
      m_Sound = New Sound(question.SoundName)
      For QA = 0 To m_index
			' Each answer is copied into this question's own Answer through Answer.SetEqualTo.
			m_answer(QA).SetEqualTo(question.m_answer(QA))
      Next QA
      m_CheckBox = question.CheckBox
      m_AdminPage = question.AdminPage
      m_PageBrk = question.PageBrk
      m_Page = question.Page
      m_SecHdr = question.SectionHeader
      m_LogicCompare = question.LogicCompare
      m_LogicQ = question.LogicQ
		m_LogicConst = question.LogicConst
      m_LogicPrompt = question.LogicPrompt
   End Sub
   Public Overrides Function ToString() As String
		' The result has the form QID(type)-Text. " /sound:name" is added only when a sound name
		' is set.
		ToString = QID & "(" & QType & ")-" & Text
		If m_Sound.fName <> "" Then
			ToString += " /sound:" & m_Sound.fName
		End If
   End Function
   Public Function Play() As Integer
      Play = m_Sound.Play()
   End Function
   Public Function PlayNoStop() As Integer
      PlayNoStop = m_Sound.PlayNoStop()
   End Function
   Public Function QuePlay() As Integer
      QuePlay = m_Sound.QuePlay()
   End Function
   Public Sub StopPlay()
      m_Sound.StopPlay()
   End Sub
   Public Overridable Function CompareTo(ByVal [string] As String) As Integer
      Dim intCompare As Integer
      ' When both values are numeric, the argument is compared with DefaultAnswer plus LogicConst.
      ' For example, "7" against default "5" and constant "2" gives 0, and "8" gives 1.
      If (IsNumeric([string]) And IsNumeric(m_DefaultAnswer)) Then
			If (CType([string], Double) = CType(m_DefaultAnswer, Double) + CType(m_LogicConst, Double)) Then
            intCompare = 0
			ElseIf ((CType([string], Double) > CType(m_DefaultAnswer, Double) + CType(m_LogicConst, Double))) Then
            intCompare = 1
         Else
            intCompare = -1
         End If
      Else
         ' For other kinds, a match means the argument appears anywhere inside DefaultAnswer. For
         ' example, default "abc" with "b" gives 0, and with "x" gives 1.
         If (QType <> QType.MultipleChoiceChooseMultiple) Then
            If (InStr(m_DefaultAnswer, [string]) > 0) Then
               intCompare = 0
            Else
               intCompare = 1
            End If
         Else
				' Multiple-choice-multiple needs an exact ordinal-style string comparison, so it
				' returns -1, 0 or 1 by sort order.
				intCompare = m_DefaultAnswer.CompareTo([string])
         End If
      End If
      CompareTo = intCompare
   End Function
End Class
