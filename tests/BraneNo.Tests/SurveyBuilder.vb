''' <summary>
''' Writes survey (.svy), preload (.adm) and resume (temp.tsv) files in the layouts that frmMain
''' reads, from the program's own Question class. Each answer's value is its position, and each
''' answer leads on to the next question unless a test sets AnswerNext.
''' </summary>
Public Class SurveyBuilder
    Public ReadOnly Questions As New List(Of Question)
    Public Title As String = "Test survey"

    Public Function Add(ByVal qid As String, ByVal type As QType, ByVal text As String, ByVal ParamArray answers() As String) As Question
        Dim q As New Question(qid, Questions.Count + 1)
        q.QType = type
        q.Text = text
        q.Height = 16
        If answers.Length > 1 Then q.index = answers.Length
        For i As Integer = 1 To answers.Length
            q.AnswerText(i) = answers(i - 1)
            q.AnswerValue(i) = CStr(i)
            q.AnswerHeight(i) = 16
        Next
        Questions.Add(q)
        Return q
    End Function

    Public Sub Write(ByVal path As String)
        Using w As New BinaryWriter(File.Create(path))
            w.Write("SEDCA.1.7")
            w.Write(Title)
            w.Write(Questions.Count)
            For Each q As Question In Questions
                w.Write(q.QID)
                w.Write(q.Text)
                w.Write(q.SoundName)
                w.Write(CInt(q.QType))
                w.Write(q.CheckBox)
                w.Write(q.AdminPage)
                w.Write(q.PageBrk)
                w.Write(q.Height)
                w.Write(q.DefaultAnswer)
                w.Write(q.index)
                For a As Integer = 0 To q.index
                    w.Write(q.AnswerText(a))
                    w.Write(q.AnswerNext(a))
                    w.Write(q.AnswerValue(a))
                    w.Write(q.AnswerHeight(a))
                Next
            Next
            For n As Integer = 1 To Questions.Count
                If Questions(n - 1).LogicQ >= 0 Then
                    w.Write(n)
                    w.Write(Questions(n - 1).LogicQ)
                    w.Write(Questions(n - 1).LogicCompare)
                    w.Write(Questions(n - 1).LogicConst)
                    w.Write(Questions(n - 1).LogicPrompt)
                End If
            Next
        End Using
    End Sub

    ''' <summary>
    ''' One value for each answerable question of the admin pages, in order; a fill-in's value is
    ''' its text.
    ''' </summary>
    Public Shared Sub WritePreload(ByVal path As String, ByVal survey As SurveyBuilder, ByVal ParamArray values() As String)
        Dim v As Integer = 0
        Using w As New BinaryWriter(File.Create(path))
            For Each q As Question In survey.Questions
                If Not q.AdminPage Then Exit For
                If q.QType <> QType.Label And q.QType <> QType.SectionHeader And q.QType <> QType.MatrixColumnHeader Then
                    w.Write(q.QID)
                    w.Write(values(v))
                    v += 1
                End If
            Next
        End Using
    End Sub

    ''' <summary>
    ''' A resume file as QuickSave leaves it when page nextPage opens at question nextQuestion:
    ''' the questions before it answered as given, on page 1.
    ''' </summary>
    Public Sub WriteResume(ByVal path As String, ByVal surveyPath As String, ByVal nextQuestion As Integer, ByVal nextPage As Integer)
        Using w As New BinaryWriter(File.Create(path))
            w.Write(surveyPath)
            w.Write("none")
            w.Write(Questions.Count)
            For n As Integer = 1 To Questions.Count
                Dim q As Question = Questions(n - 1)
                w.Write(q.QID)
                w.Write(If(q.DefaultAnswer = "", " ", q.DefaultAnswer))
                w.Write(If(n < nextQuestion, 1, 0))
                w.Write(0)
                w.Write(q.index)
                w.Write(q.index)
                For a As Integer = 0 To q.index
                    w.Write(q.AnswerText(a))
                    w.Write(q.AnswerValue(a))
                Next
            Next
            For Each counter As Integer In New Integer() {nextQuestion, nextQuestion, 1, 1, 1, 1, nextPage, 1, 1, 1, 1, 0, 1}
                w.Write(counter)
            Next
        End Using
    End Sub
End Class
