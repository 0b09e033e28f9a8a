Namespace Seldevio.Calbevio.Suitcheck
Partial Class CustomParametersForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Me.lbname = New System.Windows.Forms.Label
        Me.txtName = New System.Windows.Forms.TextBox
        Me.lbPassFailPressureUnits = New System.Windows.Forms.Label
        Me.nudPassFailLimit = New System.Windows.Forms.NumericUpDown
        Me.lbPassFailLimit = New System.Windows.Forms.Label
        Me.lbPassFailTimeUnits = New System.Windows.Forms.Label
        Me.nudPassFailDelayTime = New System.Windows.Forms.NumericUpDown
        Me.lbPassFailDelayTime = New System.Windows.Forms.Label
        Me.lbInflationPressureUnits = New System.Windows.Forms.Label
        Me.nudInflationPressure = New System.Windows.Forms.NumericUpDown
        Me.lbInflationPressure = New System.Windows.Forms.Label
        Me.lbStabilisePressureUnits = New System.Windows.Forms.Label
        Me.nudStabilisePressure = New System.Windows.Forms.NumericUpDown
        Me.lbStabilisePressure = New System.Windows.Forms.Label
        Me.lbTestPressureUnits = New System.Windows.Forms.Label
        Me.nudTestPressure = New System.Windows.Forms.NumericUpDown
        Me.lbTestPressure = New System.Windows.Forms.Label
        Me.lbTestTimeUnits = New System.Windows.Forms.Label
        Me.nudTestTime = New System.Windows.Forms.NumericUpDown
        Me.lbTestTime = New System.Windows.Forms.Label
        Me.btnApply = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        CType(Me.nudPassFailLimit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudPassFailDelayTime, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudInflationPressure, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudStabilisePressure, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudTestPressure, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudTestTime, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lbname
        '
        Me.lbname.AutoSize = True
        Me.lbname.Location = New System.Drawing.Point(21, 24)
        Me.lbname.Name = "lbname"
        Me.lbname.Size = New System.Drawing.Size(35, 13)
        Me.lbname.TabIndex = 0
        Me.lbname.Text = "Name"
        '
        'txtName
        '
        Me.txtName.Location = New System.Drawing.Point(62, 21)
        Me.txtName.MaxLength = 11
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(100, 20)
        Me.txtName.TabIndex = 1
        '
        'lbPassFailPressureUnits
        '
        Me.lbPassFailPressureUnits.AutoSize = True
        Me.lbPassFailPressureUnits.Location = New System.Drawing.Point(193, 186)
        Me.lbPassFailPressureUnits.Name = "lbPassFailPressureUnits"
        Me.lbPassFailPressureUnits.Size = New System.Drawing.Size(19, 13)
        Me.lbPassFailPressureUnits.TabIndex = 10
        Me.lbPassFailPressureUnits.Text = "kPa"
        '
        'nudPassFailLimit
        '
        Me.nudPassFailLimit.Location = New System.Drawing.Point(121, 184)
        Me.nudPassFailLimit.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.nudPassFailLimit.Name = "nudPassFailLimit"
        Me.nudPassFailLimit.Size = New System.Drawing.Size(66, 20)
        Me.nudPassFailLimit.TabIndex = 9
        '
        'lbPassFailLimit
        '
        Me.lbPassFailLimit.AutoSize = True
        Me.lbPassFailLimit.Location = New System.Drawing.Point(21, 186)
        Me.lbPassFailLimit.Name = "lbPassFailLimit"
        Me.lbPassFailLimit.Size = New System.Drawing.Size(75, 13)
        Me.lbPassFailLimit.TabIndex = 8
        Me.lbPassFailLimit.Text = "Pass/Fail Limit"
        '
        'lbPassFailTimeUnits
        '
        Me.lbPassFailTimeUnits.AutoSize = True
        Me.lbPassFailTimeUnits.Location = New System.Drawing.Point(193, 160)
        Me.lbPassFailTimeUnits.Name = "lbPassFailTimeUnits"
        Me.lbPassFailTimeUnits.Size = New System.Drawing.Size(44, 13)
        Me.lbPassFailTimeUnits.TabIndex = 13
        Me.lbPassFailTimeUnits.Text = "minutes"
        '
        'nudPassFailDelayTime
        '
        Me.nudPassFailDelayTime.Location = New System.Drawing.Point(121, 158)
        Me.nudPassFailDelayTime.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.nudPassFailDelayTime.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudPassFailDelayTime.Name = "nudPassFailDelayTime"
        Me.nudPassFailDelayTime.Size = New System.Drawing.Size(66, 20)
        Me.nudPassFailDelayTime.TabIndex = 12
        Me.nudPassFailDelayTime.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'lbPassFailDelayTime
        '
        Me.lbPassFailDelayTime.AutoSize = True
        Me.lbPassFailDelayTime.Location = New System.Drawing.Point(21, 160)
        Me.lbPassFailDelayTime.Name = "lbPassFailDelayTime"
        Me.lbPassFailDelayTime.Size = New System.Drawing.Size(54, 13)
        Me.lbPassFailDelayTime.TabIndex = 11
        Me.lbPassFailDelayTime.Text = "End Delay"
        '
        'lbInflationPressureUnits
        '
        Me.lbInflationPressureUnits.AutoSize = True
        Me.lbInflationPressureUnits.Location = New System.Drawing.Point(193, 54)
        Me.lbInflationPressureUnits.Name = "lbInflationPressureUnits"
        Me.lbInflationPressureUnits.Size = New System.Drawing.Size(19, 13)
        Me.lbInflationPressureUnits.TabIndex = 16
        Me.lbInflationPressureUnits.Text = "kPa"
        '
        'nudInflationPressure
        '
        Me.nudInflationPressure.Location = New System.Drawing.Point(121, 52)
        Me.nudInflationPressure.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.nudInflationPressure.Name = "nudInflationPressure"
        Me.nudInflationPressure.Size = New System.Drawing.Size(66, 20)
        Me.nudInflationPressure.TabIndex = 15
        '
        'lbInflationPressure
        '
        Me.lbInflationPressure.AutoSize = True
        Me.lbInflationPressure.Location = New System.Drawing.Point(21, 54)
        Me.lbInflationPressure.Name = "lbInflationPressure"
        Me.lbInflationPressure.Size = New System.Drawing.Size(88, 13)
        Me.lbInflationPressure.TabIndex = 14
        Me.lbInflationPressure.Text = "Inflation Pressure"
        '
        'lbStabilisePressureUnits
        '
        Me.lbStabilisePressureUnits.AutoSize = True
        Me.lbStabilisePressureUnits.Location = New System.Drawing.Point(193, 82)
        Me.lbStabilisePressureUnits.Name = "lbStabilisePressureUnits"
        Me.lbStabilisePressureUnits.Size = New System.Drawing.Size(19, 13)
        Me.lbStabilisePressureUnits.TabIndex = 22
        Me.lbStabilisePressureUnits.Text = "kPa"
        '
        'nudStabilisePressure
        '
        Me.nudStabilisePressure.Location = New System.Drawing.Point(121, 80)
        Me.nudStabilisePressure.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.nudStabilisePressure.Name = "nudStabilisePressure"
        Me.nudStabilisePressure.Size = New System.Drawing.Size(66, 20)
        Me.nudStabilisePressure.TabIndex = 21
        '
        'lbStabilisePressure
        '
        Me.lbStabilisePressure.AutoSize = True
        Me.lbStabilisePressure.Location = New System.Drawing.Point(21, 82)
        Me.lbStabilisePressure.Name = "lbStabilisePressure"
        Me.lbStabilisePressure.Size = New System.Drawing.Size(90, 13)
        Me.lbStabilisePressure.TabIndex = 20
        Me.lbStabilisePressure.Text = "Stabilise Pressure"
        '
        'lbTestPressureUnits
        '
        Me.lbTestPressureUnits.AutoSize = True
        Me.lbTestPressureUnits.Location = New System.Drawing.Point(193, 134)
        Me.lbTestPressureUnits.Name = "lbTestPressureUnits"
        Me.lbTestPressureUnits.Size = New System.Drawing.Size(19, 13)
        Me.lbTestPressureUnits.TabIndex = 25
        Me.lbTestPressureUnits.Text = "kPa"
        '
        'nudTestPressure
        '
        Me.nudTestPressure.Location = New System.Drawing.Point(121, 132)
        Me.nudTestPressure.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.nudTestPressure.Name = "nudTestPressure"
        Me.nudTestPressure.Size = New System.Drawing.Size(66, 20)
        Me.nudTestPressure.TabIndex = 24
        '
        'lbTestPressure
        '
        Me.lbTestPressure.AutoSize = True
        Me.lbTestPressure.Location = New System.Drawing.Point(21, 134)
        Me.lbTestPressure.Name = "lbTestPressure"
        Me.lbTestPressure.Size = New System.Drawing.Size(72, 13)
        Me.lbTestPressure.TabIndex = 23
        Me.lbTestPressure.Text = "Test Pressure"
        '
        'lbTestTimeUnits
        '
        Me.lbTestTimeUnits.AutoSize = True
        Me.lbTestTimeUnits.Location = New System.Drawing.Point(193, 108)
        Me.lbTestTimeUnits.Name = "lbTestTimeUnits"
        Me.lbTestTimeUnits.Size = New System.Drawing.Size(44, 13)
        Me.lbTestTimeUnits.TabIndex = 28
        Me.lbTestTimeUnits.Text = "minutes"
        '
        'nudTestTime
        '
        Me.nudTestTime.Location = New System.Drawing.Point(121, 106)
        Me.nudTestTime.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.nudTestTime.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudTestTime.Name = "nudStabiliseTime"
        Me.nudTestTime.Size = New System.Drawing.Size(66, 20)
        Me.nudTestTime.TabIndex = 27
        Me.nudTestTime.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'lbTestTime
        '
        Me.lbTestTime.AutoSize = True
        Me.lbTestTime.Location = New System.Drawing.Point(21, 108)
        Me.lbTestTime.Name = "lbStabiliseTime"
        Me.lbTestTime.Size = New System.Drawing.Size(72, 13)
        Me.lbTestTime.TabIndex = 26
        Me.lbTestTime.Text = "Test Time"
        '
        'btnApply
        '
        Me.btnApply.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnApply.Location = New System.Drawing.Point(36, 218)
        Me.btnApply.Name = "btnApply"
        Me.btnApply.Size = New System.Drawing.Size(75, 23)
        Me.btnApply.TabIndex = 38
        Me.btnApply.Text = "Apply"
        Me.btnApply.UseVisualStyleBackColor = True
        AddHandler Me.btnApply.Click, AddressOf Me.OnApplyClick
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(151, 218)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 39
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        AddHandler Me.btnCancel.Click, AddressOf Me.OnCancelClick
        '
        'CustomParametersForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(257, 248)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnApply)
        Me.Controls.Add(Me.lbTestTimeUnits)
        Me.Controls.Add(Me.nudTestTime)
        Me.Controls.Add(Me.lbTestTime)
        Me.Controls.Add(Me.lbTestPressureUnits)
        Me.Controls.Add(Me.nudTestPressure)
        Me.Controls.Add(Me.lbTestPressure)
        Me.Controls.Add(Me.lbStabilisePressureUnits)
        Me.Controls.Add(Me.nudStabilisePressure)
        Me.Controls.Add(Me.lbStabilisePressure)
        Me.Controls.Add(Me.lbInflationPressureUnits)
        Me.Controls.Add(Me.nudInflationPressure)
        Me.Controls.Add(Me.lbInflationPressure)
        Me.Controls.Add(Me.lbPassFailTimeUnits)
        Me.Controls.Add(Me.nudPassFailDelayTime)
        Me.Controls.Add(Me.lbPassFailDelayTime)
        Me.Controls.Add(Me.lbPassFailPressureUnits)
        Me.Controls.Add(Me.nudPassFailLimit)
        Me.Controls.Add(Me.lbPassFailLimit)
        Me.Controls.Add(Me.txtName)
        Me.Controls.Add(Me.lbname)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "CustomParametersForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Edit Parameters"
        CType(Me.nudPassFailLimit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudPassFailDelayTime, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudInflationPressure, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudStabilisePressure, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudTestPressure, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudTestTime, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private lbname As System.Windows.Forms.Label
    Private txtName As System.Windows.Forms.TextBox
    Private lbPassFailPressureUnits As System.Windows.Forms.Label
    Private nudPassFailLimit As System.Windows.Forms.NumericUpDown
    Private lbPassFailLimit As System.Windows.Forms.Label
    Private lbPassFailTimeUnits As System.Windows.Forms.Label
    Private nudPassFailDelayTime As System.Windows.Forms.NumericUpDown
    Private lbPassFailDelayTime As System.Windows.Forms.Label
    Private lbInflationPressureUnits As System.Windows.Forms.Label
    Private nudInflationPressure As System.Windows.Forms.NumericUpDown
    Private lbInflationPressure As System.Windows.Forms.Label
    Private lbStabilisePressureUnits As System.Windows.Forms.Label
    Private nudStabilisePressure As System.Windows.Forms.NumericUpDown
    Private lbStabilisePressure As System.Windows.Forms.Label
    Private lbTestPressureUnits As System.Windows.Forms.Label
    Private nudTestPressure As System.Windows.Forms.NumericUpDown
    Private lbTestPressure As System.Windows.Forms.Label
    Private lbTestTimeUnits As System.Windows.Forms.Label
    Private lbTestTime As System.Windows.Forms.Label
    Private btnCancel As System.Windows.Forms.Button
    Private nudTestTime As System.Windows.Forms.NumericUpDown
    Private btnApply As System.Windows.Forms.Button
End Class
End Namespace
