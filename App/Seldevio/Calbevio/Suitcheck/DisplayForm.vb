Namespace Seldevio.Calbevio.Suitcheck
''' <summary>
''' One window per tester channel: a new file captures the channel and runs a live test, while an
''' existing file is loaded read-only for viewing and printing.
''' </summary>
Public Class DisplayForm

    Private Const NUM_PANELS_IN_STATUS_BAR As Integer = 3
    Private Const PRODUCT_NAME As String = "Suitcheck"

    'Parent form
    Private m_MainParentForm As Object

    'Current culture
    Private CI As IFormatProvider

    'Number of decimal places for the pressure
    Private PressureFormatString As String

    'number of samples to acquire
    Private m_MaxSamples As Integer

    'Has the test been finished
    Private m_TestFinished As Boolean

    'Is the data timer advised (a test is being logged)
    Private m_LoggingTest As Boolean

    ''' <summary>
    ''' When True, OnClosing skips SaveFile. Only StartLogging sets it False; saving, aborting and
    ''' driver errors set it back to True.
    ''' </summary>
    Private m_CloseDown As Boolean

    'Was the file created or opened successfully
    Private m_OpenFileSuccess As Boolean

    'Which test channel is this form associated with
    Private m_TestChannel As Integer

    'The global driver object. Only one object for the whole application.
    Private driver As Driver

    'Is the seconds timer advised ?
    Private m_advisedTimer As Boolean

    'Did this window capture its channel ? Only a new-test window does.
    Private m_CapturedChannel As Boolean

    'File Name for this graph
    Private m_FileName As String
    Private m_FilePath As String

    'Create new flag
    Private m_CreateNewFile As Boolean

    'Pressure units
    Private m_Units As String

    'Suit being tested
    Private m_suit As String

    ''' <summary>
    ''' Holds the user note lines without the appended result lines. SaveFile rebuilds it from the
    ''' notes box on every save.
    ''' </summary>
    Private m_notes As ArrayList

    'Test Result String
    Private m_result As String

    'Unit under test name
    Private m_unitName As String

    'Suit Number
    Dim m_SuitNumber As String

    'A new file handling object.
    Private m_file As New FileManager(MY_DATA_FORMAT)

    'Data Object holding the parameter data values
    Private ds As DataStore

    'Parameter Set holding test results
    Private ps As ParameterSet

    ''' <summary>
    ''' Holds the pressure limits, calibration details and result for this test. It is a Structure,
    ''' so its fields are assigned in place on this field.
    ''' </summary>
    Private suitTesterTestParams As TestParameters

    Private notesForm As NotesBox

    'Is the user currently starting a test
    Private m_startingTest As Boolean

    Private graph As Graph


#Region "Public Methods"


    'Implementation of constructor
    Public Sub New(ByVal MainParentForm As Object, ByVal FileName As String, ByVal CreateNewFile As Boolean, ByVal Channel As Integer, ByVal SuitNumber As String)
        MyBase.New()
        InitializeComponent()

        'setup the CI
        CI = New System.Globalization.CultureInfo(MET_CULTURE_ENGLISH_STRING, True)

        'Store the suit number
        m_SuitNumber = SuitNumber
        m_result = SUIT_NO_RESULT

        'Save the channel we are associated with
        m_TestChannel = Channel

        'Save parent form object and its driver
        m_MainParentForm = MainParentForm
        ' MainParentForm must be a MainForm, because this CType throws for any other type.
        driver = CType(m_MainParentForm, MainForm).driver

        'Add to the advise List.
        AddHandler driver.adviseDriverError, AddressOf Me.OnDriverError

        'Set the form styles to reduce flicker 
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        ' UserPaint and AllPaintingInWmPaint are set together with DoubleBuffer so the form paints
        ' through a buffer, which reduces flicker.
        Me.SetStyle(ControlStyles.UserPaint, True)
        Me.SetStyle(ControlStyles.DoubleBuffer, True)

        'New file defaults
        ps = New ParameterSet(SUIT_PARAMETER_SET)

        'New file defaults
        ds = New DataStore(SUIT_DATASTORE)
        m_notes = New ArrayList

        'Assign the file manager to binary mode.
        m_file.DataFormat = FileManager.DataFormats.Binary

        'Setup structure which contains test information
        suitTesterTestParams = New TestParameters


        'Add the graph control programatically
        graph = New Graph
        ' The graph is added first and fills the panel. The notes box is added after it and
        ' brought to the front so it floats above the graph.
        panelGraph.Controls.Add(graph)
        graph.Dock = DockStyle.Fill
        graph.Cursor = Cursors.Cross

        'Add the notes form to the graph panel
        notesForm = New NotesBox
        panelGraph.Controls.Add(notesForm)
        notesForm.BringToFront()
        notesForm.RolledDownWidth = 254
        notesForm.RolledDownHeight = 85
        notesForm.Top = 44
        notesForm.Left = 270

        'Setup the filename and path of the file
        m_FileName = System.IO.Path.GetFileName(FileName)
        ' FileName must be a full path. The directory and name are split here and joined again
        ' when saving and loading.
        m_FilePath = System.IO.Path.GetDirectoryName(FileName)

        'Are we creating a new file
        m_CreateNewFile = CreateNewFile

        'Initial state
        m_startingTest = False
        m_LoggingTest = False
        m_OpenFileSuccess = False

        'Check if we are creating a new file or working with an existing one.
        If (m_CreateNewFile) Then

            'Yes, we are creating a new file
            m_CloseDown = True

            'Set up the test parameters from the tester
            setupSuitTesterTestParams()

            ' This must run after setupSuitTesterTestParams, because it reads DecimalPlaces from
            ' parameter 0, which that call creates.
            SetFormatForPressure()

            'number of samples to acquire
            graph.MaxSamples = m_MaxSamples

            graph.StandardName = suitTesterTestParams.StandardName

            'Yes, we are creating a new file.
            m_OpenFileSuccess = True

            'Set the form title to contain the filename.
            Me.Text = PRODUCT_NAME & GetSuitDescriptor() & " - " & m_FileName

            'Set up the creation date of this file
            m_file.CreationDate = System.DateTime.Now

            'Display the state of the program
            DisplayState()

            'Setup selected callbacks for status bar buttons.
            AddHandler Me.statusBar.MouseMove, AddressOf StatusBar_MouseMove
            AddHandler Me.statusBar.PanelClick, AddressOf StatusBar_PanelClick

            'Initial notes
            notesForm.Notes = TEST_METHOD_NAME

            'Yes, allow the notes to be entered.
            notesForm.Enabled = True

            'Initiate the control channel and trigger a test on fall of switch.
            driver.DoCaptureChannel(m_TestChannel)
            m_CapturedChannel = True
            ' While True, OnTimerSecondsTick starts logging by itself once the device enters a
            ' pre-test stage.
            m_advisedTimer = True

            'Add the timer as an advise stream to redraw the data.
            AddHandler driver.adviseTimerSecondsTick, AddressOf Me.OnTimerSecondsTick

            'Do not show the pass/fail icon yet.
            ShowPassFailIcon(False)

        Else

            'No, we are opening an existing file
            m_CloseDown = True

            'Yes, the file already exists, so read it in.
            m_OpenFileSuccess = LoadFile()

            'Show the pass/fail icon of the loaded file.
            ShowPassFailIcon(True)

        End If

        'was file opening successful ?
        If m_OpenFileSuccess Then

            'Yes, open was successful
            'Setup details about the graph.
            graph.Parameter = ps.GetParameter(0)
            ' LoadFile replaces ps and ds, so the graph is bound here rather than earlier. After a
            ' failed load this is skipped and OnVisibleChanged closes the form.
            graph.DataStore = ds
            graph.StandardName = suitTesterTestParams.StandardName

        End If

    End Sub

    'User clicked the close button
    Private Sub OnClosing(ByVal Sender As Object, ByVal E As System.ComponentModel.CancelEventArgs)

        'Try to close
        If m_LoggingTest Then

            'Logging a test, so ask the user if they accept it.
            E.Cancel = (MessageBox.Show(MESSAGEBOX_CLOSE_AND_ABORT_CONTENT, _
                                        MESSAGEBOX_CLOSE_AND_ABORT_CAPTION, _
                                        MessageBoxButtons.OKCancel, _
                                        MessageBoxIcon.Exclamation) <> _
                                        DialogResult.OK)

            'If the user selects OK
            If Not E.Cancel Then

                'Do not try and save again.
                m_CloseDown = True

                'Stop the seconds timer.
                RemoveHandler driver.adviseTimerSecondsTick, AddressOf Me.OnTimerSecondsTick

                'Close but *do not save* the file
                ClearFile()

            End If

        Else

            'Try to save the data, if it is not already saved.
            If Not m_CloseDown Then
                ' The file is saved on close only when a test was started and has not yet been
                ' saved, aborted or stopped by a driver error.
                SaveFile()
            End If

        End If

        'A cancelled close leaves the test, its channel and its handlers as they are.
        If E.Cancel Then
            Exit Sub
        End If

        'Release the driver.
        RemoveHandler driver.adviseDriverError, AddressOf Me.OnDriverError
        ' A new-test window releases its channel and then aborts it. A window that shows a saved
        ' or legacy file captured no channel and sends nothing to the tester.
        If m_CapturedChannel Then
            driver.DoReleaseChannel(m_TestChannel)
            driver.DoAbort(m_TestChannel)
        End If

        If (m_advisedTimer) Then
            'Remove the timer as an advise stream to redraw the data.
            RemoveHandler driver.adviseTimerSecondsTick, AddressOf Me.OnTimerSecondsTick
        End If

    End Sub

    'Move the notes box so that all of it is visible
    Private Sub OnResize(ByVal Sender As Object, ByVal E As System.EventArgs)

        'Note: Height of notes form never changes, only width
        If Me.WindowState <> FormWindowState.Minimized Then
            ' Keeps the notes box inside the graph panel after a resize. Only the position
            ' changes, never the size.
            Dim xPos As Integer = notesForm.Left
            Dim yPos As Integer = notesForm.Top

            If (notesForm.Right > panelGraph.Width) Then
                xPos = panelGraph.Width - notesForm.Width - 1
            End If

            ' Keeps a 30 pixel margin above the panel bottom. With a panel bottom of 200 and a box
            ' height of 85, the top becomes 85.
            If (notesForm.Bottom > panelGraph.Bottom - 30) Then
                yPos = panelGraph.Bottom - notesForm.Height - 30
            End If

            ' When the panel is smaller than the box, this pins the box to the top-left corner
            ' instead of going negative.
            xPos = Math.Max(xPos, 0)
            yPos = Math.Max(yPos, 0)

            'Set the new co-ordinates
            notesForm.Left = xPos
            notesForm.Top = yPos
        End If
    End Sub


    'Thrown when the form is closed (deallocated).
    Private Sub OnClose(ByVal Sender As Object, ByVal E As System.EventArgs)

        'Tell the main form that this form is now closed.
        CType(m_MainParentForm, MainForm).DisplayFormClosed(Me)

    End Sub

    'Thrown when the form is made visible or invisible
    Private Sub OnVisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs)

        'Close the form if the file could not be created or opened.
        If Not (m_OpenFileSuccess) Then
            ' A form cannot close itself inside its constructor, so a failed create or open is
            ' closed here, the first time it becomes visible, once Show has finished with it.
            Me.BeginInvoke(New MethodInvoker(AddressOf Me.Close))
        End If
    End Sub

    'Populate the flyover text in the status bar
    Private Sub StatusBar_MouseMove(ByVal Sender As System.Object, ByVal E As System.Windows.Forms.MouseEventArgs)

        Dim panel1right As Integer
        Dim point_location As Point

        'Get the mouse coordinates
        point_location = statusBar.PointToClient(System.Windows.Forms.Control.MousePosition)

        'Maximum x position (right border of the visible Start or Abort panel)
        If m_startingTest Then
            ' DisplayState gives either Start or Abort a width of 117 and the other a width of 0.
            ' The visible one therefore sets the hover limit.
            panel1right = statusBar.Panels(StatusBarPanels.controlPanelAbort).Width
        Else
            panel1right = statusBar.Panels(StatusBarPanels.controlPanelStart).Width
        End If

        'Switch on X coordinate of mouse
        If point_location.X <= panel1right Then
            'Mouse is over the Start/Abort panel.

            'Call the appropriate command
            If Not m_startingTest Then
                'Start a test is about to be started.
                statusBar.Panels(StatusBarPanels.controlPanelStart).BorderStyle = StatusBarPanelBorderStyle.Raised
                statusBar.Panels(StatusBarPanels.controlPanelAbort).BorderStyle = StatusBarPanelBorderStyle.Sunken
            ElseIf m_startingTest Then
                'A test is being currently performed.
                statusBar.Panels(StatusBarPanels.controlPanelAbort).BorderStyle = StatusBarPanelBorderStyle.Raised
                statusBar.Panels(StatusBarPanels.controlPanelStart).BorderStyle = StatusBarPanelBorderStyle.Sunken
            End If
        Else
            'Mouse is outside the Start/Abort panel.
            statusBar.Panels(StatusBarPanels.controlPanelStart).BorderStyle = StatusBarPanelBorderStyle.Sunken
            statusBar.Panels(StatusBarPanels.controlPanelAbort).BorderStyle = StatusBarPanelBorderStyle.Sunken
        End If
    End Sub

    ''' <summary>
    ''' Start and Abort are matched by panel object, so this depends on the StatusBarPanels indexes
    ''' matching the designer panel order.
    ''' </summary>
    Private Sub StatusBar_PanelClick(ByVal Sender As System.Object, ByVal E As System.Windows.Forms.StatusBarPanelClickEventArgs)
        'User has clicked on one of the status bar buttons

        If (E.StatusBarPanel.Equals(statusBar.Panels(StatusBarPanels.controlPanelStart))) Then
            'The Start button was clicked

            'Start logging.
            StartLogging()

        ElseIf (E.StatusBarPanel.Equals(statusBar.Panels(StatusBarPanels.controlPanelAbort))) Then
            'The Abort button was clicked.

            ClearFile()
        End If

    End Sub

    Private Sub StatusBar_MouseLeave(ByVal Sender As Object, ByVal E As EventArgs)
        statusBar.Panels(StatusBarPanels.controlPanelStart).BorderStyle = StatusBarPanelBorderStyle.Sunken
        statusBar.Panels(StatusBarPanels.controlPanelAbort).BorderStyle = StatusBarPanelBorderStyle.Sunken

    End Sub

    ''' <summary>
    ''' Handler for the driver's data timer, subscribed only between EnableTimerAdvise and
    ''' DisableTimerAdvise. Title and status updates go through the InvokeRequired-aware setters.
    ''' </summary>
    Private Sub DriverTimer(ByVal sender As Object)
        Dim pressure As Single = 0
        Dim mode As Driver.TEST_MODES = driver.GetMode(m_TestChannel, False)
        Dim thisReading As String = ""

        'Display the pressure and status on the screen
        Select Case mode

            Case Driver.TEST_MODES.TEST_RAW_PULSE
                thisReading = SUIT_TEST_INFLATING

                'Read in ADC value
                pressure = driver.ReadPressure(m_TestChannel)

                ' The pressure is formatted with the parameter's decimal places, for example
                ' "0.00" for 2.
                thisReading += pressure.ToString(PressureFormatString)

            Case Driver.TEST_MODES.TEST_RAW_START_PULSE
                thisReading = SUIT_TEST_STARTING
                'Read in ADC value
                pressure = driver.ReadPressure(m_TestChannel)

                thisReading += pressure.ToString(PressureFormatString)

            Case Driver.TEST_MODES.TEST_RAW_STABILISATION

                thisReading = SUIT_TEST_STABILISING

                'Read in ADC value
                pressure = driver.ReadPressure(m_TestChannel)

                thisReading += pressure.ToString(PressureFormatString)

            Case Driver.TEST_MODES.TEST_RAW_MONITOR

                thisReading = SUIT_TEST_PREPARING

                'Read in ADC value
                pressure = driver.ReadPressure(m_TestChannel)

                thisReading += pressure.ToString(PressureFormatString)

            Case Driver.TEST_MODES.TEST_SUIT

                thisReading = SUIT_TEST_IN_PROGRESS

                'Read in ADC value
                pressure = driver.ReadPressure(m_TestChannel)

                thisReading += pressure.ToString(PressureFormatString)

            Case Driver.TEST_MODES.TEST_FS

                thisReading = SUIT_TEST_FINISHED

                'Read in ADC value
                pressure = driver.ReadPressure(m_TestChannel)

            ' These modes leave thisReading empty. The status is then updated only while
            ' m_startingTest is True.
            Case Driver.TEST_MODES.TEST_NONE, Driver.TEST_MODES.TEST_LS
                'Do nothing

        End Select

        'Only add the parameter to the graph when we have something to display
        If mode = Driver.TEST_MODES.TEST_SUIT OrElse mode = Driver.TEST_MODES.TEST_FS Then

            'Add values to the Parameter set and the Datastore
            If pressure <> -1 Then

                'Add the pressure to the Parameter.
                ps.GetParameter(0).Value = pressure

                'Create a new row within the store and add the value to the store at the current row index.
                ds.CreateNewRow()
                ' The parameter value must be set before SetValue, because the row is filled from
                ' the parameter object.
                ds.SetValue(ps.GetParameter(0))
                ds.CommitDataRow()

                'Redraw the graph depending on the current user option.
                graph.Invalidate()

            End If

        End If

        'Test finished state can only occur when this method is called from the control channel
        If thisReading.StartsWith(SUIT_TEST_FINISHED) Then

            'Stop the seconds timer so that a new test is not started.
            RemoveHandler driver.adviseTimerSecondsTick, AddressOf Me.OnTimerSecondsTick

            ' PassFail must be read before ShowPassFailIcon, which copies it to the graph.
            suitTesterTestParams.PassFail = driver.ReadResult(m_TestChannel)

            If suitTesterTestParams.PassFail Then
                thisReading += SUIT_PASS
            Else
                thisReading += SUIT_FAIL
            End If

            'Test has finished
            DisableTimerAdvise()

            ' Clearing m_CreateNewFile switches DisplayState to the saved-file view, hides Start
            ' and Abort, and makes EnablePrintMenu return True.
            m_startingTest = False
            m_CreateNewFile = False

            'Display the state of the program
            DisplayState()

            CType(m_MainParentForm, MainForm).UpdateMenus()

            'Set the form title to contain the filename.
            SetFormText(DISPLAYFORM_TITLE_SUITCHECK & GetSuitDescriptor() & " - " & m_FileName)

            'Show the pass/fail icon.
            ShowPassFailIcon(True)

            'Release the channel.
            RemoveHandler driver.adviseDriverError, AddressOf Me.OnDriverError
            ' The channel is released here, and OnClosing releases it again when the window
            ' closes.
            driver.DoReleaseChannel(m_TestChannel)
        End If

        'Only update the screen if specified.
        If m_startingTest OrElse thisReading.StartsWith(SUIT_TEST_FINISHED_PREFIX) Then

            'Update the reading display on the form
            SetStatusText(StatusBarPanels.datePanel, thisReading)

            'Display the moving time
            Dim CurrentTestType As String = STAGE_PREFIX
            CurrentTestType += GetModeString(mode)

            If (thisReading.StartsWith(SUIT_TEST_PREPARING)) AndAlso ds.NumReadings > 0 Then
                'Display pressure reading
                CurrentTestType += LAST_READING
                ' This shows the last stored reading from the data store, not the value read on
                ' this tick.
                pressure = CSng(ds.GetValue(ps.GetParameter(0), ds.NumReadings - 1))
                CurrentTestType += pressure.ToString(PressureFormatString)
            End If

            SetStatusText(StatusBarPanels.statusPanel, CurrentTestType)
        End If
    End Sub

    'Implementation of printing
    Private Sub OnPrintPage(ByVal Sender As Object, ByVal E As System.Drawing.Printing.PrintPageEventArgs)

        'this sets the co-ordinates for the display area in the TestDisplayForm
        'also setting the Notes for printing, but not the intermediate results
        graph.Header = SUIT_TEST_TITLE

        ' These three footers and the notes are printed with the graph. The result comes from
        ' m_result, which is set by SaveFile or LoadFile.
        Dim FileName As String = SUIT_FILENAME & m_FileName & ")"
        Dim SuitNumber As String = ""

        If Not m_SuitNumber = "" Then
            SuitNumber += SUIT_SUIT_NUMBER & m_SuitNumber & ")"
        Else
            SuitNumber += SUIT_NO_SUIT_NUMBER
        End If

        Dim TestTimeDateResult As String = ""


        ' CreationDate is set when a new file is made or read from the loaded file, so it can
        ' differ from the print time on the next line.
        TestTimeDateResult += SUIT_SUIT_TESTCREATE & m_file.CreationDate.ToString(SUIT_DATEFORMAT_PRINT) & ")"
        TestTimeDateResult += SUIT_SUIT_TESTPRINT & System.DateTime.Now.ToString(SUIT_DATEFORMAT_PRINT) & ")"
        TestTimeDateResult += vbTab & "Result:(" & m_result & ")"

        graph.Footer1 = FileName
        graph.Footer2 = SuitNumber
        graph.Footer3 = TestTimeDateResult
        graph.Notes = notesForm.Notes
        ' Mono's printers place text in points whatever the page unit, so a printed page is drawn
        ' in points; the preview keeps its own unit.
        If Not CType(Sender, System.Drawing.Printing.PrintDocument).PrintController.IsPreview Then
            E.Graphics.PageUnit = GraphicsUnit.Point
        End If
        graph.PrintGraph(E)

    End Sub

    Private Sub OnDriverError(ByVal Sender As Object, ByVal Message As String)

        'Disable the timer advise so that a file write will not be beaten.
        DisableTimerAdvise()

        'Test has finished
        m_CloseDown = True
        m_TestFinished = False
        m_startingTest = False
        m_CreateNewFile = False

        'Set the form text. The channel is read now, before the tester is closed below.
        Dim abortedTitle As String = SUIT_TEST_ABORTED_TITLE & GetSuitDescriptor() & " - " & m_FileName
        SetFormText(abortedTitle)

        'Modify the status bar to reflect the change.
        SetStatusWidth(StatusBarPanels.controlPanelStart, 117)
        ' After an error, Start is shown with width 117 and Abort is hidden, which is the same
        ' layout as ClearFile.
        SetStatusWidth(StatusBarPanels.controlPanelAbort, 0)
        SetStatusText(StatusBarPanels.datePanel, SUIT_TEST_ABORTED)
        SetStatusText(StatusBarPanels.statusPanel, "")


        CType(m_MainParentForm, MainForm).CloseDevice()   'Make sure this open file does not affect the graph.

        'Display the state of the program
        DisplayState()

        CType(m_MainParentForm, MainForm).UpdateMenus()


        'The title keeps the abort notice, channel and file name.
        SetFormText(abortedTitle)

        ' The message box is modal, so it runs only after the form state and menus have been
        ' updated.
        MessageBox.Show(MESSAGE_DRIVER_ERROR & Message)

    End Sub

    ''' <summary>
    ''' MainForm rebuilds its menus from whichever DisplayForm is active, so this runs on every
    ''' activation.
    ''' </summary>
    Private Sub OnActivated(ByVal Sender As Object, ByVal E As System.EventArgs)
        'Keep the main form updated - needed for MDI. 
        CType(m_MainParentForm, MainForm).UpdateMenus()
    End Sub

    'Thrown every second (advised for device)
    Private Sub OnTimerSecondsTick(ByVal Sender As Object)
        ' Handler for the once-a-second driver tick. It starts logging as soon as the device
        ' reports a pre-test stage, which is how a test started on the tester is picked up.
        Dim mode As Driver.TEST_MODES

        If m_advisedTimer Then

            'Get the stage of the test
            mode = driver.GetMode(m_TestChannel, True)

            If mode = Driver.TEST_MODES.TEST_RAW_PULSE OrElse mode = Driver.TEST_MODES.TEST_RAW_START_PULSE OrElse mode = Driver.TEST_MODES.TEST_RAW_MONITOR OrElse mode = Driver.TEST_MODES.TEST_RAW_STABILISATION OrElse mode = Driver.TEST_MODES.TEST_LS Then
                ' On a two-channel tester, the other channel is aborted only when it is free, so a
                ' test running there is not interrupted.
                If driver.NumChannels <> 1 Then

                    'Reset the other test channel if it is available.
                    If m_TestChannel = 0 Then
                        'Reset the opposite channel if it is available
                        If (driver.TestChannelAvailableB) Then
                            driver.DoAbort(1)
                        End If
                    Else
                        'Reset the opposite channel if it is available
                        If (driver.TestChannelAvailableA) Then
                            driver.DoAbort(0)
                        End If
                    End If

                End If

                StartLogging()
                ' StartLogging clears m_advisedTimer, so this automatic start happens only once
                ' until ClearFile sets it True again.
                CType(m_MainParentForm, MainForm).StartAllTests()
            End If
        End If

    End Sub

    ''' <summary>
    ''' These delegates let the setters below marshal themselves onto the UI thread.
    ''' </summary>
    Private Delegate Sub SetFormTextCallback(ByVal text As String)
    Private Delegate Sub SetStatusWidthCallback(ByVal [panel] As Integer, ByVal [width] As Integer)
    Private Delegate Sub SetStatusTextCallback(ByVal [panel] As Integer, ByVal [info] As String)

    Public Sub SetFormText(ByVal text As String)

        ' InvokeRequired required compares the thread ID of the 
        ' calling thread to the thread ID of the creating thread. 
        ' If these threads are different, it returns true. 
        If Me.InvokeRequired Then
            Dim d As New SetFormTextCallback(AddressOf SetFormText)
            ' Invoke is synchronous, so the caller waits until the title has been set on the UI
            ' thread.
            Me.Invoke(d, New Object() {text})
        Else
            Me.Text = text
        End If
    End Sub

    Public Sub SetStatusWidth(ByVal [panel] As Integer, ByVal [width] As Integer)

        If statusBar.InvokeRequired Then
            Dim d As New SetStatusWidthCallback(AddressOf SetStatusWidth)
            ' statusBar is created on the form's thread, so invoking through Me reaches the same
            ' thread.
            Me.Invoke(d, New Object() {[panel], [width]})
        Else
            statusBar.Panels([panel]).Width = [width]
        End If
    End Sub

    Public Sub SetStatusText(ByVal [panel] As Integer, ByVal [info] As String)

        If statusBar.InvokeRequired Then
            Dim d As New SetStatusTextCallback(AddressOf SetStatusText)
            Me.Invoke(d, New Object() {[panel], [info]})
        Else
            statusBar.Panels([panel]).Text = info
        End If
    End Sub

    'Show or hide the pass/fail icon on the graph
    Private Sub ShowPassFailIcon(ByVal show As Boolean)
        ' Passed must be set before the icon is shown so the correct icon is drawn.
        graph.Passed = suitTesterTestParams.PassFail
        graph.ShowPassFailIcon = show
    End Sub

    'Determine whether or not the print menu can be enabled.
    Public Function EnablePrintMenu() As Boolean

        ' Printing is allowed only once the window no longer holds an unfinished new test.
        EnablePrintMenu = Not m_CreateNewFile

    End Function

    'Determine whether or not the print command can be issued.
    Public Function CanPrint() As Boolean

        ' True only after a save or a successful load, and cleared again by ClearFile and driver
        ' errors.
        CanPrint = m_TestFinished

    End Function


#End Region

    'Privates

    ' Methods

    'Sets up the format for a string when displaying the pressure
    Private Sub SetFormatForPressure()
        ' Builds a .NET custom format from the parameter's decimal places: 0 gives "0" and 3 gives
        ' "0.000". If there is no parameter, 0 places are used.
        Dim formatString As String = "0"
        Dim thisNumDP As Integer = 0

        If ps.GetParameter(0) IsNot Nothing Then
            thisNumDP = ps.GetParameter(0).DecimalPlaces
        End If

        'Loop depending on how many decimal places the
        'array should contain
        If thisNumDP > 0 Then

            formatString += "."

            Dim dpIdx As Integer
            For dpIdx = 0 To thisNumDP - 1
                formatString += "0"
            Next
        End If
        PressureFormatString = formatString
    End Sub


    'Returns the suitdescriptor string. Empty for a system with 1 test channel
    Private Function GetSuitDescriptor() As String
        ' Only a two-channel tester adds a suit descriptor to the title. Channel 0 is A and any
        ' other channel is B.
        If driver.NumChannels = 2 Then
            'Get the suit dependant upon which channel the file is associated with.
            If m_TestChannel = 0 Then
                GetSuitDescriptor = DISPLAYFORM_TITLE_SUIT_A
            Else
                GetSuitDescriptor = DISPLAYFORM_TITLE_SUIT_B
            End If
            Return GetSuitDescriptor
        End If

        Return ""
    End Function

    'Setup the test set up parameters
    Private Sub setupSuitTesterTestParams()

        suitTesterTestParams.MaxPressure = driver.MaxPressure
        suitTesterTestParams.MinPressure = driver.MinPressure
        suitTesterTestParams.LimPressure = driver.LimPressure
        suitTesterTestParams.PassFail = False
        suitTesterTestParams.TesterSerialNumber = driver.SerialNumber
        suitTesterTestParams.TesterCalDate = driver.CalDate
        suitTesterTestParams.TesterFWVersion = driver.FWVersion
        suitTesterTestParams.TesterHWVersion = driver.HWVersion
        suitTesterTestParams.StandardName = driver.StandardName

        m_Units = driver.UnitsString
        m_MaxSamples = driver.MaxSamples

        'Create the pressure parameter
        Dim tmpPrmtr As New Parameter(SUIT_GRAPH_TITLE_PRESSURE, Parameter.DataTypes.Single)
        ' This is the only parameter, and all other code reaches it as GetParameter(0).
        tmpPrmtr.Units = m_Units
        tmpPrmtr.ShortName = ""
        tmpPrmtr.DecimalPlaces = driver.DecimalPlaces
        tmpPrmtr.AlarmAllowed = False
        tmpPrmtr.MaxValue = suitTesterTestParams.MaxPressure
        tmpPrmtr.MinValue = suitTesterTestParams.MinPressure
        tmpPrmtr.AlarmLow = suitTesterTestParams.LimPressure
        tmpPrmtr.NullString = "x"

        'Add the parameter to the parameter set and the datastore.
        ps.AddParameter(tmpPrmtr)
        ' The data store and parameter set share this one Parameter object, so setting its Value
        ' feeds the next stored row.
        ds.AddParameter(ps.GetParameter(0))

        graph.Invalidate()

    End Sub


    'General properties

    'Properties
    Public ReadOnly Property CanClose() As Boolean
        Get
            ' A window that is logging a test reports that it cannot close.
            CanClose = (Not m_LoggingTest)
        End Get
    End Property

    Public ReadOnly Property PrintDocument() As System.Drawing.Printing.PrintDocument
        Get
            PrintDocument = printDoc
        End Get
    End Property

    ''' <summary>
    ''' Panel 0 is the 1-pixel spacer, so the indexes start at 1 and must follow the AddRange order
    ''' in the designer.
    ''' </summary>
    Private Enum StatusBarPanels As Integer
        controlPanelStart = 1
        controlPanelAbort = 2
        datePanel = 3
        statusPanel = 4
    End Enum

    Private Structure TestParameters
        Public MaxPressure As Single
        Public MinPressure As Single
        Public LimPressure As Single
        Public PassFail As Boolean
        Public TesterCalDate As System.DateTime
        Public TesterSerialNumber As Integer
        Public TesterFWVersion As Integer
        Public TesterHWVersion As Integer
        Public StandardName As String
    End Structure

End Class
End Namespace
