' Drives a device calibration screen. Each button handler sends one setting (units, standard,
' serial number or calibration date) through the driver taken from the parent MainForm, then
' closes and reopens the device so the companion TesterInfoForm shows fresh details. Three flags
' record whether the device is open, a device exchange is running, or a calibration is running,
' and SetUIState turns them into enabled controls and a cursor. The handlers keep a fixed order:
' raise a flag, lock the UI, call the driver, reopen, clear the flag, then unlock. A calibration
' run is followed by a timer that polls the driver's mode until it reports Idle or CalibrateEnd.
Namespace Seldevio.Calbevio.Suitcheck


Partial Public Class CalibrationForm

    Dim testerInfo As TesterInfoForm

#Region " Private Variables "

    ''' <summary>
    ''' True only after a successful OpenUnit and cleared by CloseUnit; it decides which controls
    ''' SetUIState enables and whether the form may close.
    ''' </summary>
    Private _DEVICE_OPEN As Boolean = False
    Private _READING As Boolean = False
    ''' <summary>
    ''' True while tCalibrate polls a calibration run; the tick handler clears it when the driver
    ''' reports Idle or CalibrateEnd.
    ''' </summary>
    Private _CALIBRATING As Boolean = False

    'MainForm variables
    Private _MainParentForm As Object 'MainForm

    'Driver variables
    Public driver As Driver

#End Region

    Public Sub New(ByVal MainParentForm As Object)

        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Stores the parent form
        _MainParentForm = MainParentForm
        ' The parent is kept as Object and cast to MainForm at each use, so passing any other form
        ' makes this cast throw InvalidCastException.
        driver = CType(_MainParentForm, MainForm).driver

        _DEVICE_OPEN = False
        _READING = False
        _CALIBRATING = False

        testerInfo = New Seldevio.Calbevio.Suitcheck.TesterInfoForm(_MainParentForm)
        testerInfo.MdiParent = CType(_MainParentForm, MainForm)
        testerInfo.WindowState = FormWindowState.Normal
        ' With its close button removed, testerInfo is closed only by CalibrationForm_Closing.
        testerInfo.RemoveCloseButton()
        testerInfo.Show()

    End Sub

#Region " Calibration "

    ''' <summary>
    ''' Sends unit code 0 mm, 1 cm, 2 in or 3 Standard, then reopens the device so testerInfo and
    ''' _DEVICE_OPEN reflect the change.
    ''' </summary>
    Private Sub bSetUnits_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim unitsCode As Integer = 0

        _READING = True

        ' SetUIState runs before the driver call so the wait cursor and disabled groups are in
        ' place during the exchange.
        SetUIState()

        If rbMillimeters.Checked() Then

            unitsCode = 0

        ElseIf rbCentimeters.Checked() Then

            unitsCode = 1

        ElseIf rbInches.Checked() Then

            unitsCode = 2

        Else

            ' Any choice other than the first three radio buttons sends code 3.
            unitsCode = 3

        End If

        Me.driver.DoSetUnits(unitsCode)

        ' The device is closed and reopened after the write so OpenUnit reloads its details and
        ' testerInfo refreshes.
        Me.CloseUnit()
        Me.OpenUnit()

        _READING = False

        SetUIState()

    End Sub

    Private Sub nudStd_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)

        ' Decimal.ToInt32 truncates toward zero, so 2.7 gives 2 and shows Inches.
        Dim standard As Integer = Decimal.ToInt32(nudStd.Value)
        Dim standardName As String = ""

        Select Case standard
            Case 0
                standardName = "Millimeters"
            Case 1
                standardName = "Centimeters"
            Case 2
                standardName = "Inches"
            Case Else
                ' Any value outside 0 to 2, such as 3 or a negative number, is shown as Standard.
                standardName = "Standard"
        End Select

        tbStd.Text = standardName

    End Sub

    Private Sub bSetStd_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim standard As Integer = Decimal.ToInt32(nudStd.Value)

        _READING = True

        SetUIState()

        Me.driver.DoSetStandard(standard)

        Me.CloseUnit()
        Me.OpenUnit()

        _READING = False

        SetUIState()

    End Sub

    Private Sub bSetSerial_Click(ByVal sender As Object, ByVal e As EventArgs)

        Dim Serial As Integer = Decimal.ToInt32(nudSerial.Value)

        _READING = True

        SetUIState()

        Me.driver.DoSetSerialNumber(Serial)

        Me.CloseUnit()
        Me.OpenUnit()

        _READING = False

        SetUIState()

    End Sub

    Private Sub bTakeReading_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        _READING = True

        SetUIState()

        ' This only opens the device; bTakeReading is enabled only while the device is closed.
        Me.OpenUnit()

        _READING = False

        SetUIState()

    End Sub

    Private Sub bCopy_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' This closes the device without reopening it, which re-enables bTakeReading.
        Me.CloseUnit()
        Me.SetUIState()
    End Sub


    Private Sub bCalibrate_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        ' DoCalibrate's result decides whether polling starts; on False the timer stays off and
        ' the normal layout stays.
        Dim IsCalibrating As Boolean = Me.driver.DoCalibrate()

        _CALIBRATING = IsCalibrating
        Me.SetUIState()

        tCalibrate.Enabled = IsCalibrating

    End Sub

    Private Sub bSetCalDate_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        ' Sets the local system date as the calibration date when clicked
        Me.driver.DoSetCalDate(DateTime.Now())
        ' The date is written before the UI is locked; the reopen that follows loads it into
        ' testerInfo.
        _READING = True
        Me.SetUIState()
        Me.CloseUnit()
        Me.OpenUnit()
        _READING = False
        Me.SetUIState()

    End Sub

    Private Sub tCalibrate_Tick(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim CalibrationMode As Driver.TEST_MODES
        ' Modes other than Idle and CalibrateEnd fall through, so the timer keeps running and the
        ' UI stays locked.
        CalibrationMode = Me.driver.GetMode(0, False)

        Select Case CalibrationMode

            Case Driver.TEST_MODES.Idle
                ' The timer is stopped first because the modal message box keeps processing
                ' messages, and another tick could otherwise enter this branch again.
                tCalibrate.Enabled = False
                _CALIBRATING = False
                Me.CloseUnit()
                SetUIState()
                MessageBox.Show("The device returned to Idle mode.")

            Case Driver.TEST_MODES.CalibrateEnd
                tCalibrate.Enabled = False
                Me.driver.DoSetCalDate(DateTime.Now())
                _CALIBRATING = False
                _READING = True
                SetUIState()
                Me.CloseUnit()
                Me.OpenUnit()
                _READING = False
                SetUIState()

        End Select

    End Sub

#End Region

#Region " Form Events "


    Private Sub CalibrationForm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        ' The device must be closed first. testerInfo is closed only when this form actually closes.
        e.Cancel = _DEVICE_OPEN
        If (Not _DEVICE_OPEN) Then
            testerInfo.Close()
        End If
    End Sub

#End Region

#Region " Device Communication "

    'Open the unit
    Private Sub OpenUnit()
        ' A failed open leaves _DEVICE_OPEN False, so the setting groups stay disabled.
        _DEVICE_OPEN = CType(_MainParentForm, MainForm).OpenDevice()
        testerInfo.UpdateDetails()
    End Sub

    'Close the unit
    Private Sub CloseUnit()
        CType(_MainParentForm, MainForm).CloseDevice()
        ' The flag is cleared whatever CloseDevice did, so the form can always close afterwards.
        _DEVICE_OPEN = False
        testerInfo.UpdateDetails()
    End Sub

#End Region

    Private Sub SetUIState()

        If _CALIBRATING Then
            ' Disable all UI
            Me.Cursor = Cursors.WaitCursor
            bCopy.Enabled = False
            bTakeReading.Enabled = False
            gbCalibration.Enabled = False
            gbInput.Enabled = False
            gbOutput.Enabled = False
            gbRelay.Enabled = False
        ElseIf _READING Then
            ' Disable all UI
            Me.Cursor = Cursors.WaitCursor
            bCopy.Enabled = False
            bTakeReading.Enabled = False
            gbCalibration.Enabled = False
            gbInput.Enabled = False
            gbOutput.Enabled = False
            gbRelay.Enabled = False
        Else
            ' Reset the UI
            Me.Cursor = Cursors.Default
            bCopy.Enabled = _DEVICE_OPEN
            ' bTakeReading is the inverse of the other controls: it is available only while the
            ' device is closed.
            bTakeReading.Enabled = (Not _DEVICE_OPEN)
            gbCalibration.Enabled = _DEVICE_OPEN
            gbInput.Enabled = _DEVICE_OPEN
            gbOutput.Enabled = _DEVICE_OPEN
            gbRelay.Enabled = _DEVICE_OPEN
        End If
    End Sub


End Class
End Namespace
