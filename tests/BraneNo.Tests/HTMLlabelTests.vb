''' <summary>
''' Lays out short HTML strings in an HTMLlabel and checks the label's height. One test checks that
''' the space between words is measured. The other checks that a bare LF and a CRLF each start
''' exactly one new line.
''' </summary>
Public Class HTMLlabelTests

    <Fact>
    Public Sub WordsKeepTheirSpacesWhenTheLineIsLaidOut()
        Ui.Run(Sub()
                   Dim font As New Font("Tahoma", 9, FontStyle.Bold)
                   Dim words As Single
                   Using g As Graphics = Graphics.FromImage(New Bitmap(10, 10))
                       ' The width sums "How" and "old" without the space between them. With only
                       ' 2 pixels added, "old" can stay on the first line only if the space is
                       ' dropped.
                       words = g.MeasureString("How", font).Width + g.MeasureString("old", font).Width
                   End Using
                   Dim label As New HTMLlabel()
                   label.Width = CInt(words) + 2
                   label.Text = "<b>How old</b>"
                   Assert.True(label.LayoutHeight > font.Height * 1.5, "the space after How is measured, so old wraps")
               End Sub)
    End Sub

    <Fact>
    Public Sub EachLineEndStartsOneNewLine()
        Ui.Run(Sub()
                   Dim font As New Font("Tahoma", 9)
                   For Each lineEnd As String In New String() {vbLf, vbCrLf}
                       Dim lines As New HTMLlabel()
                       lines.Text = "one" & lineEnd & "two"
                       ' One line end gives two lines. The range of 1.5 to 2.5 font heights
                       ' rejects a single line, and it also rejects three lines, which a CRLF
                       ' counted as two breaks would give.
                       Assert.InRange(lines.LayoutHeight, font.Height * 1.5, font.Height * 2.5)
                   Next
               End Sub)
    End Sub

End Class
