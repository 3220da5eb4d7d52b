' Shared enumerations: anchor sides, named integer values in Constants, question kinds, hot-key
' modifiers, comparison operators and hardware key codes.
Imports System
Imports System.Windows.Forms
Public Enum AnchorType
   Top
   Bottom
   Left
   Right
   Inside
End Enum
Public Enum Constants
   Number = 40
   Button = 20
   Prompt = 120
   LineSpacing = 30
   Left = 6
   Spacer = 4
   PanelSpacer = 25
   PanelWidth = 227
End Enum
Public Enum QType
   SectionHeader
   Label
   MultipleChoiceChooseOne
	MultipleChoiceChooseMultiple
   MatrixColumnHeader
	TrueFalse
	List
	FillIn
End Enum
''' <summary>
''' Each modifier is a separate bit, so several combine with Or; for example, Alt Or Shift is
''' &amp;H5.
''' </summary>
Public Enum KeyModifiers
   None = &H0
   Alt = &H1
   Control = &H2
   Shift = &H4
   Windows = &H8
   Modkeyup = &H1000
End Enum
Public Enum OperationType
	GreaterThan
	GreaterThanOrEqualTo
	LessThan
	LessThanOrEqualTo
	EqualTo
	NotEqualTo
	IsIn
	NotIn
End Enum
Public Enum KeysHardware
   Hardware1 = &HC1
   Hardware2 = &HC2
   Hardware3 = &HC3
   Hardware4 = &HC4
   Hardware5 = &HC5
   Hardware6 = &HC6
   Hardware7 = &HCA
End Enum
