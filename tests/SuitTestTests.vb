Imports System.Drawing
Imports System.IO

''' <summary>
''' Jobs 3 to 6 and 14: a suit test run in a DisplayForm against the tester stand-in.
''' </summary>
Public Class SuitTestTests

    ''' <summary>
    ''' Only a name: the file is not created here, and a finished test window writes it when it
    ''' closes.
    ''' </summary>
    Private Shared Function NewTestFile() As String
        Return Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".sct")
    End Function

    Private Shared Function OpenMain() As MainForm
        Dim main As New MainForm(New String() {})
        ' The tester must open, so a test using this helper fails at once without one.
        Assert.True(main.OpenDevice())
        main.Show()
        Return main
    End Function

    Private Shared Function NewTestWindow(ByVal main As MainForm, ByVal file As String, Optional ByVal channel As Integer = 0) As DisplayForm
        ' Shown as an MDI child, so MainForm's child list and print menus see it.
        Dim display As New DisplayForm(main, file, True, channel, "")
        display.MdiParent = main
        display.Show()
        Return display
    End Function

    ''' <summary>
    ''' Clicks Start or Abort in the window's status bar.
    ''' </summary>
    Private Shared Sub ClickPanel(ByVal display As DisplayForm, ByVal panelName As String)
        Dim panel As StatusBarPanel = CType(GetPrivate(display, panelName), StatusBarPanel)
        ' The handler is private; the event arguments name the clicked panel and a single left
        ' click.
        CallPrivate(display, "StatusBar_PanelClick", display, New StatusBarPanelClickEventArgs(panel, MouseButtons.Left, 1, 0, 0))
    End Sub

    <Theory>
    <InlineData(0.5, True)>
    <InlineData(3.0, False)>
    Public Sub ATestEndsWithTheTestersResultAndIsSavedWithItsNotesOnClose(ByVal leak As Double, ByVal passed As Boolean)
        ' A leak of 0.5 ends in a pass and 3.0 in a fail, as the InlineData pairs state.
        UseTester(sampleMs:=10, leak:=leak)
        Dim testFile As String = NewTestFile()
        Using main As MainForm = OpenMain(), answers As New ModalAnswers(DialogResult.OK)
            Dim display As DisplayForm = NewTestWindow(main, testFile)
            CType(GetPrivate(display, "notesForm"), NotesBox).Notes = "Left sleeve patched" & vbCrLf & "Second line"
            ClickPanel(display, "statusPanelStart")
            ' Messages are pumped for up to 30 seconds until the status panel reports the end of
            ' the test.
            Assert.True(PumpUntil(Function() PanelText(display, "statusPanelDate").StartsWith("Test finished"), 30))
            Assert.Equal("Test finished: " & If(passed, "Passed", "Failed"), PanelText(display, "statusPanelDate"))
            Assert.True(display.EnablePrintMenu())
            Dim shown As List(Of Single) = Drawn(display)
            Assert.True(shown.Count > 2)
            ' The result agrees with the last shown reading compared with the driver's
            ' LimPressure: at or above it passes.
            Assert.Equal(passed, shown.Last() >= main.driver.LimPressure)

            ' Closing the finished window saves the test, so the file is read back only after
            ' this.
            display.Close()
            main.CloseDevice()

            Dim saved As FileManager = FileTests.Reread(testFile)
            Assert.Equal(passed.ToString, saved.GetCustomFileString(HEADER_FILE_RESULT))
            ' Two notes lines give the count "2" and user lines numbered 0 and 1.
            Assert.Equal("2", saved.GetCustomFileString(HEADER_FILE_NUMLINES))
            Assert.Equal("Second line", saved.GetCustomFileString(HEADER_FILE_USERLINEPREFIX & "1"))
            Assert.Equal(3, saved.FileVersion)
            ' The saved readings equal the drawn readings in the same order.
            Assert.Equal(shown, Readings(saved.DataStore, saved.ParameterSet.GetParameter(0)))
            Assert.Empty(answers.Seen)
        End Using
        File.Delete(testFile)
    End Sub

    ''' <summary>
    ''' Puts the mouse on a point of the notes box and raises the box's mouse event there.
    ''' </summary>
    Private Shared Sub MouseAt(ByVal notes As NotesBox, ByVal x As Integer, ByVal y As Integer, ByVal handler As String)
        ' The cursor and the event arguments point at the same spot, so the box sees one position
        ' whichever it reads.
        Cursor.Position = notes.PointToScreen(New Point(x, y))
        CallPrivate(notes, handler, New MouseEventArgs(MouseButtons.Left, 1, x, y, 0))
    End Sub

    <Fact>
    Public Sub TheNotesBoxGrowsWhenItsBottomEdgeIsDraggedDown()
        UseTester(testers:=0)
        Dim saved As String = FileTests.SaveTestFile(3, "S-9", {1650.0F}, {})
        Using main As New MainForm({})
            main.Show()
            Dim notes As NotesBox = CType(GetPrivate(FileTests.OpenInWindow(main, saved), "notesForm"), NotesBox)
            ' A click on the pin, drawn at the right of the header, unpins the box.
            Cursor.Position = notes.PointToScreen(New Point(CType(GetPrivate(notes, "rHeader"), Rectangle).Width - 9, 9))
            ' OnClick carries no position, so the cursor placed above decides what was clicked.
            CallPrivate(notes, "OnClick", EventArgs.Empty)
            Dim height As Integer = notes.Height
            Dim x As Integer = notes.Width \ 2
            ' Moving to the last pixel row and pressing there grabs the bottom edge; moving 20
            ' pixels down and releasing should grow the box by 20.
            MouseAt(notes, x, height - 1, "OnMouseMove")
            MouseAt(notes, x, height - 1, "OnMouseDown")
            MouseAt(notes, x, height + 19, "OnMouseMove")
            MouseAt(notes, x, height + 19, "OnMouseUp")
            Assert.Equal(height + 20, notes.Height)
        End Using
        File.Delete(saved)
    End Sub

    <Fact>
    Public Sub AbortStopsTheTesterSavesNothingAndTheWindowCanStartAgain()
        UseTester(sampleMs:=10)
        Dim testFile As String = NewTestFile()
        Using main As MainForm = OpenMain()
            Dim display As DisplayForm = NewTestWindow(main, testFile)
            ClickPanel(display, "statusPanelStart")
            Assert.True(PumpUntil(Function() DrawnCount(display) > 2, 30))

            ClickPanel(display, "statusPanelAbort")
            ' The abort is finished when the click returns: the tester is idle and the drawn trace
            ' is cleared.
            Assert.Equal(Driver.TEST_MODES.idle, main.driver.GetMode(0, False))
            Assert.Equal(0, DrawnCount(display))
            Assert.Equal(117, CType(GetPrivate(display, "statusPanelStart"), StatusBarPanel).Width)

            ' Started again, then closed during the test: Cancel leaves the test running, OK ends it.
            ClickPanel(display, "statusPanelStart")
            Assert.True(PumpUntil(Function() DrawnCount(display) > 0, 30))
            ' Cancel on the close prompt keeps both the window and the test, so the trace must
            ' keep growing by more than two readings.
            Using answers As New ModalAnswers(DialogResult.Cancel)
                display.Close()
            End Using
            Dim drawn As Integer = DrawnCount(display)
            Assert.True(PumpUntil(Function() DrawnCount(display) > drawn + 2, 10))
            Using answers As New ModalAnswers(DialogResult.OK)
                display.Close()
                ' OK ends the test and closes the window after exactly one prompt.
                Assert.Single(answers.Seen)
            End Using
            Assert.True(display.IsDisposed)
            Assert.Equal(Driver.TEST_MODES.idle, main.driver.GetMode(0, False))
            main.CloseDevice()
        End Using
        ' An aborted or unfinished test writes no file.
        Assert.False(File.Exists(testFile))
    End Sub

    <Fact>
    Public Sub ATesterThatStopsSendingAbortsTheTestAndIsClosed()
        ' One sample every 300 ms, then nothing after the second.
        UseTester(sampleMs:=300, silentAfter:=2)
        Dim testFile As String = NewTestFile()
        Using main As MainForm = OpenMain(), answers As New ModalAnswers(DialogResult.OK)
            Dim display As DisplayForm = NewTestWindow(main, testFile)
            ClickPanel(display, "statusPanelStart")
            ' The 45 seconds cover the start and the 30 seconds of silence the message reports.
            Assert.True(PumpUntil(Function() answers.Seen.Count > 0, 45))
            Assert.Contains("Tester error: The tester has sent no data for 30 seconds.", answers.Seen(0))
            ' After the silence the driver has closed the tester, so no channel is left.
            Assert.Equal(0, main.driver.NumChannels)
            Assert.True(display.CanClose)
            ' The aborted test can be closed without a prompt but not printed.
            Assert.False(display.CanPrint())
            display.Close()
        End Using
        Assert.False(File.Exists(testFile))
    End Sub

    <Fact>
    Public Sub ClosingASavedFilesWindowLeavesTheRunningTestAndItsChannelAlone()
        UseTester(sampleMs:=10)
        Dim testFile As String = NewTestFile()
        Dim saved As String = FileTests.SaveTestFile(3, "S-3", {1650.0F, 1640.0F}, {})
        Using main As MainForm = OpenMain()
            Dim display As DisplayForm = NewTestWindow(main, testFile)
            ClickPanel(display, "statusPanelStart")
            Assert.True(PumpUntil(Function() DrawnCount(display) > 2, 30))
            ' Opening and closing a saved file's window must not free channel A while its test
            ' runs.
            FileTests.OpenInWindow(main, saved).Close()
            Assert.False(main.driver.TestChannelAvailableA)
            Assert.True(PumpUntil(Function() PanelText(display, "statusPanelDate").StartsWith("Test finished"), 30))
            display.Close()
            main.CloseDevice()
        End Using
        Assert.True(File.Exists(testFile))
        File.Delete(testFile)
        File.Delete(saved)
    End Sub

    ''' <summary>
    ''' Clicks Start while another thread keeps reading the other channel's mode, as the other
    ''' window's once-a-second read does, so an exchange waits for the tester when the start's ends.
    ''' </summary>
    Private Shared Sub StartWhileTheOtherChannelIsRead(ByVal main As MainForm, ByVal display As DisplayForm, ByVal other As Integer)
        Dim reading As Boolean = True
        ' Reads the other channel's mode about once a millisecond, so the start's exchanges meet
        ' reads from another thread.
        Dim reader As New Threading.Thread(Sub()
                                               While reading
                                                   main.driver.GetMode(other, False)
                                                   Threading.Thread.Sleep(1)
                                               End While
                                           End Sub)
        reader.Start()
        ClickPanel(display, "statusPanelStart")
        ' The condition is never true, so this just pumps messages for 1.5 seconds while the start
        ' goes out.
        PumpUntil(Function() False, 1.5)
        ' reading is a captured local; setting it False ends the loop, and Join waits until the
        ' reader has stopped.
        reading = False
        reader.Join()
    End Sub

    <Fact>
    Public Sub ATestStartedOnOneChannelWhileTheOtherRunsLeavesBothToTheirResults()
        UseTester(channels:=2, sampleMs:=10)
        Dim fileA As String = NewTestFile(), fileB As String = NewTestFile()
        ' The driver's trace tells how often the timer sent each deferred start.
        Dim trace As New StringWriter, console As TextWriter = System.Console.Out
        ' The driver's timer writes from other threads, so the trace writer is synchronized.
        System.Console.SetOut(TextWriter.Synchronized(trace))
        Try
            Using main As MainForm = OpenMain()
                Dim windowA As DisplayForm = NewTestWindow(main, fileA, 0)
                Dim windowB As DisplayForm = NewTestWindow(main, fileB, 1)
                StartWhileTheOtherChannelIsRead(main, windowB, 0)
                Assert.True(PumpUntil(Function() DrawnCount(windowB) > 2, 30))
                StartWhileTheOtherChannelIsRead(main, windowA, 1)
                Assert.True(PumpUntil(Function() PanelText(windowA, "statusPanelDate").StartsWith("Test finished") AndAlso _
                                                 PanelText(windowB, "statusPanelDate").StartsWith("Test finished"), 30))
                windowA.Close()
                windowB.Close()
                main.CloseDevice()
            End Using
        Finally
            ' The console output is restored even when an assertion fails.
            System.Console.SetOut(console)
        End Try
        For Each channel As String In {"A", "B"}
            ' Each channel must have exactly one "returned from start" line, so each deferred
            ' start went out once.
            Assert.Single(trace.ToString().Split({vbLf}, StringSplitOptions.None), _
                          Function(line) line.StartsWith("Timer: returned from start channel " & channel))
        Next
        Assert.True(File.Exists(fileA) AndAlso File.Exists(fileB))
        File.Delete(fileA)
        File.Delete(fileB)
    End Sub

    <Fact>
    Public Sub ATestStartedOnTheTesterStartsEveryNewTestWindow()
        ' buttonAfter makes the tester start a test of its own after a few samples, with no Start
        ' click.
        UseTester(channels:=2, sampleMs:=100, buttonAfter:=5)
        Using main As MainForm = OpenMain()
            Dim windowA As DisplayForm = NewTestWindow(main, NewTestFile(), 0)
            Dim windowB As DisplayForm = NewTestWindow(main, NewTestFile(), 1)
            ' Each channel is taken by an open window.
            Assert.False(main.driver.TestChannelAvailableA OrElse main.driver.TestChannelAvailableB)
            ' Both windows must go into their running state (CanClose False) from the tester's
            ' start alone.
            Assert.True(PumpUntil(Function() Not windowA.CanClose AndAlso Not windowB.CanClose, 20))
            Assert.True(PumpUntil(Function() main.driver.GetMode(1, False) <> Driver.TEST_MODES.idle, 5))
            ' Both tests are aborted first, so the windows can close without a prompt.
            ClickPanel(windowA, "statusPanelAbort")
            ClickPanel(windowB, "statusPanelAbort")
            windowA.Close()
            windowB.Close()
            main.CloseDevice()
        End Using
    End Sub

End Class
