Namespace Seldevio.Calbevio.Suitcheck


Partial Public Class CalibrationForm

    ''' <summary>
    ''' Shown beside this form as a child of the same MDI parent, and closed only when this form is
    ''' allowed to close.
    ''' </summary>
    Dim TIF As TesterInfoForm

#Region " Private Variables "

    ''' <summary>
    ''' True only while the parent reports the device open. Closing this form is refused while it is
    ''' set.
    ''' </summary>
    Private _tool As Boolean = False
    Private _READING As Boolean = False
    ''' <summary>
    ''' Takes precedence over _READING in SetUIState. Cleared when polling sees Idle or
    ''' CalibrateEnd.
    ''' </summary>
    Private _CALIBRATING As Boolean = False

    'MainForm variables
    Private _MainParentForm As Object 'MainForm

    'Driver variables
    Public driver As Driver

#End Region

    ''' <summary>
    ''' MainParentForm must be a MainForm; the casts below fail for any other object or Nothing.
    ''' </summary>
    Public Sub New(ByVal MainParentForm As Object)

        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Stores the parent form
        _MainParentForm = MainParentForm
        driver = CType(_MainParentForm, MainForm).driver

        _tool = False
        _READING = False
        _CALIBRATING = False

        TIF = New Seldevio.Calbevio.Suitcheck.TesterInfoForm(_MainParentForm)
        TIF.MdiParent = CType(_MainParentForm, MainForm)
        TIF.WindowState = FormWindowState.Normal
        TIF.RemoveCloseButton()
        TIF.Show()

    End Sub

#Region " Calibration "

    ''' <summary>
    ''' Sends unit code 0 mm, 1 cm, 2 in or 3 Standard, then reopens the device so TIF and _tool
    ''' reflect the change.
    ''' </summary>
    Private Sub bSetUnits_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim strUnits As Integer = 0

        _READING = True

        SetUIState()

        If rbMillimeters.Checked() Then

            strUnits = 0

        ElseIf rbCentimeters.Checked() Then

            strUnits = 1

        ElseIf rbInches.Checked() Then

            strUnits = 2

        Else

            strUnits = 3

        End If

        Me.driver.DoSetUnits(strUnits)

        Me.CloseUnit()
        Me.OpenUnit()

        _READING = False

        SetUIState()

    End Sub

    ''' <summary>
    ''' Same codes as the input units; any value above 2 reads as "Standard". tbStd's initial text
    ''' matches the default value 0.
    ''' </summary>
    Private Sub nudStd_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim StdUnits As Integer = Decimal.ToInt32(nudStd.Value)
        Dim StrUnits As String = ""

        Select Case StdUnits
            Case 0
                StrUnits = "Millimeters"
            Case 1
                StrUnits = "Centimeters"
            Case 2
                StrUnits = "Inches"
            Case Else
                StrUnits = "Standard"
        End Select

        tbStd.Text = StrUnits

    End Sub

    Private Sub bSetStd_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim StdUnits As Integer = Decimal.ToInt32(nudStd.Value)

        _READING = True

        SetUIState()

        Me.driver.DoSetStandard(StdUnits)

        Me.CloseUnit()
        Me.OpenUnit()

        _READING = False

        SetUIState()

    End Sub

    Private Sub bSetSerial_Click(ByVal sender As Object, ByVal e As EventArgs)

        ' nudSerial is limited to 1..99999, so this conversion cannot overflow.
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

        Me.OpenUnit()

        _READING = False

        SetUIState()

    End Sub

    Private Sub bCopy_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.CloseUnit()
        Me.SetUIState()
    End Sub


    Private Sub bCalibrate_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        ' Polling starts only if the driver reports that calibration began.
        Dim IsCalibrating As Boolean = Me.driver.DoCalibrate()

        _CALIBRATING = IsCalibrating
        Me.SetUIState()

        tCalibrate.Enabled = IsCalibrating

    End Sub

    Private Sub bSetCalDate_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        ' Sets the local system date as the calibration date when clicked
        Me.driver.DoSetCalDate(DateTime.Now())
        _READING = True
        Me.SetUIState()
        Me.CloseUnit()
        Me.OpenUnit()
        _READING = False
        Me.SetUIState()

    End Sub

    ''' <summary>
    ''' Runs every 1000 ms while calibrating. Any other mode leaves the timer running.
    ''' </summary>
    Private Sub tCalibrate_Tick(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim CalibrationMode As Driver.TEST_MODES
        CalibrationMode = Me.driver.GetMode(0, False)

        Select Case CalibrationMode

            ' Reaching Idle records no calibration date.
            Case Driver.TEST_MODES.Idle
                ' Stopped before the message box, whose modal loop would otherwise keep delivering
                ' ticks.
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
        ' The device must be closed first. TIF is closed only when this form actually closes.
        e.Cancel = _tool
        If (Not _tool) Then
            TIF.Close()
        End If
    End Sub

#End Region

#Region " Device Communication "

    'Open the unit
    Private Sub OpenUnit()
        ' A failed open leaves _tool False, so the setting groups stay disabled.
        _tool = CType(_MainParentForm, MainForm).OpenDevice()
        TIF.UpdateDetails()
    End Sub

    'Close the unit
    Private Sub CloseUnit()
        CType(_MainParentForm, MainForm).CloseDevice()
        _tool = False
        TIF.UpdateDetails()
    End Sub

#End Region

    ''' <summary>
    ''' Call after every flag change. Busy states disable everything. Otherwise an open device
    ''' enables the settings and Copy, and a closed one enables only bTakeReading.
    ''' </summary>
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
            bCopy.Enabled = _tool
            bTakeReading.Enabled = (Not _tool)
            gbCalibration.Enabled = _tool
            gbInput.Enabled = _tool
            gbOutput.Enabled = _tool
            gbRelay.Enabled = _tool
        End If
    End Sub


End Class
End Namespace
