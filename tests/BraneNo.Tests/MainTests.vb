Public Class MainTests

    <Fact>
    Public Sub KeycodeUnlocksTheMainWindowWithItsLogo()
        Ui.Run(Sub()
                   Dim run As New Interview()
                   Ui.Codes.Enqueue("1234")
                   run.Start()
                   Assert.True(run.Main.Visible)
                   Assert.True(EnterKey)
                   Assert.Equal(New Size(78, 78), run.Main.pbxLogo.Image.Size)
               End Sub)
    End Sub

End Class
