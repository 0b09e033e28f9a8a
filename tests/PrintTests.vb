Imports System.Drawing
Imports System.Drawing.Printing
Imports System.IO

''' <summary>
''' Job 9: the printed page of a test and the rule for the print menus.
''' </summary>
Public Class PrintTests

    ''' <summary>
    ''' Counts the pixels in area that satisfy match; the area is clipped to the page first, and the
    ''' -1 is there because Rectangle.Bottom and Right lie one past the last pixel.
    ''' </summary>
    Private Shared Function CountPixels(ByVal page As Bitmap, ByVal area As Rectangle, ByVal match As Func(Of Color, Boolean)) As Integer
        Dim count As Integer = 0
        For y As Integer = Math.Max(area.Top, 0) To Math.Min(area.Bottom, page.Height) - 1
            For x As Integer = Math.Max(area.Left, 0) To Math.Min(area.Right, page.Width) - 1
                If match(page.GetPixel(x, y)) Then
                    count += 1
                End If
            Next
        Next
        Return count
    End Function

    <Fact>
    Public Sub APrintedTestHoldsItsTraceNotesAndFooters()
        UseTester(testers:=0)
        Dim saved As String = FileTests.SaveTestFile(3, "S-5", {1650.0F, 1600.0F, 1550.0F, 1500.0F}, {"Hood checked"})
        Using main As New MainForm({})
            main.Show()
            Dim display As DisplayForm = FileTests.OpenInWindow(main, saved)
            Dim document As PrintDocument = display.PrintDocument
            ' PreviewPrintController draws each page into an image instead of sending it to a
            ' printer, so the result can be checked pixel by pixel.
            Dim preview As New PreviewPrintController
            document.PrintController = preview
            document.Print()

            Dim graph As Object = GetPrivate(display, "graph")
            ' The footers are set while the page prints; the third joins the created time, the
            ' printing time and the result with tabs, and the printing time varies, so it is
            ' matched with .+.
            Assert.Equal("File:(" & Path.GetFileName(saved) & ")", GetPrivate(graph, "_footer1"))
            Assert.Equal("Suit number:(S-5)", GetPrivate(graph, "_footer2"))
            Assert.Matches("^Created:\(04 Mar 2026 10:20\)\tPrinted:\(.+\)\tResult:\(Passed\)$", CStr(GetPrivate(graph, "_footer3")))

            Dim page As Bitmap = CType(preview.GetPreviewPageInfo()(0).Image, Bitmap)
            Dim plot As Rectangle = CType(GetPrivate(graph, "_plotArea"), Rectangle)
            ' Green is counted only inside the plot area to show the trace was drawn; dark pixels
            ' count the text below it.
            Dim green As Func(Of Color, Boolean) = Function(c) c.G > 100 AndAlso c.R < 80 AndAlso c.B < 80
            Dim dark As Func(Of Color, Boolean) = Function(c) c.R < 100 AndAlso c.G < 100 AndAlso c.B < 100
            Assert.True(CountPixels(page, plot, green) > 50)
            ' Below the time axis: the notes, the result lines and the three footers.
            Dim below As New Rectangle(plot.Left, plot.Bottom + 30, plot.Width, document.DefaultPageSettings.Bounds.Bottom - plot.Bottom - 30)
            Assert.True(CountPixels(page, below, dark) > 500)
        End Using
        File.Delete(saved)
    End Sub

    <Fact>
    Public Sub PrintingIsOfferedOnlyForAFinishedOrLoadedTest()
        UseTester()
        Dim saved As String = FileTests.SaveTestFile(3, "S-6", {1650.0F, 1640.0F}, {})
        Using main As New MainForm({})
            Assert.True(main.OpenDevice())
            main.Show()
            Dim printItem As MenuItem = CType(GetPrivate(main, "menuFilePrint"), MenuItem)
            Dim previewItem As MenuItem = CType(GetPrivate(main, "menuFilePrintPreview"), MenuItem)
            ' With no child window open, both items start disabled.
            Assert.False(printItem.Enabled OrElse previewItem.Enabled)

            Dim newTest As New DisplayForm(main, Path.Combine(Path.GetTempPath(), "new.sct"), True, 0, "")
            newTest.MdiParent = main
            newTest.Show()
            Application.DoEvents()
            ' A new-test window whose test has not run has nothing to print, so both stay off.
            Assert.False(printItem.Enabled OrElse previewItem.Enabled)

            Dim loaded As DisplayForm = FileTests.OpenInWindow(main, saved)
            ' The items are updated through the message loop once the loaded window opens, so
            ' messages are pumped until both are on.
            Assert.True(PumpUntil(Function() printItem.Enabled AndAlso previewItem.Enabled, 5))

            loaded.Close()
            ' With the loaded window closed, only the unrun test window is left, so both go off
            ' again.
            Assert.True(PumpUntil(Function() Not printItem.Enabled AndAlso Not previewItem.Enabled, 5))
            newTest.Close()
            main.CloseDevice()
        End Using
        File.Delete(saved)
    End Sub

End Class
