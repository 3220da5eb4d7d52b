''' <summary>
''' Holds the program's shared state as public module fields, so any code can read and change them
''' without qualification. They cover survey and file settings, arrays of Question records,
''' current-position counters, a log file stream and writer, and a matrix stack. Only some fields
''' have initial values; arrays and object fields start as Nothing until assigned.
''' </summary>
Public Module Globals

    Public bolAdminPage As Boolean = True
    Public bolFileOpen, bolTraceLog, bolDeactivateBack, bolBtnBack, bolSupQNum As Boolean
    Public SurveyFile As String
    Public AdminPreloadFile As String
    Public CurrentQuestion As Integer

    Public hwnd As IntPtr
    Public SurveyTitle As String
    Public intQuestions As Integer
    Public SurveyQ() As Question
    Public ConflictQ() As Question
    Public intConflictQ As Integer = 0
    Public intAnswers() As Integer
    Public bolLoop As Boolean = False
    Public strKeycode As String = ""
    Public strTargetcode As String = "9999"
    Public lowButton, highButton, SectionHeader, scrnTop, scrnMax As Integer
    Public EnterKey As Boolean = False
    'Controls location in panels
    Public CurrentNumber, CurrentPanel, CurrentQ, CurrentLabel As Integer
    Public CurrentMatrix, CurrentButton, CurrentCheckBox, CurrentPage, CurrentFillin As Integer
    Public CurrentListBox, CurrentTF, HighQ, CurrentSound, SoundResult As Integer

    Public prtQID As Boolean
    Public storagePath As String
    Public WavPath, appPath, strSkipped As String
    Public fsLog As System.IO.FileStream
    Public wLog As System.IO.StreamWriter
    Public FillinGotFocus As Boolean
    Public intLastMatrixHeader As Integer
    Public hCenter, vCenter As Integer

    Public intMatrixStack As Stack

End Module
