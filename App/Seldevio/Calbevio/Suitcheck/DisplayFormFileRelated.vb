Namespace Seldevio.Calbevio.Suitcheck
Partial Public Class DisplayForm

#Region "File Handling"
    'Save the file to disk on this form
    Public Sub SaveFile()
        ' Writes the header, notes, parameter set and data store, then locks the notes box and
        ' adds the result lines to it.
        Dim i As Integer

        'Store the notes components
        m_notes.Clear()

        'Remove all the non "" length lines
        If notesForm.Notes <> TEST_METHOD_NAME Then

            'Read in the notes
            Dim notes As String = notesForm.Notes

            'Split based upon a CRLF
            Dim seperators(1) As Char
            ' Cr and Lf are separate separators, so each CRLF produces an empty entry. The ""
            ' check below drops those entries.
            seperators(0) = ControlChars.Cr
            seperators(1) = ControlChars.Lf

            'Store in an array.
            Dim notesArray() As String = notes.Split(seperators)

            Dim noteLine As String
            For Each noteLine In notesArray

                ' Result lines added to the notes after a save or load are excluded, so they are
                ' not stored again as user notes.
                If noteLine <> NOTES_PASSED_RESULT_STRING AndAlso noteLine <> NOTES_FAILED_RESULT_STRING AndAlso noteLine <> "" Then
                    m_notes.Add(noteLine)
                End If

            Next

        End If

        ' Write the file header.
        m_file.RemoveCustomFileStrings()
        m_file.AddCustomFileString(HEADER_FILE_RESULT, suitTesterTestParams.PassFail.ToString)
        ' NUMLINES must equal the number of note entries written below, because LoadFile reads
        ' exactly that many.
        m_file.AddCustomFileString(HEADER_FILE_NUMLINES, m_notes.Count.ToString)
        m_file.AddCustomFileString(HEADER_FILE_SUITNUMBER, m_SuitNumber)
        m_file.AddCustomFileString(HEADER_FILE_NUMSAMPLES, m_MaxSamples.ToString)
        m_file.AddCustomFileString(HEADER_FILE_CALIBRATION, suitTesterTestParams.TesterSerialNumber.ToString)
        ' The calibration date is written with DEVICE_DATE_FORMAT in the CI culture. LoadFile
        ' reads it back with DateTime.Parse using CI.
        m_file.AddCustomFileString(HEADER_FILE_CALDATE, suitTesterTestParams.TesterCalDate.ToString(DEVICE_DATE_FORMAT, CI))
        m_file.AddCustomFileString(HEADER_FILE_CALFWVERS, suitTesterTestParams.TesterFWVersion.ToString)
        m_file.AddCustomFileString(HEADER_FILE_CALHWVERS, suitTesterTestParams.TesterHWVersion.ToString)
        m_file.AddCustomFileString(HEADER_FILE_STANDARD, suitTesterTestParams.StandardName)

        'Write the notes
        For i = 0 To m_notes.Count - 1
            ' Note keys are the prefix followed by 0 to Count-1. For 3 notes these are prefix0,
            ' prefix1 and prefix2.
            m_file.AddCustomFileString(HEADER_FILE_USERLINEPREFIX & i.ToString, CStr(m_notes(i)))
        Next

        'Set the parameters and datastore
        m_file.ParameterSet = ps
        m_file.DataStore = ds


        'Save to file; a file that could not be written is not marked as saved.
        If Not m_file.WriteXML(m_FilePath & "\" & m_FileName, 3) Then
            Exit Sub
        End If
        ' Marks the data as saved so that OnClosing does not write it a second time.
        m_CloseDown = True

        'Notify successful file save
        m_TestFinished = True

        'Update the notes.
        notesForm.Notes += CR_CHARACTER & LF_CHARACTER & FILE_RESULT_STRING & CSng(ds.GetValue(ps.GetParameter(0), ds.NumReadings - 1)).ToString(CI) & ps.GetParameter(0).Units
        notesForm.Notes += CR_CHARACTER & LF_CHARACTER & FILE_CAL_DATE_STRING & suitTesterTestParams.TesterCalDate.ToString(DEVICE_DATE_FORMAT, CI)
        notesForm.Notes += CR_CHARACTER & LF_CHARACTER & FILE_CAL_NUMBER_STRING & suitTesterTestParams.TesterSerialNumber.ToString

        ' After saving, the notes can no longer be edited.
        notesForm.Enabled = False
        Me.Text = m_FileName & SAVED_TITLE_SUFFIX

        If suitTesterTestParams.PassFail Then
            m_result = NOTES_PASSED_RESULT_STRING
        Else
            m_result = "Failed"
        End If

        DisplayState()

    End Sub

    'Displays the state of the program - start or abort enabled,
    ' or the details of a saved or loaded file
    Private Sub DisplayState()


        ' A new file shows either Start or Abort. A finished or loaded file hides both and shows
        ' the suit number, result and creation date.
        If m_CreateNewFile Then

            'Check whether status bar contains start test information
            If Not m_startingTest Then
                'Inform user that a test can be started
                SetStatusWidth(StatusBarPanels.controlPanelStart, 117)
                SetStatusWidth(StatusBarPanels.controlPanelAbort, 0)

            Else
                'Inform the user that a test can be stopped on this channel
                SetStatusWidth(StatusBarPanels.controlPanelStart, 0)
                SetStatusWidth(StatusBarPanels.controlPanelAbort, 117)
            End If
        Else
            'Display the name of this unit
            SetStatusWidth(StatusBarPanels.controlPanelStart, 0)
            SetStatusWidth(StatusBarPanels.controlPanelAbort, 0)


            Dim s As String = SUIT_UNIT

            If m_SuitNumber <> "" Then
                s += m_SuitNumber
            Else
                s += SUIT_NO_SUIT_NUMBER
            End If

            ' m_result is "Passed" or "Failed" after a save or load.
            s += OPEN_BRACKET & m_result & ")"
            SetStatusText(StatusBarPanels.statusPanel, s)

            'Second panel
            SetStatusText(StatusBarPanels.datePanel, STATUS_FILE_CREATION_DATE & m_file.CreationDate.ToString(DATE_CREATION_FORMAT))

        End If
    End Sub


    'Checks if file exists or if it is a 'valid' file type
    Private Function ReadMonitFile() As Boolean

        'Set useful variables
        Dim loadErrMsg As String = ""
        ' Reads the older text format. The layout is: a header line, the creation date, the test
        ' mode, a units line, a suit line, "-", the suit and unit line, a blank line, note lines
        ' up to "-", then one pressure value per line.
        Dim lineRead As String = ""
        Dim dataFormatString(0) As String
        dataFormatString(0) = LOAD_MONIT_DATA_FORMAT

        'The date format
        Dim dateCulture As System.IFormatProvider
        dateCulture = New System.Globalization.CultureInfo(MET_CULTURE_ENGLISH_STRING, True)

        'Inialize input stream
        Dim strm As System.IO.FileStream = New System.IO.FileStream(m_FilePath & LOCATION_SEPERATOR & m_FileName, IO.FileMode.Open)
        Dim filestream As System.IO.StreamReader = New System.IO.StreamReader(strm)

        Try

            'Unique identifier
            lineRead = filestream.ReadLine()
            ' ReadLine returns Nothing at end of file, so a truncated file fails on the string
            ' calls and is reported by the Catch below.
            If lineRead.StartsWith(FILE_HEADER_SUITCHECK_VERSION) = False Then
                Throw New Exception(FILE_HEADER_SUITCHECK_V_NOT_FOUND)
            End If

            'Read in date test data was created
            lineRead = filestream.ReadLine()
            ' The date must match LOAD_MONIT_DATA_FORMAT exactly, apart from extra white space.
            m_file.CreationDate = DateTime.ParseExact(lineRead, dataFormatString, dateCulture, Globalization.DateTimeStyles.AllowWhiteSpaces)

            'Read in the test mode 
            lineRead = filestream.ReadLine()      'eg. Legacy, Enhanced leak

            'Read in the units
            m_Units = filestream.ReadLine()
            ' The first 6 characters of the line are dropped, which leaves only the units text.
            m_Units = m_Units.Substring(6, m_Units.Length - 6)         'eg. Units:" kPa"

            'Read in Suit type (middle or small)
            m_suit = filestream.ReadLine()
            ' The first 9 characters of the line are dropped, which leaves only the suit text.
            m_suit = m_suit.Substring(9, m_suit.Length - 9)         'eg. Suit:" Middle" 

            'Setup suit tester pressure limits
            SetupSuitTester()

            graph.MaxSamples = m_MaxSamples

            'Read in the divider
            lineRead = filestream.ReadLine()

            If lineRead <> "-" Then
                Throw New Exception(FILE_DATA_DIVIDER_NOT_FOUND)
            End If

            'Read in the suit number and unit name
            lineRead = filestream.ReadLine()

            ' The suit number runs up to and including the first ")". If ")" is at index 9, the
            ' number is characters 0 to 9 and the unit name starts at index 13, three characters
            ' later.
            m_SuitNumber = lineRead.Substring(0, lineRead.IndexOf(")") + 1)

            m_unitName = lineRead.Substring(m_SuitNumber.Length + 3, lineRead.Length - m_SuitNumber.Length - 3)

            m_SuitNumber = StringHelperClass.TrimStartOfStr(m_SuitNumber, PREFIX_SUIT_TEST_DESCRIP, True)
            m_SuitNumber = StringHelperClass.TrimEndOfStr(m_SuitNumber, ")", True)
            m_SuitNumber = m_SuitNumber.Trim

            m_unitName = StringHelperClass.TrimStartOfStr(m_unitName, PREFIX_DEVICE_TYPE, True)
            m_unitName = StringHelperClass.TrimEndOfStr(m_unitName, ")", True)
            m_unitName = m_unitName.Trim

            'Do not read in result, as this should be calculated based upon the sensitivity set by the instrument currently in use.
            m_result = PASSED

            'Read in the empty line
            lineRead = filestream.ReadLine


            'Read in the Notes.
            lineRead = filestream.ReadLine
            ' The first 8 characters are dropped. Leading spaces are then trimmed, and an empty
            ' first note is not stored.
            lineRead = lineRead.Substring(8, lineRead.Length - 8)

            Dim spaceCharacter(0) As Char
            spaceCharacter(0) = " "c

            lineRead = lineRead.TrimStart(spaceCharacter)

            If lineRead <> "" Then
                m_notes.Add(lineRead)
            End If

            lineRead = filestream.ReadLine

            While lineRead <> "-"

                ' A file that ends before the divider after the notes lacks that divider.
                If lineRead Is Nothing Then
                    Throw New Exception(FILE_DATA_DIVIDER_NOT_FOUND)
                End If

                m_notes.Add(lineRead)

                lineRead = filestream.ReadLine


            End While

            'Read into the notes string
            Dim notesStr As String = ""

            For cnt As Integer = 0 To m_notes.Count - 1
                notesStr += CStr(m_notes(cnt)) & CR_CHARACTER & LF_CHARACTER
            Next

            notesForm.Notes = notesStr
            notesForm.Enabled = False

            'Create the pass/fail criteria
            Dim tmpPrmtr As New Parameter(SUIT_GRAPH_TITLE_PRESSURE, Parameter.DataTypes.Single)
            tmpPrmtr.Units = m_Units
            tmpPrmtr.ShortName = ""
            ' Legacy data is shown with no decimal places.
            tmpPrmtr.DecimalPlaces = 0
            tmpPrmtr.AlarmAllowed = False
            tmpPrmtr.MaxValue = suitTesterTestParams.MaxPressure
            tmpPrmtr.MinValue = suitTesterTestParams.MinPressure
            tmpPrmtr.AlarmLow = suitTesterTestParams.LimPressure
            tmpPrmtr.NullString = "x"

            'Add the parameter to the parameter set.
            ps.AddParameter(tmpPrmtr)

            'Reinitiate the ds.
            ds.AddParameter(ps.GetParameter(0))

            'Read in the entire file line by line until the end of it
            lineRead = filestream.ReadLine
            While lineRead <> "" AndAlso lineRead IsNot Nothing


                ' Single.Parse uses the current culture. A line that fails to parse ends the load
                ' through the Catch.
                Dim reading As Single = Single.Parse(lineRead)

                ps.GetParameter(0).Value = reading

                'Create a new row within the store and add the value to the store at the current row index.
                ds.CreateNewRow()
                ds.SetValue(ps.GetParameter(0))
                ds.CommitDataRow()


                lineRead = filestream.ReadLine

            End While

            'Yes, file is 'valid'
            Return True

        Catch filereadex As Exception
            MessageBox.Show(MESSAGEBOX_ERROR & filereadex.Message & ")")
        Finally
            ' Closing the StreamReader also closes the underlying FileStream.
            filestream.Close()
        End Try

        Return False

    End Function

    ''' <summary>
    ''' Sets the pressure limits and sample count for legacy files from the suit and units text,
    ''' since that format stores neither. Calibration details are cleared because they are unknown.
    ''' </summary>
    Private Sub SetupSuitTester()

        'Set the initial calibration parameters
        suitTesterTestParams.PassFail = False
        suitTesterTestParams.TesterCalDate = DateTime.MinValue
        suitTesterTestParams.TesterFWVersion = 0
        suitTesterTestParams.TesterHWVersion = 0
        suitTesterTestParams.TesterSerialNumber = 0

        ' Middle and small suits use 360 samples and every other suit uses 240. When the units
        ' text matches no branch, the pressure limits are left unchanged.
        If m_suit = MIDDLE_SUIT Or m_suit = SMALL_SUIT Then

            'Set max samples
            m_MaxSamples = 360

            'Calibrate up the graph for both types of suit for kilo-Pascals
            If m_Units = PRESSURE_KPA Then

                'Setup for a small type suit in kPa  
                suitTesterTestParams.MaxPressure = 1800
                suitTesterTestParams.MinPressure = 1250
                suitTesterTestParams.LimPressure = 1350

            ElseIf m_Units = PRESSURE_BAR Then

                'Setup for a small type suit in Bar   
                suitTesterTestParams.MaxPressure = 18
                suitTesterTestParams.MinPressure = 12.5F
                suitTesterTestParams.LimPressure = 13.5F

            ElseIf m_Units = PRESSURE_MM_OF_HG Then

                'Setup for a small type suit in mm of Hg      
                suitTesterTestParams.MaxPressure = 184
                suitTesterTestParams.MinPressure = 127
                suitTesterTestParams.LimPressure = 138

            ElseIf m_Units = PRESSURE_IN_OF_H2O Then

                'Setup for a small type suit in inches of H2O
                suitTesterTestParams.MaxPressure = 7.2F
                suitTesterTestParams.MinPressure = 5
                suitTesterTestParams.LimPressure = 5.4F

            End If

        Else

            'Set max samples
            m_MaxSamples = 240

            If m_Units = PRESSURE_KPA_FULLBODY Then

                'Setup for a full body type suit in kPa   
                suitTesterTestParams.MaxPressure = 1270
                suitTesterTestParams.MinPressure = 700
                suitTesterTestParams.LimPressure = 800

            ElseIf m_Units = PRESSURE_BAR_FULLBODY Then

                'Setup for a full body   type suit in Bar
                suitTesterTestParams.MaxPressure = 12.7F
                suitTesterTestParams.MinPressure = 7
                suitTesterTestParams.LimPressure = 8

            ElseIf m_Units = PRESSURE_MM_OF_HG_FULLBODY Then

                'Setup for a full body type suit in mm of Hg   
                suitTesterTestParams.MaxPressure = 129.5F
                suitTesterTestParams.MinPressure = 71.1F
                suitTesterTestParams.LimPressure = 81.5F

            ElseIf m_Units = "In H2O" Then

                'Setup for a full body type suit in inches of H2O
                suitTesterTestParams.MaxPressure = 5.1F
                suitTesterTestParams.MinPressure = 2.8F
                suitTesterTestParams.LimPressure = 3.2F

            End If
        End If


    End Sub

    ' Load the file shown on the Display Form.
    Private Function LoadFile() As Boolean

        ' Legacy files go through ReadMonitFile. All other files are read by the FileManager.
        Dim returnVal As Boolean = False

        Me.Text = m_FileName & READ_ONLY_TITLE_SUFFIX

        ' File load occurs here
        If System.IO.Path.GetExtension(m_FileName) = LEGACY_FILE_FORMAT Then
            ' Legacy files stop here, so the header-based steps below apply only to FileManager
            ' files.
            returnVal = ReadMonitFile()

        ElseIf (m_file.ReadData(m_FilePath & LOCATION_SEPERATOR & m_FileName)) Then

            'Transfer the parameter set and datastore.
            ps = m_file.ParameterSet
            ' These replace the objects created in the constructor, and the constructor binds the
            ' graph to them after LoadFile returns.
            ds = m_file.DataStore

            'Read into the notes string
            m_notes.Clear()
            notesForm.Notes = ""
            notesForm.Enabled = False

            ' Each number or date read in this branch must be present and parse, or an exception
            ' leaves LoadFile. A missing text header reads as empty.
            Dim count As Integer = Int32.Parse(m_file.GetCustomFileString(HEADER_FILE_NUMLINES))
            m_SuitNumber = m_file.GetCustomFileString(HEADER_FILE_SUITNUMBER)
            Dim ctr As Integer = 0

            While ctr < count
                m_notes.Add(m_file.GetCustomFileString(HEADER_FILE_USERLINEPREFIX & ctr.ToString))
                notesForm.Notes += CStr(m_notes(ctr))

                ' Notes are joined with CRLF between lines but not after the last one, so 3 notes
                ' give 2 separators.
                If ctr < count - 1 Then
                    notesForm.Notes += CR_CHARACTER & LF_CHARACTER
                End If

                ctr += 1
            End While

            notesForm.Notes += NOTES_PASSED_RESULT_NEXT_LINE
            ' An empty data store gets no result line.
            If (ds.NumReadings > 0) Then
                notesForm.Notes += FILE_RESULT_STRING & CSng(ds.GetValue(ps.GetParameter(0), ds.NumReadings - 1)).ToString(CI) & ps.GetParameter(0).Units
            End If


            'Store the number of samples
            m_MaxSamples = Integer.Parse(m_file.GetCustomFileString(HEADER_FILE_NUMSAMPLES))
            'Set the samples on the graph
            graph.MaxSamples = m_MaxSamples

            'Read the test result details in
            suitTesterTestParams.PassFail = Boolean.Parse(m_file.GetCustomFileString(HEADER_FILE_RESULT))
            suitTesterTestParams.TesterCalDate = DateTime.Parse(m_file.GetCustomFileString(HEADER_FILE_CALDATE), CI)
            suitTesterTestParams.TesterSerialNumber = Integer.Parse(m_file.GetCustomFileString(HEADER_FILE_CALIBRATION))
            suitTesterTestParams.TesterFWVersion = Integer.Parse(m_file.GetCustomFileString(HEADER_FILE_CALFWVERS))
            suitTesterTestParams.TesterHWVersion = Integer.Parse(m_file.GetCustomFileString(HEADER_FILE_CALHWVERS))

            Dim askWhichStdForm As Global.Suitcheck.AskWhichStandardForm

            ' Only file version 3 and later store the standard. For older files the user is asked,
            ' and when several options are set the last one checked wins, with Custom checked
            ' last.
            If m_file.FileVersion > 2 Then
                suitTesterTestParams.StandardName = m_file.GetCustomFileString(HEADER_FILE_STANDARD)
            Else
                'Get the standard based upon which the file is done on.
                askWhichStdForm = New Global.Suitcheck.AskWhichStandardForm
                If askWhichStdForm.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                    If askWhichStdForm.ISO17491Method1 Then
                        suitTesterTestParams.StandardName = STANDARD_ISO17491_M1
                    End If
                    If askWhichStdForm.ISO17491Method2 Then
                        suitTesterTestParams.StandardName = STANDARD_ISO17491_M2
                    End If
                    If askWhichStdForm.HEADS Then
                        suitTesterTestParams.StandardName = STANDARD_HEADS
                    End If
                    If askWhichStdForm.Custom Then
                        suitTesterTestParams.StandardName = STANDARD_CUSTOM
                    End If
                Else
                    ' If the dialog is cancelled, the default standard is used.
                    suitTesterTestParams.StandardName = STANDARD_DEFAULT
                End If
                askWhichStdForm.Dispose()
            End If

            'Regenerate the notes
            notesForm.Notes += SUIT_FILE_NO & CR_CHARACTER & LF_CHARACTER
            notesForm.Notes += "Suit Tester Calibrated: " & suitTesterTestParams.TesterCalDate.ToString("ddMMMyyyy", CI)
            notesForm.Notes += vbCrLf
            notesForm.Notes += "Suit Tester Serial No.: " & suitTesterTestParams.TesterSerialNumber.ToString

            If suitTesterTestParams.PassFail Then
                m_result = "Passed"
            Else
                m_result = "Failed"
            End If

            returnVal = True
        End If

        If returnVal Then
            DisplayState()
            ' m_TestFinished enables CanPrint for the loaded file.
            m_TestFinished = True
        End If

        Return returnVal

    End Function

#End Region

    'Graphing methods
    Private Sub DisableTimerAdvise()
        ' m_LoggingTest tracks the DriverTimer subscription. CanClose and OnClosing read it.
        m_LoggingTest = False
        RemoveHandler driver.adviseTimerTick, AddressOf DriverTimer
    End Sub

    Private Sub EnableTimerAdvise()
        m_LoggingTest = True
        AddHandler driver.adviseTimerTick, AddressOf DriverTimer
    End Sub

    'Clear the data regarding the current display
    Private Sub ClearFile()

        'No file saved
        m_TestFinished = False
        ' Aborts this channel and any free other channel, drops the readings, and re-arms the
        ' automatic start. No file is written.
        m_CloseDown = True
        m_startingTest = False

        'No more timer events.
        DisableTimerAdvise()

        'Abort the test
        driver.DoAbort(m_TestChannel)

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

        Me.Text = PRODUCT_NAME & GetSuitDescriptor() & DISPLAYFORM_TITLE_CLOSED & m_FileName

        'Set up the status bar
        SetStatusWidth(StatusBarPanels.controlPanelStart, 117)
        SetStatusWidth(StatusBarPanels.controlPanelAbort, 0)
        SetStatusText(StatusBarPanels.datePanel, SUIT_FORM_CLOSED)
        SetStatusText(StatusBarPanels.statusPanel, "")

        'The file has not started.
        ds = New DataStore(CLEARED_STORE)
        ' A fresh store shares the same parameter, and repointing the graph clears the old trace.
        ds.AddParameter(ps.GetParameter(0))

        graph.DataStore = ds

        ' Lets OnTimerSecondsTick start the next test automatically.
        m_advisedTimer = True

    End Sub


    ''' <summary>
    ''' Starts a test only on a new file that is not already testing. It is called by the Start
    ''' panel and by OnTimerSecondsTick.
    ''' </summary>
    Public Sub StartLogging()

        'A test can only be started on a new file that is not already testing.
        If m_CreateNewFile AndAlso Not m_startingTest Then

            'Stop the seconds timer starting the test again.
            m_advisedTimer = False
            ' m_advisedTimer is cleared before the checks below, so it also stays False when no
            ' test starts.
            m_TestFinished = False

            Dim mode As Driver.TEST_MODES = driver.GetMode(m_TestChannel, True)

            ' A mode of -1 starts nothing.
            If CInt(mode) <> -1 Then

                'Ask whether to abort a test that is already in the suit test stage
                If mode = Driver.TEST_MODES.TEST_SUIT Then
                    ' When the device is already in the suit test stage, the user must confirm
                    ' before that test is aborted.
                    If MessageBox.Show(MESSAGE_START_LEAK_RATE_ONLY, TITLE_MESSAGE_START_LEAK_RATE_ONLY, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                        driver.DoAbort(m_TestChannel)                   'Abort a previous test if available.
                    Else
                        Exit Sub
                    End If
                End If

                SetFormText(TEST_IN_PROGRESS & GetSuitDescriptor() & DISPLAYFORM_TITLE_CLOSED & m_FileName)

                ' From here on, closing the window saves the file.
                m_CloseDown = False
                m_startingTest = True

                'Setup the status bar
                'Set up the menu width
                SetStatusWidth(StatusBarPanels.controlPanelStart, 0)
                SetStatusWidth(StatusBarPanels.controlPanelAbort, 117)

                'Start the test, flagging whether the device is already past the start stages
                If mode <> Driver.TEST_MODES.TEST_RAW_PULSE AndAlso mode <> Driver.TEST_MODES.TEST_RAW_START_PULSE AndAlso mode <> Driver.TEST_MODES.TEST_RAW_MONITOR AndAlso mode <> Driver.TEST_MODES.TEST_RAW_STABILISATION AndAlso mode <> Driver.TEST_MODES.TEST_LS Then
                    ' The flag is True when the device is already past the start stages, and False
                    ' before the suit test region.
                    driver.DoStartTest(m_TestChannel, True)
                Else
                    'prior to actual suit test region
                    driver.DoStartTest(m_TestChannel, False)
                End If

                'Add the timer as an advise stream to redraw the data.
                EnableTimerAdvise()

            End If
        End If
    End Sub

    'Returns a string that describes the current state of the mode
    Private Function GetModeString(ByVal CurrMode As Driver.TEST_MODES) As String
        ' Stabilisation time is shown as zero-padded minutes and seconds. For example, 125 seconds
        ' gives "02:05".
        Dim mode As String = ""
        Dim seconds As Integer

        Select Case CurrMode

            Case Driver.TEST_MODES.TEST_NONE
                mode = STAR_SPACE_LITERAL
            Case Driver.TEST_MODES.TEST_RAW_PULSE
                mode = FAST_INFLATION
            Case Driver.TEST_MODES.TEST_RAW_START_PULSE
                mode = STARTING_UP
            Case Driver.TEST_MODES.TEST_RAW_STABILISATION
                mode = STABILISATION
                seconds = driver.ReadCurrentStabilisationSeconds(m_TestChannel)
                If (seconds \ 60) < 10 Then
                    mode += "0"
                End If
                mode &= (seconds \ 60)
                mode += ":"
                If (seconds Mod 60) < 10 Then
                    mode += "0"
                End If
                mode &= (seconds Mod 60)
                mode += SPACE_LITERAL
            Case Driver.TEST_MODES.TEST_RAW_MONITOR
                mode = PREPARING_TEST
            Case Driver.TEST_MODES.TEST_SUIT
                mode = SUIT_TEST
            Case Driver.TEST_MODES.TEST_FS
                mode = DEFLATING
            Case Driver.TEST_MODES.TEST_LS
                mode = SLOW_INFLATION

        End Select

        Return mode

    End Function

End Class
End Namespace
