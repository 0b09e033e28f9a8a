Namespace Seldevio.Calbevio.Suitcheck
''' <summary>
''' A PictureBox that draws one Parameter's pressure trace from a DataStore against a grid and a low
''' alarm line, with an on-screen cursor readout and a printable layout.
''' </summary>
Public Class Graph
    Inherits System.Windows.Forms.PictureBox

    ''' <summary>
    ''' The number of fonts available for painting
    ''' </summary>
    Private Const NUMBER_OF_FONTS As Integer = 7

    Private _normal As System.Drawing.Bitmap
    Private _alarm As System.Drawing.Bitmap
    ''' <summary>
    ''' The associated data store
    ''' </summary>
    Private _dataStore As DataStore
    ''' <summary>
    ''' The pressure to plot
    ''' </summary>
    Private _parameter As Parameter
    ''' <summary>
    ''' The upper pressure limit (Pa)
    ''' </summary>
    Private _maxValue As Single
    ''' <summary>
    ''' The lower pressure limit (Pa)
    ''' </summary>
    Private _minValue As Single
    ''' <summary>
    ''' The low pressure alarm limit (Pa)
    ''' </summary>
    Private _alarmLow As Single
    ''' <summary>
    ''' The maximum number of samples
    ''' </summary>
    Private _maxSamples As Integer
    Private _paintingEnabled As Boolean
    ''' <summary>
    ''' The formatting string for the values on the y-axis
    ''' </summary>
    Private _formatString As String
    ''' <summary>
    ''' The baseline margin around the graph
    ''' </summary>
    Private _marginWidth As Integer
    ''' <summary>
    ''' The number of rows of the grid
    ''' </summary>
    Private _numRows As Integer
    ''' <summary>
    ''' The number of columns of the grid
    ''' </summary>
    Private _numColumns As Integer
    ''' <summary>
    ''' The font used to draw the graph
    ''' </summary>
    Private _graphFont As System.Drawing.Font
    ''' <summary>
    ''' The color of the bottom margin line
    ''' </summary>
    Private _bottomMarginColor As System.Drawing.Color
    ''' <summary>
    ''' The color of the left margin line
    ''' </summary>
    Private _leftMarginColor As System.Drawing.Color
    ''' <summary>
    ''' The low pressure alarm limit line color
    ''' </summary>
    Private _alarmLowLineColor As System.Drawing.Color
    ''' <summary>
    ''' The color of the text
    ''' </summary>
    Private _textColor As System.Drawing.Color
    ''' <summary>
    ''' The pressure data plot line color
    ''' </summary>
    Private _plotColor As System.Drawing.Color
    ''' <summary>
    ''' The color of the grid lines
    ''' </summary>
    Private _gridLineColor As System.Drawing.Color
    ''' <summary>
    ''' The color of the background
    ''' </summary>
    Private _backColor As System.Drawing.Color
    ''' <summary>
    ''' The style of the grid lines
    ''' </summary>
    Private _gridLineStyle As System.Drawing.Drawing2D.DashStyle
    ''' <summary>
    ''' The list of fonts available for painting
    ''' </summary>
    Private _fonts As System.Collections.ArrayList
    ''' <summary>
    ''' The x location of the mouse cursor on the plot, -1 if the mouse cursor
    ''' is outside the plot area
    ''' </summary>
    Private _plotMouseX As Integer
    ''' <summary>
    ''' The y location of the mouse cursor on the plot, -1 if the mouse cursor
    ''' is outside the plot area
    ''' </summary>
    Private _plotMouseY As Integer
    ''' <summary>
    ''' The area of the screen that the plot takes up
    ''' </summary>
    Private _plotArea As System.Drawing.Rectangle
    ''' <summary>
    ''' The width of the pressure data plot
    ''' </summary>
    Private _plotWidth As Integer
    ''' <summary>
    ''' The header text to draw on the graph
    ''' </summary>
    Private _header As String
    ''' <summary>
    ''' The first footer text to draw on the graph
    ''' </summary>
    Private _footer1 As String
    ''' <summary>
    ''' The second footer text to draw on the graph
    ''' </summary>
    Private _footer2 As String
    ''' <summary>
    ''' The third footer text to draw on the graph
    ''' </summary>
    Private _footer3 As String
    ''' <summary>
    ''' Holds the lines for the notes
    ''' </summary>
    Private _notesCollection As System.Collections.ArrayList
    ''' <summary>
    ''' The name of the standard being followed for this test
    ''' </summary>
    Private _standardName As String


    ''' <summary>
    ''' Determines if the pass/fail icon has to be shown.
    ''' </summary>
    Private _showPassFailIcon As Boolean = False
    Public Property ShowPassFailIcon() As Boolean
        Get
            Return _showPassFailIcon
        End Get
        Set(ByVal Value As Boolean)
            _showPassFailIcon = Value
            ' Invalidate queues a repaint rather than painting immediately, unlike the Refresh
            ' used by the other setters.
            Invalidate()
        End Set
    End Property
    Private _passed As Boolean = False
    Public WriteOnly Property Passed() As Boolean
        Set(ByVal Value As Boolean)
            _passed = Value
            Invalidate()
        End Set
    End Property

    Public WriteOnly Property DataStore() As DataStore
        Set
            _dataStore = value
            Refresh()
        End Set
    End Property

    Public WriteOnly Property Parameter() As Parameter
        Set
            _parameter = value
            ' The format is rebuilt before the repaint so the labels use the new parameter's
            ' decimal places.
            SetFormatString()
            Refresh()
        End Set
    End Property

    Public WriteOnly Property Notes() As String
        Set
            Dim str As String
            str = value
            ' Each assignment replaces all notes. There is no repaint, because notes appear only
            ' in printed output.
            _notesCollection.Clear()
            Dim lines As String()
            ' Splitting on CR and LF separately turns each CRLF into an empty entry, which the
            ' check below drops along with blank lines.
            lines = str.Split(New Char() {ControlChars.Cr, ControlChars.Lf})
            Dim l As String
            For Each l In lines
                If l <> (ControlChars.Cr & ControlChars.Lf) _
                        AndAlso l <> ControlChars.Cr _
                        AndAlso l <> "" Then
                    _notesCollection.Add(l)
                End If
            Next
        End Set
    End Property

    ''' <summary>
    ''' The header and the three footers are drawn only by PrintGraph; setting them does not
    ''' repaint.
    ''' </summary>
    Public WriteOnly Property Header() As String
        Set
            _header = value
        End Set
    End Property

    Public WriteOnly Property Footer1() As String
        Set
            _footer1 = value
        End Set
    End Property

    Public WriteOnly Property Footer2() As String
        Set
            _footer2 = value
        End Set
    End Property

    Public WriteOnly Property Footer3() As String
        Set
            _footer3 = value
        End Set
    End Property

    ''' <summary>
    ''' Shown above the plot on screen and appended to the header when printing. Takes effect at the
    ''' next draw.
    ''' </summary>
    Public WriteOnly Property StandardName() As String
        Set
            _standardName = value
        End Set
    End Property

    ''' <summary>
    ''' Sets the length of the time axis and the x spacing of readings. It takes effect at the next
    ''' draw and must be at least 2.
    ''' </summary>
    Public WriteOnly Property MaxSamples() As Integer
        Set
            _maxSamples = value
        End Set
    End Property

    Public Sub New()
        ' The resource names must match the embedded bitmaps exactly, or no stream is found.
        _normal = New System.Drawing.Bitmap(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("Graph.Normal.bmp"))
        _alarm = New System.Drawing.Bitmap(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("Graph.Alarm.bmp"))
        _notesCollection = New System.Collections.ArrayList()
        _header = ""
        _footer1 = ""
        _footer2 = ""
        _footer3 = ""
        _paintingEnabled = True
        _maxValue = 1800
        _minValue = 1200
        _alarmLow = 1450
        _maxSamples = 360
        _formatString = "0"
        _marginWidth = 1
        _plotWidth = 2
        _numRows = 10
        _numColumns = 10
        _bottomMarginColor = System.Drawing.Color.Blue
        _leftMarginColor = System.Drawing.Color.Blue
        _alarmLowLineColor = System.Drawing.Color.Red
        _textColor = System.Drawing.Color.Black
        _plotColor = System.Drawing.Color.Green
        _gridLineColor = System.Drawing.Color.LightGray
        _backColor = System.Drawing.Color.White
        _gridLineStyle = System.Drawing.Drawing2D.DashStyle.DashDotDot
        _fonts = New System.Collections.ArrayList(NUMBER_OF_FONTS)
        Dim i As Integer
        ' Seven sizes from 6 to 12 pt, smallest first. SelectAppropriateFont depends on this
        ' ascending order, and NUMBER_OF_FONTS matches the count.
        For i = 6 To 12
            Dim font As System.Drawing.Font = New System.Drawing.Font("Arial", CType(i, Single))
            _fonts.Add(font)
        Next
        ' Starts with the largest font; DrawGraph picks a new one on every draw.
        _graphFont = CType(_fonts(_fonts.Count - 1), System.Drawing.Font)
        ' -1 marks the cursor as outside the plot, so DrawCursor draws nothing.
        _plotMouseX = -1
        _plotMouseY = -1
    End Sub

    Protected Overrides Sub OnMouseLeave(ByVal e As EventArgs)
        MyBase.OnMouseLeave(e)
        _plotMouseX = -1
        _plotMouseY = -1
        Refresh()
    End Sub

    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseMove(e)
        ' Edges count as inside. Stored coordinates are relative to the plot's top-left corner.
        If (e.X >= _plotArea.Left AndAlso e.X <= _plotArea.Right _
 AndAlso e.Y >= _plotArea.Top AndAlso e.Y <= _plotArea.Bottom) Then
            _plotMouseX = e.X - _plotArea.Left
            _plotMouseY = e.Y - _plotArea.Top
        Else
            _plotMouseX = -1
            _plotMouseY = -1
        End If
        Refresh()
    End Sub

    Protected Overrides Sub OnResize(ByVal e As EventArgs)
        MyBase.OnResize(e)
        ' The whole layout depends on the control size, so repaint on every resize.
        Refresh()
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        ' While BeginUpdate is in effect nothing is painted, not even the base PictureBox;
        ' EndUpdate repaints once.
        If _paintingEnabled Then
            MyBase.OnPaint(e)
            DrawGraph(e, False)
        End If
    End Sub

    Private Sub DrawGraph(ByVal e As System.Windows.Forms.PaintEventArgs, _
            ByVal forPrinting As Boolean)
        ' Parameter limits replace the constructor defaults (1800, 1200, 1450) on each draw.
        ' Without a Parameter, the defaults or the last limits read stay in use.
        If Not _parameter Is Nothing Then
            _maxValue = CType(_parameter.MaxValue, Single)
            _minValue = CType(_parameter.MinValue, Single)
            _alarmLow = CType(_parameter.AlarmLow, Single)
        End If

        ' Get the graphic object
        Dim g As System.Drawing.Graphics = e.Graphics
        g.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.AntiAlias
        Dim cliparea As System.Drawing.Rectangle
        If forPrinting Then
            ' Printing lays out within the rectangle PrintGraph passes. Screen painting ignores
            ' e.ClipRectangle and uses the whole client area, so a partial repaint does not shrink
            ' the layout.
            cliparea = e.ClipRectangle
        Else
            cliparea = Me.ClientRectangle
        End If
        ' Takes 1 px off the top and bottom, then _marginWidth off every side.
        cliparea.Inflate(0, -1)
        cliparea.Inflate(-_marginWidth, -_marginWidth)

        ' Divide the available area into the rows and columns of the grid
        Dim rowHeight As Single = CType(cliparea.Height, Single) / CType(_numRows, Single)
        Dim colWidth As Single = CType(cliparea.Width, Single) / CType(_numColumns, Single)

        ' Comes out close to the clip area's width and height; Fix can drop a pixel from float
        ' rounding.
        Dim plotWidth As Integer = CInt(Fix(_numColumns * colWidth))
        Dim plotHeight As Integer = CInt(Fix(_numRows * rowHeight))

        ' Resize the font as big as possible given the size of the graph
        _graphFont = SelectAppropriateFont(plotHeight, plotWidth, g)

        Dim broadestLabelHeight As Single
        Dim broadestLabelWidth As Single
        Dim offsetX As Integer
        Dim offsetY As Integer
        Dim w As Integer
        Dim h As Integer
        Dim tickaccounting As Integer
        Dim clipRegion As System.Drawing.Rectangle

        Dim sf As System.Drawing.SizeF
        ' Get the width of the broadest label horizontally
        sf = g.MeasureString("00000", _graphFont)
        broadestLabelWidth = sf.Width
        ' Get the height of the broadest label vertically
        sf = g.MeasureString(Resource.STR_FORMAT, _graphFont)
        broadestLabelHeight = sf.Height
        ' Set the optimum values for the plot size, taking into account the size of the labels
        offsetX = cliparea.Left
        offsetY = cliparea.Top
        w = plotWidth
        h = plotHeight
        ' Leave room for the labels above and below the plot
        h = h - CInt(Fix(broadestLabelHeight))
        h = h - CInt(Fix(broadestLabelHeight * 2.0F))
        h = h - (CInt(Fix(broadestLabelHeight)) - 2)
        offsetY = offsetY + CInt(Fix(broadestLabelHeight * 2.0F))
        ' Leave room for the labels along the y-axis
        w = w - CInt(Fix(broadestLabelWidth))
        offsetX = offsetX + CInt(Fix(broadestLabelWidth))
        w = w - CInt(Fix(broadestLabelWidth / 2.0F))
        If (forPrinting) Then
            ' Leave room for the notes and footers
            tickaccounting = CInt(Fix(broadestLabelHeight * _notesCollection.Count))
            h = h - tickaccounting
            If (Not String.Equals(_footer1, "")) Then
                h = h - CInt(Fix(broadestLabelHeight * 1.5))
            End If
            If (Not String.Equals(_footer2, "")) Then
                h = h - CInt(Fix(broadestLabelHeight * 1.5))
            End If
            If (Not String.Equals(_footer3, "")) Then
                h = h - CInt(Fix(broadestLabelHeight * 1.5))
            End If
            ' Shift the plot far enough to the left so we have room
            ' for the text on the x-axis
            w = w - CInt(Fix(g.MeasureString("360", _graphFont).Width / 2.0F))
        End If
        ' _plotArea keeps the layout of the last draw, whether painted or printed. Mouse
        ' hit-testing and the cursor readout use it, so after PrintGraph they follow the page
        ' layout until the next screen paint.
        _plotArea = New System.Drawing.Rectangle(offsetX, offsetY, w, h)

        ' Draw the canvas
        DrawBackground(g)
        ' Draw Grid
        DrawGridLines(g)
        ' Draw the margins
        DrawMarginLines(g)
        ' Draw the labels
        DrawAxisLabels(g)
        If (forPrinting) Then
            ' Header, notes and footers
            DrawPrintLabels(g)
        Else
            DrawPassFailIcon(g)
            DrawCursor(g)
            DrawTopLabels(g)
        End If
        ' Restrict all plotting to within the rectangle we've computed
        ' so we don't crowd the labels
        ' accept a 1 pixel overlap
        clipRegion = New System.Drawing.Rectangle(_plotArea.Left, _plotArea.Top, _plotArea.Width + 1, _plotArea.Height + 1)
        ' Labels are drawn before the clip is set because they sit outside _plotArea. The clip is
        ' not reset afterwards, so anything drawn later on this Graphics is clipped too.
        g.SetClip(clipRegion)
        ' Draw the corresponding parameter
        PlotParameter(g)
        ' Draw the low alarm line over top
        PlotAlarmLow(g)
    End Sub

    ''' <summary>
    ''' Prints the graph on the supplied PrintPageEventArgs
    ''' </summary>
    ''' <param name="e">The object containing the PrintPageEventArgs object</param>
    Public Sub PrintGraph(ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        Dim renderer As System.Windows.Forms.PaintEventArgs
        ' MarginBounds is passed as the clip rectangle so the graph is laid out inside the page
        ' margins. It is in hundredths of an inch, so a page drawn in points takes it in points.
        Dim margins As System.Drawing.Rectangle = e.MarginBounds
        If e.Graphics.PageUnit = System.Drawing.GraphicsUnit.Point Then
            margins = New System.Drawing.Rectangle(margins.X * 72 \ 100, margins.Y * 72 \ 100, _
                                                   margins.Width * 72 \ 100, margins.Height * 72 \ 100)
        End If
        renderer = New System.Windows.Forms.PaintEventArgs(e.Graphics, margins)
        DrawGraph(renderer, True)
    End Sub

    ''' <summary>
    ''' Selects the most appropriate font for the supplied graphics object
    ''' and the allowed dimensions
    ''' </summary>
    ''' <param name="allowableHeight">The height available for the font</param>
    ''' <param name="allowableWidth">The width available for the font</param>
    ''' <param name="g">The graphics object on which the font is to fit</param>
    ''' <returns>The largest font that fits</returns>
    Private Function SelectAppropriateFont(ByVal allowableHeight As Integer, _
            ByVal allowableWidth As Integer, _
            ByVal g As System.Drawing.Graphics) As System.Drawing.Font
        ' Start with the lowest font
        Dim currentFont As System.Drawing.Font = CType(_fonts(0), System.Drawing.Font)
        Dim currentFontIndex As Integer
        Dim fontHeight As Single ' Height of a character
        Dim fontWidth As Single ' Width of a label
        ' Tries the largest font first and stops at the first one that fits. A font fits when ten
        ' character heights fit in the height and ten times 1.5 widths of "00000" fit in the
        ' width. If none fits, the loop ends on _fonts(0), the smallest.
        For currentFontIndex = _fonts.Count To 1 Step -1
            currentFont = CType(_fonts(currentFontIndex - 1), System.Drawing.Font)
            Dim sf As System.Drawing.SizeF
            sf = g.MeasureString("0", currentFont)
            fontHeight = sf.Height
            ' The width is truncated to whole pixels before the comparison.
            fontWidth = CInt(Fix(g.MeasureString("00000", currentFont).Width * 1.5))
            If (fontHeight * _numRows < allowableHeight AndAlso fontWidth * _numColumns < allowableWidth) Then
                Exit For
            End If
        Next
        Return currentFont
    End Function

    ''' <summary>
    ''' Begins updating the control by ignoring all attempts to paint
    ''' </summary>
    Public Sub BeginUpdate()
        _paintingEnabled = False
    End Sub

    ''' <summary>
    ''' Ends the update and resumes painting the control content
    ''' </summary>
    Public Sub EndUpdate()
        _paintingEnabled = True
        Refresh()
    End Sub

    ''' <summary>
    ''' Sets the format string used when printing labels along the y-axis,
    ''' according to the decimal places of the current parameter
    ''' </summary>
    Private Sub SetFormatString()
        Dim formatString As String = "0"
        Dim numDecimals As Integer = 0
        If Not (_parameter Is Nothing) Then
            numDecimals = _parameter.DecimalPlaces
        End If
        ' Two decimal places give "0.00"; zero or fewer give "0".
        If (numDecimals > 0) Then
            formatString &= "."
            Dim i As Integer
            For i = 0 To numDecimals - 1
                formatString &= "0"
            Next
        End If
        _formatString = formatString
    End Sub

    ''' <summary>
    ''' Draws the header above the plot and the notes and footers below it
    ''' </summary>
    ''' <param name="g">The Graphics object on which to draw the labels</param>
    Private Sub DrawPrintLabels(ByVal g As System.Drawing.Graphics)
        Using brush As System.Drawing.SolidBrush = New System.Drawing.SolidBrush(_textColor)
            Dim generalLabelHeight As Single
            Dim textpoint As System.Drawing.Point
            Dim y As Integer
            Dim x As Integer
            Dim fullheader As String
            Dim i As Integer
            Dim sf As System.Drawing.SizeF
            sf = g.MeasureString("0", _graphFont)
            generalLabelHeight = sf.Height
            ' The header sits 1.5 label heights above the plot, inside the two heights reserved in
            ' DrawGraph.
            y = _plotArea.Top - CInt(Fix(generalLabelHeight * 1.5))
            x = _plotArea.Left + _plotArea.Width \ 2

            If (Not String.Equals(_header, "")) Then
                fullheader = _header
                If (Not String.Equals(_standardName, "")) Then
                    fullheader = fullheader & Resource.STR_SPACE & _standardName
                End If
                x = x - CInt(Fix(g.MeasureString(fullheader, _graphFont).Width / 2.0F))
                textpoint = New System.Drawing.Point(x, y)
                g.DrawString(fullheader, _graphFont, brush, textpoint)
            End If

            ' The first note is drawn two label heights below the plot, clear of the time labels
            ' at the bottom edge.
            y = _plotArea.Bottom + CInt(Fix(generalLabelHeight))
            For i = 0 To _notesCollection.Count - 1
                y = y + CInt(Fix(generalLabelHeight))
                x = _plotArea.Left + _plotArea.Width \ 2
                x = x - CInt(Fix(g.MeasureString(CStr(_notesCollection(i)), _graphFont).Width / 2.0F))
                textpoint = New System.Drawing.Point(x, y)
                g.DrawString(CStr(_notesCollection(i)), _graphFont, brush, textpoint)
            Next
            If (Not String.Equals(_footer1, "")) Then
                y = y + CInt(Fix(generalLabelHeight * 1.5))
                x = _plotArea.Left + _plotArea.Width \ 2
                x = x - CInt(Fix(g.MeasureString(_footer1, _graphFont).Width / 2.0F))
                textpoint = New System.Drawing.Point(x, y)
                g.DrawString(_footer1, _graphFont, brush, textpoint)
            End If
            If (Not String.Equals(_footer2, "")) Then
                y = y + CInt(Fix(generalLabelHeight * 1.5))
                x = _plotArea.Left + _plotArea.Width \ 2
                x = x - CInt(Fix(g.MeasureString(_footer2, _graphFont).Width / 2.0F))
                textpoint = New System.Drawing.Point(x, y)
                g.DrawString(_footer2, _graphFont, brush, textpoint)
            End If
            If (Not String.Equals(_footer3, "")) Then
                y = y + CInt(Fix(generalLabelHeight * 1.5))
                x = _plotArea.Left + _plotArea.Width \ 2
                x = x - CInt(Fix(g.MeasureString(_footer3, _graphFont).Width / 2.0F))
                textpoint = New System.Drawing.Point(x, y)
                g.DrawString(_footer3, _graphFont, brush, textpoint)
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Draws the pressure and time at the mouse cursor position
    ''' </summary>
    ''' <param name="g">The Graphics object on which to draw the labels</param>
    Private Sub DrawCursor(ByVal g As System.Drawing.Graphics)
        If (_plotMouseX >= 0 AndAlso _plotMouseY >= 0 AndAlso _parameter IsNot Nothing) Then
            Dim yPos As Single
            Dim xPos As Integer
            Dim xPixelIncrement As Single = CType(_plotArea.Width, Single) / CType(_maxSamples - 1, Single)
            Dim yPixelIncrement As Single = (_plotArea.Height / (_maxValue - _minValue))
            ' The reading index under the cursor, using the same spacing that PlotParameter uses.
            xPos = CInt(Fix(_plotMouseX / xPixelIncrement))
            ' Screen y grows downward, so the top edge maps to _maxValue. At 0.5 px per unit, 150
            ' px down reads 1800 - 300 = 1500.
            yPos = _maxValue - (_plotMouseY / yPixelIncrement)
            Dim label As String
            label = "(" & yPos.ToString(_formatString) & _parameter.Units & ", " & xPos.ToString() & Resource.STR_SECONDS_ADGO_BRACKET
            Dim brush As System.Drawing.SolidBrush
            ' The brush is disposed in Finally even if drawing throws.
            brush = New System.Drawing.SolidBrush(_textColor)
            Try
                Dim y As Integer
                Dim x As Integer
                Dim point As System.Drawing.Point
                ' Drawn one text height above the plot and centred horizontally.
                y = CInt(Fix(_plotArea.Top - g.MeasureString(label, _graphFont).Height))
                x = _plotArea.Left + _plotArea.Width \ 2
                x = x - CInt(Fix(g.MeasureString(label, _graphFont).Width / 2.0F))
                point = New System.Drawing.Point(x, y)
                g.DrawString(label, _graphFont, brush, point)
            Finally
                If (Not (brush) Is Nothing) Then
                    CType(brush, System.IDisposable).Dispose()
                End If
            End Try
        End If
    End Sub


    ''' <summary>
    ''' Draws the standard name above the plot.
    ''' </summary>
    ''' <param name="g">The Graphics object on which to draw the labels</param>
    Private Sub DrawTopLabels(ByVal g As System.Drawing.Graphics)
        Using brush As System.Drawing.SolidBrush = New System.Drawing.SolidBrush(_textColor)
            If (Not String.Equals(_standardName, "")) Then
                ' Drawn two text heights above the plot, above the cursor readout one height up,
                ' so the two do not overlap.
                Dim y As Integer = CInt(Fix(_plotArea.Top - g.MeasureString(_standardName, _graphFont).Height * 2.0F))
                Dim x As Integer = _plotArea.Left + _plotArea.Width \ 2
                x = x - CInt(Fix(g.MeasureString(_standardName, _graphFont).Width / 2.0F))
                Dim point As System.Drawing.Point = New System.Drawing.Point(x, y)
                g.DrawString(_standardName, _graphFont, brush, point)
            End If
        End Using
    End Sub


    ''' <summary>
    ''' Draws a base canvas for the drawing area
    ''' </summary>
    ''' <param name="g">The Graphics object on which to draw the labels</param>
    Private Sub DrawBackground(ByVal g As System.Drawing.Graphics)
        Using brush As System.Drawing.SolidBrush = New System.Drawing.SolidBrush(_backColor)
            g.FillRectangle(brush, _plotArea)
        End Using
    End Sub

    ''' <summary>
    ''' Draws the margin lines that border the plot area
    ''' </summary>
    ''' <param name="g">The Graphics object on which to draw the labels</param>
    Private Sub DrawMarginLines(ByVal g As System.Drawing.Graphics)
        Dim point1 As New System.Drawing.Point(0, 0)
        Dim point2 As New System.Drawing.Point(0, 0)
        Dim pen As New System.Drawing.Pen(_bottomMarginColor)
        ' First the horizontal line at the bottom
        point1 = New System.Drawing.Point(_plotArea.Left, _plotArea.Bottom)
        point2 = New System.Drawing.Point(_plotArea.Right, _plotArea.Bottom)
        g.DrawLine(pen, point1, point2)
        pen.Dispose()

        ' Next the vertical line to the left
        pen = New System.Drawing.Pen(_leftMarginColor)
        point1 = New System.Drawing.Point(_plotArea.Left, _plotArea.Top)
        point2 = New System.Drawing.Point(_plotArea.Left, _plotArea.Bottom)
        g.DrawLine(pen, point1, point2)
        pen.Dispose()
    End Sub

    ''' <summary>
    ''' Draws the grid lines that divide the plot area
    ''' </summary>
    ''' <param name="g">The Graphics object on which to draw the labels</param>
    Private Sub DrawGridLines(ByVal g As System.Drawing.Graphics)
        Dim xPixelIncrement As Single = CType(_plotArea.Width, Single) / CType(_numColumns, Single)
        Dim yPixelIncrement As Single = CType(_plotArea.Height, Single) / CType(_numRows, Single)
        Dim position As Single = 0
        Dim point1 As New System.Drawing.Point(0, 0)
        Dim point2 As New System.Drawing.Point(0, 0)
        Dim pen As New System.Drawing.Pen(_gridLineColor)
        pen.DashStyle = _gridLineStyle
        Dim index As Integer
        ' Inclusive loop: 10 columns draw 11 lines, including both outer edges.
        For index = 0 To _numColumns
            position = index * xPixelIncrement
            point1 = New System.Drawing.Point(_plotArea.Left + CInt(Fix(position)), _plotArea.Top)
            point2 = New System.Drawing.Point(_plotArea.Left + CInt(Fix(position)), _plotArea.Bottom)
            g.DrawLine(pen, point1, point2)
        Next
        For index = 0 To _numRows
            position = index * yPixelIncrement
            point1 = New System.Drawing.Point(_plotArea.Left, _plotArea.Top + CInt(Fix(position)))
            point2 = New System.Drawing.Point(_plotArea.Right, _plotArea.Top + CInt(Fix(position)))
            g.DrawLine(pen, point1, point2)
        Next
        pen.Dispose()

    End Sub

    ''' <summary>
    ''' Draws the labels along the x-axis, indicating the times, and the labels
    ''' along the y-axis, indicating the pressures
    ''' </summary>
    ''' <param name="g">The Graphics object on which to draw the labels</param>
    Private Sub DrawAxisLabels(ByVal g As System.Drawing.Graphics)
        Dim xPixelIncrement As Single = CType(_plotArea.Width, Single) / CType(_numColumns, Single)
        Dim yPixelIncrement As Single = CType(_plotArea.Height, Single) / CType(_numRows, Single)
        Dim xPos As Single = 0
        Dim yPos As Single = 0
        Dim timeMarker As Integer = 0
        Dim point As New System.Drawing.Point(0, 0)
        Using brush As System.Drawing.SolidBrush = New System.Drawing.SolidBrush(_textColor)
            Dim rowHeight As Single
            Dim columnIndex As Integer
            Dim rowIndex As Integer
            Dim sf As System.Drawing.SizeF
            sf = g.MeasureString("0", _graphFont)
            rowHeight = sf.Height
            ' Start at the bottom of the plot
            yPos = _plotArea.Bottom
            For columnIndex = 0 To _numColumns
                ' Integer division: 360 samples over 10 columns gives steps of 36, so the labels
                ' run 0, 36 ... 360.
                timeMarker = columnIndex * (_maxSamples \ _numColumns)
                ' Center the label around the gridline (half the label width)
                xPos = (columnIndex * xPixelIncrement) - (g.MeasureString(timeMarker.ToString(), _graphFont).Width / 2.0F)
                point = New System.Drawing.Point(_plotArea.Left + CInt(Fix(xPos)), CInt(Fix(yPos)))
                g.DrawString(timeMarker.ToString(), _graphFont, brush, point)
            Next

            ' The seconds caption ends near the right edge, moved right by half the width of
            ' Resource.STR_360, one row below the time labels.
            point.X = _plotArea.Right - CInt(Fix(g.MeasureString(Resource.STR_LAST, _graphFont).Width))
            point.X = point.X + CInt(Fix(g.MeasureString(Resource.STR_360, _graphFont).Width / 2.0F))
            point.Y = CInt(Fix(yPos)) + CInt(Fix(rowHeight))
            g.DrawString(Resource.STR_SECONDS, _graphFont, brush, point)

            For rowIndex = 0 To _numRows
                ' Row 0 is the top line. With a range of 1800 to 1200 and 10 rows, each step is
                ' 60, so the labels run 1800, 1740 ... 1200.
                yPos = _maxValue - (rowIndex * ((_maxValue - _minValue) / _numRows))
                ' Right align with row on left (full label width)
                xPos = _plotArea.Left - g.MeasureString(yPos.ToString(_formatString), _graphFont).Width
                ' Align with row on left (center label vertically)
                point = New System.Drawing.Point(CInt(Fix(xPos)), _
                        _plotArea.Top + CInt(Fix(rowIndex * yPixelIncrement - rowHeight / 2.0F)))
                g.DrawString(yPos.ToString(_formatString), _graphFont, brush, point)
            Next
            ' Draw on the units
            If _parameter IsNot Nothing Then
                ' The units are centred on the left axis, 1.5 row heights above the top.
                xPos = _plotArea.Left - CInt(Fix(g.MeasureString(_parameter.Units, _graphFont).Width / 2.0F))
                point = New System.Drawing.Point(CInt(Fix(xPos)), _plotArea.Top - CInt(Fix(rowHeight * 1.5)))
                g.DrawString(_parameter.Units, _graphFont, brush, point)
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Draws the plot of current pressure
    ''' </summary>
    ''' <param name="g">The Graphics object on which to draw the labels</param>
    Private Sub PlotParameter(ByVal g As System.Drawing.Graphics)
        If (Not _dataStore Is Nothing) AndAlso (_dataStore.NumReadings > 0) Then
            If (Not _parameter Is Nothing) Then
                Dim fromPoint As New System.Drawing.Point(0, 0)
                Dim toPoint As New System.Drawing.Point(0, 0)
                Dim pen As New System.Drawing.Pen(_plotColor, CType(_plotWidth, Single))
                ' How many pixels per column?
                Dim xPixelIncrement As Single = CType(_plotArea.Width, Single) / CType(_maxSamples - 1, Single)
                ' How many pixels per row?
                Dim yPixelIncrement As Single = (_plotArea.Height / (_maxValue - _minValue))

                Dim readingIndex As Integer
                Dim yPos As Single

                yPos = CType(_dataStore.GetValue(_parameter, 0), Single) - _minValue
                ' Adding 0.5 before Fix rounds to the nearest pixel for values at or above
                ' _minValue. Readings outside the range land outside _plotArea and are cut off by
                ' the clip.
                fromPoint.Y = _plotArea.Bottom - CInt(Fix(yPos * yPixelIncrement + 0.5))
                fromPoint.X = _plotArea.Left
                ' Readings past index _maxSamples - 1 fall to the right of the plot and are
                ' clipped.
                For readingIndex = 1 To _dataStore.NumReadings - 1
                    yPos = CType(_dataStore.GetValue(_parameter, readingIndex), Single) - _minValue
                    toPoint.Y = _plotArea.Bottom - CInt(Fix(yPos * yPixelIncrement + 0.5))
                    toPoint.X = _plotArea.Left + CInt(Fix(readingIndex * xPixelIncrement))
                    g.DrawLine(pen, fromPoint, toPoint)
                    fromPoint.Y = toPoint.Y
                    fromPoint.X = toPoint.X
                Next
                pen.Dispose()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Draws the plot of the low pressure alarm
    ''' </summary>
    ''' <param name="g">The Graphics object on which to draw the labels</param>
    Private Sub PlotAlarmLow(ByVal g As System.Drawing.Graphics)
        If (Not _parameter Is Nothing) Then
            Dim fromPoint As New System.Drawing.Point(0, 0)
            Dim toPoint As New System.Drawing.Point(0, 0)
            Dim pen As New System.Drawing.Pen(_alarmLowLineColor)
            ' How many pixels per column?
            Dim xPixelIncrement As Single = CType(_plotArea.Width, Single) / CType(_maxSamples - 1, Single)
            ' How many pixels per row?
            Dim yPixelIncrement As Single = (_plotArea.Height / (_maxValue - _minValue))

            Dim yPos As Single

            yPos = _alarmLow - _minValue
            fromPoint.Y = _plotArea.Bottom - CInt(Fix(yPos * yPixelIncrement + 0.5))
            fromPoint.X = _plotArea.Left
            toPoint.Y = fromPoint.Y
            toPoint.X = _plotArea.Right
            g.DrawLine(pen, fromPoint, toPoint)
            pen.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Draws the pass/fail icons
    ''' </summary>
    ''' <param name="g">The Graphics object on which to draw the labels</param>
    Private Sub DrawPassFailIcon(ByVal g As System.Drawing.Graphics)
        If (_showPassFailIcon) Then
            Dim rect As System.Drawing.Rectangle
            Dim clientRect As System.Drawing.Rectangle = Me.ClientRectangle
            ' A 32 x 32 px area in the top-right corner, positioned from the client area rather
            ' than from _plotArea.
            rect = New System.Drawing.Rectangle(clientRect.Right - 32, Me.ClientRectangle.Top, 32, 32)
            If (_passed) Then
                g.DrawImage(_normal, rect)
            Else
                g.DrawImage(_alarm, rect)
            End If
        End If
    End Sub
End Class
End Namespace
