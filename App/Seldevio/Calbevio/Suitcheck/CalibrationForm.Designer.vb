Namespace Seldevio.Calbevio.Suitcheck


Partial Public Class CalibrationForm
    Inherits System.Windows.Forms.Form

    Dim rbMillimeters, rbCentimeters, rbInches, rbStandard As System.Windows.Forms.RadioButton
    Dim bCalibrate, bSetSerial, bTakeReading, bSetUnits, bSetStd, bSetCalDate, bCopy As System.Windows.Forms.Button
    Dim nudStd, nudSerial As System.Windows.Forms.NumericUpDown
    Dim tbStd As System.Windows.Forms.TextBox
    Dim gbOutput, gbInput, gbRelay As System.Windows.Forms.GroupBox
    Dim tCalibrate As System.Windows.Forms.Timer
    Dim gbCalibration, gbDescription As System.Windows.Forms.GroupBox

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CalibrationForm))
        Me.gbInput = New System.Windows.Forms.GroupBox()
        Me.bSetUnits = New System.Windows.Forms.Button()
        Me.rbStandard = New System.Windows.Forms.RadioButton()
        Me.rbInches = New System.Windows.Forms.RadioButton()
        Me.rbCentimeters = New System.Windows.Forms.RadioButton()
        Me.rbMillimeters = New System.Windows.Forms.RadioButton()
        Me.nudStd = New System.Windows.Forms.NumericUpDown()
        Me.gbOutput = New System.Windows.Forms.GroupBox()
        Me.bSetStd = New System.Windows.Forms.Button()
        Me.tbStd = New System.Windows.Forms.TextBox()
        Me.bSetSerial = New System.Windows.Forms.Button()
        Me.gbRelay = New System.Windows.Forms.GroupBox()
        Me.nudSerial = New System.Windows.Forms.NumericUpDown()
        Me.gbCalibration = New System.Windows.Forms.GroupBox()
        Me.bSetCalDate = New System.Windows.Forms.Button()
        Me.bCalibrate = New System.Windows.Forms.Button()
        Me.gbDescription = New System.Windows.Forms.GroupBox()
        Me.bCopy = New System.Windows.Forms.Button()
        Me.bTakeReading = New System.Windows.Forms.Button()
        Me.tCalibrate = New System.Windows.Forms.Timer(Me.components)
        Me.gbInput.SuspendLayout()
        CType(Me.nudStd, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbOutput.SuspendLayout()
        Me.gbRelay.SuspendLayout()
        CType(Me.nudSerial, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbCalibration.SuspendLayout()
        Me.gbDescription.SuspendLayout()
        Me.SuspendLayout()
        '
        'gbInput
        '
        Me.gbInput.Controls.Add(Me.bSetUnits)
        Me.gbInput.Controls.Add(Me.rbStandard)
        Me.gbInput.Controls.Add(Me.rbInches)
        Me.gbInput.Controls.Add(Me.rbCentimeters)
        Me.gbInput.Controls.Add(Me.rbMillimeters)
        Me.gbInput.Enabled = False
        Me.gbInput.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.gbInput.Location = New System.Drawing.Point(8, 64)
        Me.gbInput.Name = "gbInput"
        Me.gbInput.Size = New System.Drawing.Size(96, 176)
        Me.gbInput.TabIndex = 0
        Me.gbInput.TabStop = False
        Me.gbInput.Text = "Input Units"
        '
        'bSetUnits
        '
        Me.bSetUnits.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.bSetUnits.Location = New System.Drawing.Point(8, 144)
        Me.bSetUnits.Name = "bSetUnits"
        Me.bSetUnits.Size = New System.Drawing.Size(75, 23)
        Me.bSetUnits.TabIndex = 4
        Me.bSetUnits.Text = "Read"
        AddHandler Me.bSetUnits.Click, AddressOf Me.bSetUnits_Click
        '
        'rbStandard
        '
        Me.rbStandard.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rbStandard.Location = New System.Drawing.Point(16, 112)
        Me.rbStandard.Name = "rbStandard"
        Me.rbStandard.Size = New System.Drawing.Size(72, 24)
        Me.rbStandard.TabIndex = 3
        Me.rbStandard.Text = "Standard"
        '
        'rbInches
        '
        Me.rbInches.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rbInches.Location = New System.Drawing.Point(16, 80)
        Me.rbInches.Name = "rbInches"
        Me.rbInches.Size = New System.Drawing.Size(72, 24)
        Me.rbInches.TabIndex = 2
        Me.rbInches.Text = "Inches"
        '
        'rbCentimeters
        '
        Me.rbCentimeters.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rbCentimeters.Location = New System.Drawing.Point(16, 48)
        Me.rbCentimeters.Name = "rbCentimeters"
        Me.rbCentimeters.Size = New System.Drawing.Size(72, 24)
        Me.rbCentimeters.TabIndex = 1
        Me.rbCentimeters.Text = "Centimeters"
        '
        'rbMillimeters
        '
        Me.rbMillimeters.Checked = True
        Me.rbMillimeters.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rbMillimeters.Location = New System.Drawing.Point(16, 16)
        Me.rbMillimeters.Name = "rbMillimeters"
        Me.rbMillimeters.Size = New System.Drawing.Size(72, 24)
        Me.rbMillimeters.TabIndex = 0
        Me.rbMillimeters.TabStop = True
        Me.rbMillimeters.Text = "Millimeters"
        '
        'nudStd
        '
        Me.nudStd.Location = New System.Drawing.Point(8, 16)
        Me.nudStd.Name = "nudStd"
        Me.nudStd.Size = New System.Drawing.Size(80, 20)
        Me.nudStd.TabIndex = 4
        Me.nudStd.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        AddHandler Me.nudStd.ValueChanged, AddressOf Me.nudStd_ValueChanged
        '
        'gbOutput
        '
        Me.gbOutput.Controls.Add(Me.bSetStd)
        Me.gbOutput.Controls.Add(Me.tbStd)
        Me.gbOutput.Controls.Add(Me.nudStd)
        Me.gbOutput.Enabled = False
        Me.gbOutput.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.gbOutput.Location = New System.Drawing.Point(112, 64)
        Me.gbOutput.Name = "gbOutput"
        Me.gbOutput.Size = New System.Drawing.Size(96, 96)
        Me.gbOutput.TabIndex = 5
        Me.gbOutput.TabStop = False
        Me.gbOutput.Text = "Output"
        '
        'bSetStd
        '
        Me.bSetStd.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.bSetStd.Location = New System.Drawing.Point(8, 64)
        Me.bSetStd.Name = "bSetStd"
        Me.bSetStd.Size = New System.Drawing.Size(80, 23)
        Me.bSetStd.TabIndex = 6
        Me.bSetStd.Text = "&Apply"
        AddHandler Me.bSetStd.Click, AddressOf Me.bSetStd_Click
        '
        'tbStd
        '
        Me.tbStd.Location = New System.Drawing.Point(8, 40)
        Me.tbStd.Name = "tbStd"
        Me.tbStd.ReadOnly = True
        Me.tbStd.Size = New System.Drawing.Size(80, 20)
        Me.tbStd.TabIndex = 5
        Me.tbStd.Text = "Millimeters"
        Me.tbStd.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'bSetSerial
        '
        Me.bSetSerial.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.bSetSerial.Location = New System.Drawing.Point(8, 40)
        Me.bSetSerial.Name = "bSetSerial"
        Me.bSetSerial.Size = New System.Drawing.Size(80, 23)
        Me.bSetSerial.TabIndex = 6
        Me.bSetSerial.Text = "&Apply"
        AddHandler Me.bSetSerial.Click, AddressOf Me.bSetSerial_Click
        '
        'gbRelay
        '
        Me.gbRelay.Controls.Add(Me.nudSerial)
        Me.gbRelay.Controls.Add(Me.bSetSerial)
        Me.gbRelay.Enabled = False
        Me.gbRelay.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.gbRelay.Location = New System.Drawing.Point(112, 168)
        Me.gbRelay.Name = "gbRelay"
        Me.gbRelay.Size = New System.Drawing.Size(96, 72)
        Me.gbRelay.TabIndex = 7
        Me.gbRelay.TabStop = False
        Me.gbRelay.Text = "Serial Number"
        '
        'nudSerial
        '
        Me.nudSerial.Location = New System.Drawing.Point(8, 16)
        Me.nudSerial.Maximum = New Decimal(New Integer() {99999, 0, 0, 0})
        Me.nudSerial.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudSerial.Name = "nudSerial"
        Me.nudSerial.Size = New System.Drawing.Size(80, 20)
        Me.nudSerial.TabIndex = 7
        Me.nudSerial.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.nudSerial.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'gbCalibration
        '
        Me.gbCalibration.Controls.Add(Me.bSetCalDate)
        Me.gbCalibration.Controls.Add(Me.bCalibrate)
        Me.gbCalibration.Enabled = False
        Me.gbCalibration.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.gbCalibration.Location = New System.Drawing.Point(8, 248)
        Me.gbCalibration.Name = "gbCalibration"
        Me.gbCalibration.Size = New System.Drawing.Size(200, 80)
        Me.gbCalibration.TabIndex = 8
        Me.gbCalibration.TabStop = False
        Me.gbCalibration.Text = "Calibration"
        '
        'bSetCalDate
        '
        Me.bSetCalDate.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.bSetCalDate.Location = New System.Drawing.Point(8, 48)
        Me.bSetCalDate.Name = "bSetCalDate"
        Me.bSetCalDate.Size = New System.Drawing.Size(184, 23)
        Me.bSetCalDate.TabIndex = 6
        Me.bSetCalDate.Text = "Stop"
        AddHandler Me.bSetCalDate.Click, AddressOf Me.bSetCalDate_Click
        '
        'bCalibrate
        '
        Me.bCalibrate.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.bCalibrate.Location = New System.Drawing.Point(8, 16)
        Me.bCalibrate.Name = "bCalibrate"
        Me.bCalibrate.Size = New System.Drawing.Size(184, 23)
        Me.bCalibrate.TabIndex = 5
        Me.bCalibrate.Text = "Calibrate"
        AddHandler Me.bCalibrate.Click, AddressOf Me.bCalibrate_Click
        '
        'gbDescription
        '
        Me.gbDescription.Controls.Add(Me.bCopy)
        Me.gbDescription.Controls.Add(Me.bTakeReading)
        Me.gbDescription.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.gbDescription.Location = New System.Drawing.Point(8, 8)
        Me.gbDescription.Name = "gbDescription"
        Me.gbDescription.Size = New System.Drawing.Size(200, 48)
        Me.gbDescription.TabIndex = 9
        Me.gbDescription.TabStop = False
        Me.gbDescription.Text = "Tool Description"
        '
        'bCopy
        '
        Me.bCopy.Enabled = False
        Me.bCopy.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.bCopy.Location = New System.Drawing.Point(104, 16)
        Me.bCopy.Name = "bCopy"
        Me.bCopy.Size = New System.Drawing.Size(88, 23)
        Me.bCopy.TabIndex = 6
        Me.bCopy.Text = "Copy"
        AddHandler Me.bCopy.Click, AddressOf Me.bCopy_Click
        '
        'bTakeReading
        '
        Me.bTakeReading.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.bTakeReading.Location = New System.Drawing.Point(8, 16)
        Me.bTakeReading.Name = "bTakeReading"
        Me.bTakeReading.Size = New System.Drawing.Size(88, 23)
        Me.bTakeReading.TabIndex = 5
        Me.bTakeReading.Text = "Set Serial #"
        AddHandler Me.bTakeReading.Click, AddressOf Me.bTakeReading_Click
        '
        'tCalibrate
        '
        Me.tCalibrate.Interval = 1000
        AddHandler Me.tCalibrate.Tick, AddressOf Me.tCalibrate_Tick
        '
        'CalibrationForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(218, 336)
        Me.Controls.Add(Me.gbCalibration)
        Me.Controls.Add(Me.gbOutput)
        Me.Controls.Add(Me.gbInput)
        Me.Controls.Add(Me.gbRelay)
        Me.Controls.Add(Me.gbDescription)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "CalibrationForm"
        Me.Text = "Calibrate"
        AddHandler Me.Closing, AddressOf Me.CalibrationForm_Closing
        Me.gbInput.ResumeLayout(False)
        CType(Me.nudStd, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbOutput.ResumeLayout(False)
        Me.gbOutput.PerformLayout()
        Me.gbRelay.ResumeLayout(False)
        CType(Me.nudSerial, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbCalibration.ResumeLayout(False)
        Me.gbDescription.ResumeLayout(False)
        Me.ResumeLayout(False)
    End Sub

End Class
End Namespace
