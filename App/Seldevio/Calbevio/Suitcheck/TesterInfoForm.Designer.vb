Namespace Seldevio.Calbevio.Suitcheck
Partial Class TesterInfoForm
    Inherits System.Windows.Forms.Form

#Region "Dispose"
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
#End Region

#Region "Designer Code"

    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(TesterInfoForm))
        Me.gbTesterInfo = New System.Windows.Forms.GroupBox
        Me.lblFWver = New System.Windows.Forms.Label
        Me.lblHWver = New System.Windows.Forms.Label
        Me.lblLimP = New System.Windows.Forms.Label
        Me.lblMinP = New System.Windows.Forms.Label
        Me.lblMaxP = New System.Windows.Forms.Label
        Me.lblSNo = New System.Windows.Forms.Label
        Me.lblCalDate = New System.Windows.Forms.Label
        Me.lblUnits = New System.Windows.Forms.Label
        Me.lblStandard = New System.Windows.Forms.Label
        Me.lblNumChannels = New System.Windows.Forms.Label
        Me.gbTesterInfo.SuspendLayout()
        Me.SuspendLayout()
        '
        'gbTesterInfo
        '
        Me.gbTesterInfo.Controls.Add(Me.lblFWver)
        Me.gbTesterInfo.Controls.Add(Me.lblHWver)
        Me.gbTesterInfo.Controls.Add(Me.lblLimP)
        Me.gbTesterInfo.Controls.Add(Me.lblMinP)
        Me.gbTesterInfo.Controls.Add(Me.lblMaxP)
        Me.gbTesterInfo.Controls.Add(Me.lblSNo)
        Me.gbTesterInfo.Controls.Add(Me.lblCalDate)
        Me.gbTesterInfo.Controls.Add(Me.lblUnits)
        Me.gbTesterInfo.Controls.Add(Me.lblStandard)
        Me.gbTesterInfo.Controls.Add(Me.lblNumChannels)
        Me.gbTesterInfo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gbTesterInfo.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.gbTesterInfo.Location = New System.Drawing.Point(5, 5)
        Me.gbTesterInfo.Name = "gbTesterInfo"
        Me.gbTesterInfo.Size = New System.Drawing.Size(280, 262)
        Me.gbTesterInfo.TabIndex = 0
        Me.gbTesterInfo.TabStop = False
        Me.gbTesterInfo.Text = "Test Equipment Details"
        '
        'lblFWver
        '
        Me.lblFWver.Location = New System.Drawing.Point(16, 240)
        Me.lblFWver.Name = "lblFWver"
        Me.lblFWver.Size = New System.Drawing.Size(256, 16)
        Me.lblFWver.TabIndex = 9
        Me.lblFWver.Text = "Firmware ver.:"
        '
        'lblHWver
        '
        Me.lblHWver.Location = New System.Drawing.Point(16, 216)
        Me.lblHWver.Name = "lblHWver"
        Me.lblHWver.Size = New System.Drawing.Size(256, 16)
        Me.lblHWver.TabIndex = 8
        Me.lblHWver.Text = "Hardware ver.:"
        '
        'lblLimP
        '
        Me.lblLimP.Location = New System.Drawing.Point(16, 192)
        Me.lblLimP.Name = "lblLimP"
        Me.lblLimP.Size = New System.Drawing.Size(256, 16)
        Me.lblLimP.TabIndex = 7
        Me.lblLimP.Text = "Upper Limit Pressure:"
        '
        'lblMinP
        '
        Me.lblMinP.Location = New System.Drawing.Point(16, 168)
        Me.lblMinP.Name = "lblMinP"
        Me.lblMinP.Size = New System.Drawing.Size(256, 16)
        Me.lblMinP.TabIndex = 6
        Me.lblMinP.Text = "Min. Pressure:"
        '
        'lblMaxP
        '
        Me.lblMaxP.Location = New System.Drawing.Point(16, 144)
        Me.lblMaxP.Name = "lblMaxP"
        Me.lblMaxP.Size = New System.Drawing.Size(256, 16)
        Me.lblMaxP.TabIndex = 5
        Me.lblMaxP.Text = "Max. Pressure:"
        '
        'lblSNo
        '
        Me.lblSNo.Location = New System.Drawing.Point(16, 120)
        Me.lblSNo.Name = "lblSNo"
        Me.lblSNo.Size = New System.Drawing.Size(256, 16)
        Me.lblSNo.TabIndex = 4
        Me.lblSNo.Text = "Serial No.:"
        '
        'lblCalDate
        '
        Me.lblCalDate.Location = New System.Drawing.Point(16, 96)
        Me.lblCalDate.Name = "lblCalDate"
        Me.lblCalDate.Size = New System.Drawing.Size(256, 16)
        Me.lblCalDate.TabIndex = 3
        Me.lblCalDate.Text = "Calibration Date:"
        '
        'lblUnits
        '
        Me.lblUnits.Location = New System.Drawing.Point(16, 72)
        Me.lblUnits.Name = "lblUnits"
        Me.lblUnits.Size = New System.Drawing.Size(256, 16)
        Me.lblUnits.TabIndex = 2
        Me.lblUnits.Text = "Units:"
        '
        'lblStandard
        '
        Me.lblStandard.Location = New System.Drawing.Point(16, 48)
        Me.lblStandard.Name = "lblStandard"
        Me.lblStandard.Size = New System.Drawing.Size(256, 16)
        Me.lblStandard.TabIndex = 1
        Me.lblStandard.Text = "Standard:"
        '
        'lblNumChannels
        '
        Me.lblNumChannels.Location = New System.Drawing.Point(16, 24)
        Me.lblNumChannels.Name = "lblNumChannels"
        Me.lblNumChannels.Size = New System.Drawing.Size(256, 16)
        Me.lblNumChannels.TabIndex = 0
        Me.lblNumChannels.Text = "No. of Channels:"
        '
        'TesterInfoForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(290, 272)
        Me.Controls.Add(Me.gbTesterInfo)
        Me.DockPadding.All = 5
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "TesterInfoForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Tester Info"
        Me.gbTesterInfo.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Private gbTesterInfo As System.Windows.Forms.GroupBox
    Private lblNumChannels As System.Windows.Forms.Label
    Private lblStandard As System.Windows.Forms.Label
    Private lblUnits As System.Windows.Forms.Label
    Private lblCalDate As System.Windows.Forms.Label
    Private lblSNo As System.Windows.Forms.Label
    Private lblMaxP As System.Windows.Forms.Label
    Private lblMinP As System.Windows.Forms.Label
    Private lblLimP As System.Windows.Forms.Label
    Private lblHWver As System.Windows.Forms.Label
    Private lblFWver As System.Windows.Forms.Label
    Private components As System.ComponentModel.Container
#End Region
End Class
End Namespace
