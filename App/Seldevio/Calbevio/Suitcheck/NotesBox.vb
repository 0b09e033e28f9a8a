' Provides a collapsible notes panel: a drawn header with a pin toggle above an embedded multiline
' TextBox. Pinned, the panel shrinks to a header strip minWidth wide; unpinned, it takes
' RolledDownWidth_ by RolledDownHeight_. In both cases ConfigureLayout keeps the right edge fixed.
' Moving the mouse over the hot zones sets the cursor, OnMouseDown reads that cursor to choose a
' move, width drag or height drag, OnMouseMove applies it, and OnMouseUp ends it. Every size
' change passes through ConfigureLayout, which rebuilds the rectangles that OnPaint and the hit
' tests use.
Namespace Seldevio.Calbevio.Suitcheck


Public Class NotesBox
    Inherits System.Windows.Forms.Panel

    Private pinButton As Bitmap
    Private unpinButton As Bitmap

    ''' <summary>
    ''' While True the panel is collapsed to the header, and the side resize grips are ignored in
    ''' OnMouseMove.
    ''' </summary>
    Private Pinned As Boolean

    Private rHeader As Rectangle
    Private rExpand As Rectangle
    Private rSideX As Rectangle
    Private rSideY As Rectangle
    Private rBody As Rectangle

    Private brHeader As New SolidBrush(Color.DarkGray)
    Private brBody As New SolidBrush(Color.LightGray)
    Private brFont As New SolidBrush(Color.Black)
    Private pnFrame As New Pen(Color.Black)

    Private RolledDownHeight_ As Integer
    Private RolledDownWidth_ As Integer

    Private isDragging, isDraggingW, isDraggingH As Boolean

    Private ptStart As Point

    Private txtBox As TextBox

    Private minWidth As Integer
    Private minHeight As Integer

    ''' <summary>
    ''' Height captured at mouse-down; height drags are measured from it rather than from the live
    ''' Height.
    ''' </summary>
    Private rheight As Integer

    Sub New()

        txtBox = New TextBox()

        With txtBox

            .Multiline = True

            .ScrollBars = ScrollBars.Vertical

        End With


        Me.Controls.Add(txtBox)

        AddHandler Me.Disposed, AddressOf NotesBox_Disposed

        ' The bitmaps must exist before ConfigureLayout runs, because the layout reads pinButton's
        ' width and height.
        pinButton = New Bitmap(Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("L=pinned.bmp"))
        unpinButton = New Bitmap(Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("L=unpinned.bmp"))

        Pinned = True

        RolledDownHeight_ = 120
        RolledDownWidth_ = 100

        minHeight = 35
        minWidth = 60

        ConfigureLayout()

        isDragging = False
        isDraggingW = False
        isDraggingH = False

    End Sub

    Private Sub NotesBox_Disposed(ByVal sender As Object, ByVal e As System.EventArgs)

        brHeader.Dispose()
        brBody.Dispose()
        brFont.Dispose()
        pnFrame.Dispose()
        pinButton.Dispose()
        unpinButton.Dispose()

    End Sub


    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)

        MyBase.OnMouseDown(e)

        ptStart = Me.PointToClient(Control.MousePosition)

        ' The drag mode comes from the cursor that OnMouseMove last set, so a press away from
        ' every hot zone starts no drag.
        If Me.Cursor = Cursors.SizeAll Then

            isDragging = True

        ElseIf Me.Cursor = Cursors.SizeNS Then

            isDraggingH = True
            rheight = Me.Height

        ElseIf Me.Cursor = Cursors.SizeWE Then

            isDraggingW = True

        End If

    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)

        MyBase.OnMouseUp(e)

        isDragging = False
        isDraggingW = False
        isDraggingH = False

    End Sub

    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)

        MyBase.OnMouseMove(e)

        Dim ptEnd As Point = Me.PointToClient(Control.MousePosition)

        If isDragging Then

            Dim ptHere As Integer = Me.Left + ptEnd.X - ptStart.X
            Dim ptThere As Integer = Me.Top + ptEnd.Y - ptStart.Y

            ' A move is clamped to the grandparent's bounds, so this needs two levels of parents.
            ' The right edge stays 10 px inside, and the top stays at least header height plus 30
            ' px above the bottom.
            Dim r As New Rectangle(Me.Parent.Parent.Left, Me.Parent.Parent.Top, _
                                   Me.Parent.Parent.Width, Me.Parent.Parent.Height)

            ptHere = Math.Max(ptHere, r.Left())
            ptThere = Math.Max(ptThere, r.Top())
            ptHere = Math.Min(ptHere, r.Right - Me.Width - 10)
            ptThere = Math.Min(ptThere, r.Bottom - rHeader.Height - 30)

            Me.Left = ptHere
            Me.Top = ptThere

            Refresh()

        ElseIf isDraggingW Then


            ' This follows the left-edge grip. Moving the mouse left grows the width: with width
            ' 100, a start x of 1 and an end x of -19, the new width is 120.
            Dim nWidth As Integer = Me.Width + ptStart.X - ptEnd.X

            ' Widths must be strictly above minWidth (60), so 60 itself is rejected; an unchanged
            ' width skips the relayout.
            If nWidth > minWidth AndAlso nWidth <> Me.Width Then

                RolledDownWidth_ = nWidth

                ConfigureLayout()

            End If

        ElseIf isDraggingH Then

            ' The top edge stays put, so the bottom edge follows the mouse: down grows the box.
            Dim nHeight As Integer = rheight + ptEnd.Y - ptStart.Y

            ' For example, with rheight 120 and a 30 px drag down, nHeight is 150; it must stay
            ' above minHeight (35).
            If nHeight > minHeight AndAlso nHeight <> Me.Height Then

                RolledDownHeight_ = nHeight

                ConfigureLayout()

            End If

        Else

            ' The header move zone is tested first, so the top of the left grip, where it overlaps
            ' the header, moves the panel instead of resizing it.
            If IsInRectangle(ptEnd, rExpand) Then

                Me.Cursor = Cursors.SizeAll

                Return

            End If

            If IsInRectangle(ptEnd, rSideX) AndAlso Not Pinned Then

                Me.Cursor = Cursors.SizeWE

                Return

            End If


            If IsInRectangle(ptEnd, rSideY) AndAlso Not Pinned Then

                Me.Cursor = Cursors.SizeNS

                Return

            End If


            Me.Cursor = Cursors.Default

        End If
     
    End Sub

    Private Function IsInRectangle(ByVal p As Point, ByVal r As Rectangle) As Boolean

        ' Unlike Rectangle.Contains, this test includes the Right and Bottom edges, which widens
        ' the 2 px grips by a pixel.
        Return p.X >= r.Left AndAlso p.X <= r.Right AndAlso p.Y >= r.Top AndAlso p.Y <= r.Bottom

    End Function

    Protected Overrides Sub OnClick(ByVal e As System.EventArgs)

        MyBase.OnClick(e)

        Dim ptHere As Point = Me.PointToClient(Control.MousePosition)

        ' The click zone matches the 16 px pin image drawn at the header's right end; a hit
        ' toggles Pinned and relays out the panel.
        If ptHere.X > rHeader.Width - 16 - 1 AndAlso ptHere.X < rHeader.Width - 1 AndAlso ptHere.Y > 2 AndAlso ptHere.Y < 18 Then

            If Pinned Then

                Pinned = False

            Else

                Pinned = True

            End If

            ConfigureLayout()

        End If

    End Sub

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)

        MyBase.OnPaint(e)

        Dim g As Graphics = e.Graphics

        Dim rPin As New Rectangle(rHeader.Width - 16 - 1, 1, 16, 16)

        Dim ft As New Font("Microsoft Sans Serif", 9)

        g.FillRectangle(brBody, rBody)
        g.FillRectangle(brHeader, rHeader)

        g.DrawRectangle(pnFrame, rHeader)
        g.DrawRectangle(pnFrame, rBody)

        g.DrawString("Notes", ft, brFont, 2, 2)

        ' The image is opposite to the state: a pinned panel shows the unpinned bitmap.
        If Pinned Then

            g.DrawImage(unpinButton, rPin)

        Else

            g.DrawImage(pinButton, rPin)

        End If

        ft.Dispose()

    End Sub

    Private Sub ConfigureLayout()

        ' Right is read before Width changes so the right edge can be restored. For example, with
        ' Right 300 while pinned, Width becomes 60 and Left 240.
        Dim ptLeft As Integer = Me.Right

        If Pinned Then

            Me.Width = minWidth

            Me.Left = ptLeft - minWidth

            Me.Height = pinButton.Height + 2

        Else

            ' Setting Left first moves the panel at its old width, and setting Width then restores
            ' the edge: with Right 300 and RolledDownWidth_ 100, Left becomes 200 and Right stays
            ' 300.
            Me.Left = Me.Right - RolledDownWidth_

            Me.Width = RolledDownWidth_

            Me.Height = RolledDownHeight_

        End If

        ' The rectangles are one pixel smaller than the panel because DrawRectangle draws one
        ' pixel past the given width and height.
        rHeader = New Rectangle(0, 0, Me.Width - 1, pinButton.Height + 2)
        rSideY = New Rectangle(0, Me.Height - 2, Me.Width - 1, 2)
        rSideX = New Rectangle(0, 0, 2, Me.Height - 1)

        rExpand = New Rectangle(2, 2, Me.Width - 2 - pinButton.Width, rHeader.Height - 2)
        rBody = New Rectangle(0, 0, Me.Width - 1, Me.Height - 1)

        txtBox.Top = rHeader.Bottom() + 1
        txtBox.Left = 2
        txtBox.Width = rHeader.Width - 3
        txtBox.Height = Me.Height - 22

        Refresh()

    End Sub

    Property RolledDownHeight() As Integer

        Set(ByVal Value As Integer)

            RolledDownHeight_ = Value

            ' The stored size is used only while unpinned; a pinned panel keeps its header-strip
            ' size.
            ConfigureLayout()

        End Set

        Get

            Return RolledDownHeight_

        End Get

    End Property

    Property RolledDownWidth() As Integer

        Set(ByVal Value As Integer)

            RolledDownWidth_ = Value

            ConfigureLayout()

        End Set

        Get

            Return RolledDownWidth_

        End Get

    End Property

    Property Notes() As String

        Set(ByVal Value As String)

            txtBox.Text = Value

        End Set

        Get

            Return txtBox.Text

        End Get

    End Property

    WriteOnly Property Enabled() As Boolean

        Set(ByVal Value As Boolean)

            ' This makes the text read-only instead of disabling the control, so pinning and
            ' dragging keep working.
            txtBox.ReadOnly = Not Value

        End Set

    End Property


End Class
End Namespace
