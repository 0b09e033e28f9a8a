Namespace Seldevio.Calbevio.Suitcheck
''' <summary>
''' Texts, names and formats used bare by the test windows and the custom parameters form.
''' </summary>
Public Module Constants

#Region "Cultures and formats"
    ''' <summary>
    ''' Every format below uses month names (MMM) and separators, so formatting and parsing both
    ''' need this culture; with another culture the same pattern gives different text.
    ''' </summary>
    Public Const MET_CULTURE_ENGLISH_STRING As String = "en-GB"
    ' Calibration date in the file headers; DateTime.Parse reads it back in the same culture.
    Public Const DEVICE_DATE_FORMAT As String = "dd MMM yyyy"
    ''' <summary>
    ''' Same date as DEVICE_DATE_FORMAT plus the time on a 24-hour clock (HH), so "14:30" never
    ''' needs AM or PM.
    ''' </summary>
    Public Const DATE_CREATION_FORMAT As String = "dd MMM yyyy HH:mm"
    ''' <summary>
    ''' The same pattern as DATE_CREATION_FORMAT, kept apart, so the printed date can change without
    ''' changing the stored one.
    ''' </summary>
    Public Const SUIT_DATEFORMAT_PRINT As String = "dd MMM yyyy HH:mm"
    ''' <summary>
    ''' A single carriage return, and LF_CHARACTER a single line feed; NOTES_PASSED_RESULT_NEXT_LINE
    ''' is both together.
    ''' </summary>
    Public Const CR_CHARACTER As String = vbCr
    Public Const LF_CHARACTER As String = vbLf
    Public Const SPACE_LITERAL As String = " "
    Public Const STAR_SPACE_LITERAL As String = "* "
#End Region

#Region "Test file"
    ' Root element of a test file written by FileManager.
    Public Const MY_DATA_FORMAT As String = "SuitcheckTestFile"
    ''' <summary>
    ''' SUIT_DATASTORE and CLEARED_STORE hold the same text, so both name the same element; changing
    ''' one alone splits them.
    ''' </summary>
    Public Const SUIT_PARAMETER_SET As String = "SuitTest"
    Public Const SUIT_DATASTORE As String = "SuitReadings"
    Public Const CLEARED_STORE As String = "SuitReadings"
    Public Const SUIT_GRAPH_TITLE_PRESSURE As String = "Pressure"
    ''' <summary>
    ''' A backslash, the Windows path separator.
    ''' </summary>
    Public Const LOCATION_SEPERATOR As String = "\"
    ' Header element names.
    Public Const HEADER_FILE_RESULT As String = "Result"
    ''' <summary>
    ''' "NoteLines" begins with HEADER_FILE_USERLINEPREFIX "Note", so a match on the prefix alone
    ''' would also catch this element.
    ''' </summary>
    Public Const HEADER_FILE_NUMLINES As String = "NoteLines"
    Public Const HEADER_FILE_SUITNUMBER As String = "SuitNumber"
    Public Const HEADER_FILE_NUMSAMPLES As String = "Samples"
    Public Const HEADER_FILE_CALIBRATION As String = "TesterSerialNumber"
    Public Const HEADER_FILE_CALDATE As String = "TesterCalibrationDate"
    Public Const HEADER_FILE_CALFWVERS As String = "TesterFirmwareVersion"
    Public Const HEADER_FILE_CALHWVERS As String = "TesterHardwareVersion"
    Public Const HEADER_FILE_STANDARD As String = "Standard"
    Public Const HEADER_FILE_USERLINEPREFIX As String = "Note"
#End Region

#Region "Legacy text file"
    ''' <summary>
    ''' Unlike TEST_FILE_EXTENSION in MainForm, this includes the dot; MainForm's file filter
    ''' prefixes only "*" to give "*.mon".
    ''' </summary>
    Public Const LEGACY_FILE_FORMAT As String = ".mon"
    ''' <summary>
    ''' In a custom format "/" and ":" are the culture's separators; under en-GB they stay "/" and
    ''' ":".
    ''' </summary>
    Public Const LOAD_MONIT_DATA_FORMAT As String = "dd/MM/yyyy HH:mm:ss"
    Public Const FILE_HEADER_SUITCHECK_VERSION As String = "Suitcheck Version"
    Public Const FILE_HEADER_SUITCHECK_V_NOT_FOUND As String = "the Suitcheck version line is missing"
    Public Const FILE_DATA_DIVIDER_NOT_FOUND As String = "the divider line is missing"
    ''' <summary>
    ''' Both prefixes end in an open bracket, so the text after them continues inside it.
    ''' </summary>
    Public Const PREFIX_SUIT_TEST_DESCRIP As String = "Suit ("
    Public Const PREFIX_DEVICE_TYPE As String = "Unit ("
    Public Const MIDDLE_SUIT As String = "Middle"
    Public Const SMALL_SUIT As String = "Small"
    Public Const PRESSURE_KPA As String = "kPa"
    Public Const PRESSURE_BAR As String = "Bar"
    Public Const PRESSURE_MM_OF_HG As String = "mm Hg"
    ''' <summary>
    ''' "In H2O" is the legacy file's spelling; it differs from UNITNAME_INH2O ("inH2O"), so the two
    ''' do not match each other.
    ''' </summary>
    Public Const PRESSURE_IN_OF_H2O As String = "In H2O"
    ''' <summary>
    ''' The full-body names repeat the plain names' text exactly ("kPa", "Bar", "mm Hg").
    ''' </summary>
    Public Const PRESSURE_KPA_FULLBODY As String = "kPa"
    Public Const PRESSURE_BAR_FULLBODY As String = "Bar"
    Public Const PRESSURE_MM_OF_HG_FULLBODY As String = "mm Hg"
    ''' <summary>
    ''' PASSED, NOTES_PASSED_RESULT_STRING and SUIT_PASS are all "Passed".
    ''' </summary>
    Public Const PASSED As String = "Passed"
#End Region

#Region "Notes"
    Public Const TEST_METHOD_NAME As String = "Enter the test notes here."
    Public Const NOTES_PASSED_RESULT_STRING As String = "Passed"
    Public Const NOTES_FAILED_RESULT_STRING As String = "Failed"
    Public Const NOTES_PASSED_RESULT_NEXT_LINE As String = vbCrLf
    Public Const FILE_RESULT_STRING As String = "Final pressure: "
    Public Const FILE_CAL_DATE_STRING As String = "Suit Tester Calibrated: "
    Public Const FILE_CAL_NUMBER_STRING As String = "Suit Tester Serial No.: "
    Public Const SUIT_FILE_NO As String = ""
#End Region

#Region "Window titles"
    ''' <summary>
    ''' Suffixes start with a space so they can be appended straight to a title;
    ''' DISPLAYFORM_TITLE_CLOSED separates two parts of a title.
    ''' </summary>
    Public Const DISPLAYFORM_TITLE_SUIT_A As String = " (Suit A)"
    Public Const DISPLAYFORM_TITLE_SUIT_B As String = " (Suit B)"
    Public Const DISPLAYFORM_TITLE_SUITCHECK As String = "Test Complete"
    Public Const DISPLAYFORM_TITLE_CLOSED As String = " - "
    Public Const TEST_IN_PROGRESS As String = "Test In Progress"
    Public Const SUIT_TEST_ABORTED_TITLE As String = "Test Aborted"
    Public Const SAVED_TITLE_SUFFIX As String = " (saved)"
    Public Const READ_ONLY_TITLE_SUFFIX As String = " (read-only)"
#End Region

#Region "Status bar"
    ' The result shown until the tester reports one.
    Public Const SUIT_NO_RESULT As String = "no result"
    ''' <summary>
    ''' Each stage prefix ends in ": " so that a value can be appended after it.
    ''' </summary>
    Public Const SUIT_TEST_STARTING As String = "Starting: "
    Public Const SUIT_TEST_INFLATING As String = "Inflating: "
    Public Const SUIT_TEST_STABILISING As String = "Stabilising: "
    Public Const SUIT_TEST_PREPARING As String = "Preparing: "
    Public Const SUIT_TEST_IN_PROGRESS As String = "Testing: "
    ' Starts SUIT_TEST_FINISHED, so the final reading is still shown after the test.
    Public Const SUIT_TEST_FINISHED_PREFIX As String = "Test finished"
    Public Const SUIT_TEST_FINISHED As String = "Test finished: "
    Public Const SUIT_PASS As String = "Passed"
    Public Const SUIT_FAIL As String = "Failed"
    Public Const SUIT_TEST_ABORTED As String = "Test aborted"
    ''' <summary>
    ''' Closing the form shows the same text as an aborted test.
    ''' </summary>
    Public Const SUIT_FORM_CLOSED As String = "Test aborted"
    Public Const STAGE_PREFIX As String = "Stage: "
    Public Const STARTING_UP As String = "Starting up"
    Public Const FAST_INFLATION As String = "Fast inflation"
    Public Const SLOW_INFLATION As String = "Slow inflation"
    Public Const STABILISATION As String = "Stabilisation "
    Public Const PREPARING_TEST As String = "Preparing the test"
    Public Const SUIT_TEST As String = "Suit test"
    Public Const DEFLATING As String = "Deflating"
    ''' <summary>
    ''' LAST_READING and OPEN_BRACKET start with a space because they are appended after other text.
    ''' </summary>
    Public Const LAST_READING As String = " - last reading: "
    Public Const SUIT_UNIT As String = "Suit: "
    Public Const SUIT_NO_SUIT_NUMBER As String = "no suit number"
    Public Const OPEN_BRACKET As String = " ("
    Public Const STATUS_FILE_CREATION_DATE As String = "Created: "
#End Region

#Region "Printing"
    Public Const SUIT_TEST_TITLE As String = "Suit Pressure Test"
    ''' <summary>
    ''' Each print label ends in "(" so the value follows inside brackets.
    ''' </summary>
    Public Const SUIT_FILENAME As String = "File:("
    Public Const SUIT_SUIT_NUMBER As String = "Suit number:("
    Public Const SUIT_SUIT_TESTCREATE As String = "Created:("
    ''' <summary>
    ''' The leading tab puts the print date after the creation date on the same line.
    ''' </summary>
    Public Const SUIT_SUIT_TESTPRINT As String = vbTab & "Printed:("
#End Region

#Region "Standards"
    Public Const STANDARD_ISO17491_M1 As String = "ISO17491-M1"
    Public Const STANDARD_ISO17491_M2 As String = "ISO17491-M2"
    Public Const STANDARD_HEADS As String = "HEADS"
    Public Const STANDARD_CUSTOM As String = "Custom"
    ''' <summary>
    ''' Defined from STANDARD_ISO17491_M1 rather than copied, so the default keeps following that
    ''' name.
    ''' </summary>
    Public Const STANDARD_DEFAULT As String = STANDARD_ISO17491_M1
#End Region

#Region "Messages"
    Public Const MESSAGEBOX_CLOSE_AND_ABORT_CAPTION As String = "Test in progress"
    Public Const MESSAGEBOX_CLOSE_AND_ABORT_CONTENT As String = "A test is running. Closing this window aborts the test and saves nothing. Close it?"
    Public Const MESSAGE_START_LEAK_RATE_ONLY As String = "The tester is already in the suit test stage. Abort that test and start again?"
    Public Const TITLE_MESSAGE_START_LEAK_RATE_ONLY As String = "Suit test running"
    Public Const MESSAGE_DRIVER_ERROR As String = "Tester error: "
    ''' <summary>
    ''' Ends in "(" so that the cause can follow inside the bracket.
    ''' </summary>
    Public Const MESSAGEBOX_ERROR As String = "The file could not be read ("
#End Region

#Region "Custom parameter units"
    ''' <summary>
    ''' MainForm turns Settings.Units into the form's unit index: "kPa" 1, "inH2O" 2, "psi" 3, any
    ''' other text 0. At index 1 the form shows pascals divided by 100, so 1250 is shown as 12.5.
    ''' </summary>
    Public Const UNITNAME_KPA As String = "kPa"
    Public Const UNITNAME_INH2O As String = "inH2O"
    Public Const UNITNAME_PSI As String = "psi"
    ' The form's default unit holds whole numbers, as Settings.Units ("Pa") and the tester take them.
    Public Const UNITNAME_PA As String = "Pa"
#End Region

End Module
End Namespace
