Public Class SurveyTests

    Private Shared Function EveryKind() As SurveyBuilder
        Dim svy As New SurveyBuilder()
        svy.Add("FRUIT", QType.MultipleChoiceChooseOne, "Do you like fruit?", "Yes", "No")
        svy.Add("KINDS", QType.MultipleChoiceChooseMultiple, "Which do you eat?", "Apples", "Pears", "Plums")
        svy.Add("SKY", QType.TrueFalse, "The sky is blue.", "True", "False", "Not sure")
        svy.Add("COLOUR", QType.List, "Pick a colour", "Red", "Green", "Blue")
        svy.Add("NAME", QType.FillIn, "Your name?").AnswerValue(0) = "10"
        svy.Add("BYE", QType.Label, "Thank you.")
        Return svy
    End Function

    <Fact>
    Public Sub EveryKindOfAnswerIsKeptThroughBackAndReachesTheResults()
        Ui.Run(Sub()
                   Dim run As New Interview()
                   run.Begin(EveryKind())
                   run.Choose(1, "1")
                   run.Choose(2, "1", "3")
                   run.NextPage()
                   run.Choose(3, "2")
                   run.Control(Of QListBox)(4).SelectedIndex = 2
                   run.Fill(5, "Ann")
                   run.BackPage()
                   Assert.True(CType(run.Choice(1, "1"), RadioButton).Checked)
                   Assert.True(CType(run.Choice(2, "3"), CheckBox).Checked)
                   Assert.False(CType(run.Choice(2, "2"), CheckBox).Checked)
                   run.NextPage()
                   Assert.True(CType(run.Choice(3, "2"), RadioButton).Checked)
                   Assert.Equal(2, run.Control(Of QListBox)(4).SelectedIndex)
                   Assert.Equal("Ann", run.Control(Of QTextBox)(5).Text)
                   run.NextPage()
                   Assert.Equal("Results Saved", Ui.Messages(Ui.Messages.Count - 1))
                   Assert.Equal("FRUIT,KINDS,SKY,COLOUR,NAME,", run.Results()(1))
                   Assert.Equal("1,'1|3|',2,'3','Ann',", run.Results()(2))
               End Sub)
    End Sub

End Class
