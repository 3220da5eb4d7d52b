Public Class HTMLlabelTests

    <Fact>
    Public Sub WordsKeepTheirSpacesWhenTheLineIsLaidOut()
        Ui.Run(Sub()
                   Dim font As New Font("Tahoma", 9, FontStyle.Bold)
                   Dim words As Single
                   Using g As Graphics = Graphics.FromImage(New Bitmap(10, 10))
                       words = g.MeasureString("How", font).Width + g.MeasureString("old", font).Width
                   End Using
                   Dim label As New HTMLlabel()
                   label.Width = CInt(words) + 2
                   label.Text = "<b>How old</b>"
                   Assert.True(label.LayoutHeight > font.Height * 1.5, "the space after How is measured, so old wraps")
               End Sub)
    End Sub

    <Fact>
    Public Sub EachLineEndIsOneLineAndALongerTagIsSkippedWhole()
        Ui.Run(Sub()
                   Dim font As New Font("Tahoma", 9)
                   For Each lineEnd As String In New String() {vbLf, vbCrLf}
                       Dim lines As New HTMLlabel()
                       lines.Text = "one" & lineEnd & "two"
                       Assert.InRange(lines.LayoutHeight, font.Height * 1.5, font.Height * 2.5)
                   Next
                   Dim label As New HTMLlabel()
                   label.Width = CInt(Measure(font, "How", "old")) + 2
                   label.Text = "How<br>old"
                   Assert.True(label.LayoutHeight < font.Height * 1.5, "br is skipped whole, so old follows How on its line")
               End Sub)
    End Sub

    <Fact>
    Public Sub EachTextIsDrawnFromRegularAndAnUnclosedBoldStaysBold()
        Ui.Run(Sub()
                   Dim font As New Font("Tahoma", 9)
                   Dim label As New HTMLlabel()
                   label.Width = CInt(Measure(font, "How", " ", "old")) + 2
                   label.Text = "<b>How old"
                   Assert.True(label.LayoutHeight > font.Height * 1.5, "bold words are wider, so old wraps")
                   label.Text = "How old"
                   Assert.True(label.LayoutHeight < font.Height * 1.5, "the next text starts regular and fits")
               End Sub)
    End Sub

    ''' <summary>The width of the items one after another, each measured as HTMLlabel measures it.</summary>
    Private Shared Function Measure(ByVal font As Font, ByVal ParamArray items() As String) As Single
        Using g As Graphics = Graphics.FromImage(New Bitmap(10, 10))
            Return items.Sum(Function(item) g.MeasureString(item, font, New PointF(0, 0), New StringFormat(StringFormatFlags.MeasureTrailingSpaces)).Width)
        End Using
    End Function

End Class
