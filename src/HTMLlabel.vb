''' <summary>
''' Panel that draws its Text word by word in Tahoma 9 and honours &lt;b&gt;, &lt;i&gt;, &lt;u&gt;
''' and their closing tags. Text is parsed into two parallel queues, one of items and one of their
''' FontStyle, and each paint consumes both.
''' </summary>
Public Class HTMLlabel

    Inherits Panel

    Private _source As String
    Private _style As System.Drawing.FontStyle
    Private temp As New System.Text.StringBuilder
    Private itemText As String
    Private _start As Integer
    Private y, x As Single, itemSize As SizeF
    Private _LayoutHeight As Single
    Private SourceCollection As New Queue
    Private SourceFormat As New Queue

    ''' <summary>
    ''' Off-screen surface for CalcLayout. It is used only to measure the wrapped height before the
    ''' control is shown.
    ''' </summary>
    Private bmp As New Bitmap(240, 320)
    Private bmpGraphics As Graphics = Graphics.FromImage(Me.bmp)
    Dim gsize As Rectangle = New Rectangle(0, 0, 240, 320)
    Dim egraph As New PaintEventArgs(bmpGraphics, gsize)
    Private mdraw As Boolean = False


    ''' <summary>
    ''' DoEvents first lets pending paints run, so the height reflects the latest layout.
    ''' </summary>
    Public ReadOnly Property LayoutHeight() As Integer
        Get
            System.Windows.Forms.Application.DoEvents()
            Return CInt(Me._LayoutHeight)
        End Get
    End Property

    ' bug - sets wrong panel to the correct width for some reason, when panel[x+1].width=x on create or on assign
    Public Shadows Property Width() As Integer
        Get
            Return MyBase.Width
        End Get
        Set(ByVal Value As Integer)
            MyBase.Width = Value
        End Set
    End Property


    Public Sub New()
        MyBase.New()
        Me._source = ""
    End Sub

    ' Now able to handle left to right drawing - has still to handle back to left.
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)

        Dim lFont As New System.Drawing.Font("Tahoma", 9, System.Drawing.FontStyle.Regular)
        Dim lbrush As New System.Drawing.SolidBrush(Me.ForeColor) 'forecolor can be set on the main panel now
        Dim lFormat As New StringFormat(StringFormatFlags.MeasureTrailingSpaces)
        Dim oldStyle As System.Drawing.FontStyle

        'Each time we redraw, we reset our x and y
        x = 0
        y = 0


        ' Painting empties the queues, so a later paint parses Text again here.
        If (Me.SourceCollection.Count = 0) And (Me.Text.Length > 0) Then
            Me.SourceChanged()
        End If
        ' lFont starts regular, so the first item's style is compared with that.
        Me._style = System.Drawing.FontStyle.Regular

        'Here we actually draw the results
        While (SourceCollection.Count > 0)
            itemText = SourceCollection.Dequeue() 'get the next word/item
            ' FontStyle is a set of flags: Bold 1, Italic 2, Underline 4. A new Font is created
            ' only when an item's style differs from the previous item's.
            oldStyle = Me._style
            Me._style = SourceFormat.Dequeue() 'get the format for that item.
            If oldStyle <> Me._style Then
                lFont.Dispose()
                lFont = New System.Drawing.Font("Tahoma", 9, Me._style) 'style has changed so we need a new font
            End If
            If itemText.Length > 0 Then
                itemSize = e.Graphics.MeasureString(itemText, lFont, New PointF(0, 0), lFormat) 'get the size, with the space after the word
                ' A word that will not fit starts a new line. Example: at x 200 on a 240-wide
                ' label, a 50-pixel word moves to x 0, one line lower.
                If (x + itemSize.Width) > Me.Width Then 'news the space
                    x = 0 'flag a mew line
                    y += itemSize.Height 'move onto the next line
                    itemText = LTrim(itemText) 'no point having white space at the start of the line
                    Me._LayoutHeight = y + itemSize.Height 'set out height for the outer control
                ElseIf itemText = vbCr Then 'create a new line and moce down
                    ' A lone cr can measure two lines high; the break is one line, as high as a space.
                    itemSize = New SizeF(0, e.Graphics.MeasureString(" ", lFont, New PointF(0, 0), lFormat).Height)
                    x = 0
                    y += itemSize.Height
                    Me._LayoutHeight = (y + itemSize.Height)
                End If
                e.Graphics.DrawString(itemText, lFont, lbrush, x, y) 'actually draw the word/item
            End If
            x += itemSize.Width 'track left-right position

        End While
        lFont.Dispose() : lbrush.Dispose() : lFormat.Dispose()

        ' If nothing wrapped or broke, the height is one line, measured from the last item.
        If Me._LayoutHeight = 0 Then Me._LayoutHeight = itemSize.Height 'they asked for the height before any left right drawing - we are probably 1 line - set height to a line.
    End Sub

    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaintBackground(e)
    End Sub

    ''' <summary>
    ''' Returns the next item: a word, a single space, a single vbCr, or an empty builder at the
    ''' end. Each space is its own item, so two spaces give two items.
    ''' </summary>
    Private Function parse() As System.Text.StringBuilder
        'this has to work out what the next word/time will be
        'we put the next item onto an arrayqueue of items to draw
        'we also ignore tags and modify hte reulting font style
        'we also give back a 1 char item for a line break

        Dim nextch As Char
        Dim cr As Char = vbCr
        Dim lf As Char = vbLf

        Dim temp As New System.Text.StringBuilder
        If Me._source.Length = 0 Then parse = temp : Exit Function
        While (temp.Length = 0) And (_start <= (Me._source.Length - 1)) 'if we have found nothing yet, and we still have more to looka t
            nextch = Me._source.Chars(_start) 'next char in the stream

            'ignore tag chars and set the string style
            While nextch.Equals("<"c)
                ' GetTag moves nextch to the character after '>', so back-to-back tags are all
                ' consumed in this loop.
                Me.GetTag(nextch)
            End While

            'loop, gather, loop, exit gather a word-ish or number-ish
            While (Not nextch.Equals("<"c)) And (Not nextch.Equals(" "c)) And (Not nextch.Equals(cr)) And (Not nextch.Equals(lf))
                If Not IsNothing(nextch) Then
                    temp.Append(nextch)  'build it
                End If
                Me._start += 1  'next char
                ' _source is a copy of Text, so the two lengths match. A word that ends the text
                ' is returned here without looking any further.
                If _start >= Me.Text.Length Then
                    Return temp ' we must have come to the end of a stream
                End If
                nextch = Me._source.Chars(_start)
            End While 'end of word-ish or number-ish

            'gather a line break
            If nextch.Equals(cr) Or nextch.Equals(lf) Then
                If temp.Length > 0 Then Return temp ' the word first; the line break is the next item
                Me._start += 1
                ' A Windows line ending, cr then lf, is one line break.
                If nextch.Equals(cr) And Mid(Me._source, Me._start + 1, 1) = vbLf Then Me._start += 1
                temp = temp.Append(cr)
                Return temp ' line break item
            End If
            'gather a spaces
            If nextch.Equals(" "c) Then ' there could be more than one space in a row - we want to even those out.
                Me._start += 1
                temp = temp.Append(" ")
                Return temp '1 space item
            End If 'end of spaces

            ' we have picked up something and can exit.
            If temp.Length > 0 Then Return temp
        End While 'we are still searching for a word and have not come to the end yet

        Return temp
    End Function

    ''' <summary>
    ''' Entered with ch on '&lt;'. Styles are added and subtracted rather than OR-ed:
    ''' &lt;b&gt;&lt;i&gt; gives 3, then &lt;/i&gt; gives 1. Any other tag name resets the style to
    ''' Regular. Leaves ch on the first character after '&gt;'.
    ''' </summary>
    Private Function GetTag(ByRef ch As Char) As Char
        Me.IgnoreWhitespace(ch)

        If ch = "/"c Then
            Me._start += 1
            ch = Me._source.Chars(_start)
            Select Case ch
                Case "B"c, "b"c
                    Me._style -= 1
                Case "I"c, "i"c
                    Me._style -= 2
                Case "U"c, "u"c
                    Me._style -= 4
                Case Else
                    Me._style = 0
            End Select
        Else
            Select Case ch
                Case "B"c, "b"c
                    Me._style += 1
                Case "I"c, "i"c
                    Me._style += 2
                Case "U"c, "u"c
                    Me._style += 4
                Case Else
                    Me._style = 0
            End Select
        End If

        Me.IgnoreWhitespace(ch)
        ' A longer name, such as br, is none of b, i or u: like any other tag it resets the style,
        ' and the rest of it is skipped.
        Do While ch <> ">"c And ch <> Chr(0) And Me._start < (Me._source.Length - 1)
            Me._style = 0
            Me.IgnoreWhitespace(ch)
        Loop
        If ch = ">"c Then
            Me._start += 1
            ch = Me._source.Chars(_start)
        End If

        Return ch

    End Function

    ''' <summary>
    ''' Always advances at least one character, then keeps skipping spaces while at least two
    ''' characters remain.
    ''' </summary>
    Private Sub IgnoreWhitespace(ByRef ch As Char)
        ' grab a char from the source stream until it is not a space
        Do
            Me._start += 1
            ch = Me._source.Chars(_start)
        Loop While (ch.Equals(" "c) And (_start < (Me._source.Length - 2)))

        ' A '>' in the last position becomes Chr(0), so GetTag does not step past the end of the
        ' source.
        If ((Me._start = (Me._source.Length - 1)) And ch.Equals(">"c)) Then
            ch = Chr(0)
        End If

    End Sub

    ''' <summary>
    ''' Invalidate followed by DoEvents repaints at once, wrapping the text to the new width.
    ''' </summary>
    Protected Overrides Sub OnResize(ByVal e As System.EventArgs)
        'Set control to redraw
        MyBase.Invalidate()
        System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Does nothing while items are still queued, so callers must clear both queues first. Parsing
    ''' starts from the Regular style.
    ''' </summary>
    Public Sub SourceChanged()

        If Me.SourceCollection.Count > 0 Then Exit Sub
        'place items in a cueue to be drawn
        Me._start = 0
        Me._style = System.Drawing.FontStyle.Regular
        Do
            Me.temp = Me.parse() ' get the previous or next item
            itemText = temp.ToString
            If itemText.Length > 0 Then ' only add if we found a new item
                Me.SourceCollection.Enqueue(itemText)  'this is what was found
                Me.SourceFormat.Enqueue(_style) 'this is the items style
            End If

        Loop While Me._start <= (Me._source.Length - 1)

    End Sub

    Protected Overrides Sub OnTextChanged(ByVal e As System.EventArgs)
        ' Empty Text is ignored, so the previous items and height stay in place.
        If Me.Text.Length > 0 Then
            'We have to reset the source and re-source and lay things out.
            Me._source = Me.Text 'set the source equal to the text
            Me.SourceCollection.Clear() 'prepare for reparse
            Me.SourceFormat.Clear()
            Me._LayoutHeight = 0 'resest the height ready for the re draw
            SourceChanged()     'parse the string into items to draw
            Me.CalcLayout() 'prepare to draw - create the rectangle and draw it onto the bitmap image.
        End If

    End Sub

    ''' <summary>
    ''' Runs OnPaint against the bitmap so _LayoutHeight is known before the control is displayed.
    ''' This drains the queues, and the next real paint rebuilds them.
    ''' </summary>
    Private Sub CalcLayout()

        Me.gsize = New Rectangle(Me.Left, 0, 240, Me.Width)          'graphic region - width equel to that of the panel
        Me.egraph = New PaintEventArgs(Me.bmpGraphics, Me.gsize)    ' creat e the graphics info - graphic region info + bitmap image to draw in
        Me.OnPaint(Me.egraph)                                    ' do the drawing into the bitmap in memory - or get callers what it takes to layout the text by word/item

    End Sub
End Class
