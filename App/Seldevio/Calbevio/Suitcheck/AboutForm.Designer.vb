Namespace Seldevio.Calbevio.Suitcheck
Partial Class AboutForm
	Inherits System.Windows.Forms.Form

	Private panel1 As System.Windows.Forms.Panel
	Private pictureBox As System.Windows.Forms.PictureBox
	Private timer As System.Windows.Forms.Timer
	Private progressBar As System.Windows.Forms.ProgressBar
	Private labelCopyright As System.Windows.Forms.Label
	Private labelContactDetails As System.Windows.Forms.Label
	Private labelVersion As System.Windows.Forms.Label
	''' <summary>
	''' Required designer variable.
	''' </summary>
	Private components As System.ComponentModel.IContainer

    ''' <summary> 
    ''' Clean up any resources being used.
    ''' </summary>
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

	#Region "Windows Form Designer generated code"
	''' <summary>
	''' Required method for Designer support - do not modify
	''' the contents of this method with the code editor.
	''' </summary>
	Private Sub InitializeComponent()
		components = New System.ComponentModel.Container()
		Dim resources As New System.ComponentModel.ComponentResourceManager(GetType(AboutForm))
		Me.panel1 = New System.Windows.Forms.Panel()
		Me.labelVersion = New System.Windows.Forms.Label()
		Me.labelContactDetails = New System.Windows.Forms.Label()
		Me.labelCopyright = New System.Windows.Forms.Label()
		Me.pictureBox = New System.Windows.Forms.PictureBox()
		Me.progressBar = New System.Windows.Forms.ProgressBar()
		Me.timer = New System.Windows.Forms.Timer(Me.components)
		Me.panel1.SuspendLayout()
		CType(Me.pictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		' 
		' panel1
		' 
		Me.panel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) _
			Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.panel1.BackColor = System.Drawing.SystemColors.Control
		Me.panel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.panel1.Controls.Add(Me.labelVersion)
		Me.panel1.Controls.Add(Me.labelContactDetails)
		Me.panel1.Controls.Add(Me.labelCopyright)
		Me.panel1.Controls.Add(Me.pictureBox)
		Me.panel1.Controls.Add(Me.progressBar)
		Me.panel1.Location = New System.Drawing.Point(6, 8)
		Me.panel1.Name = "panel1"
		Me.panel1.Size = New System.Drawing.Size(364, 210)
		Me.panel1.TabIndex = 0
		' 
		' labelVersion
		' 
		Me.labelVersion.BackColor = System.Drawing.Color.Transparent
		Me.labelVersion.Font = New System.Drawing.Font("Trebuchet MS", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, (CByte(0)))
		Me.labelVersion.ForeColor = System.Drawing.Color.DarkGray
		Me.labelVersion.Location = New System.Drawing.Point(249, 11)
		Me.labelVersion.Name = "labelVersion"
		Me.labelVersion.Size = New System.Drawing.Size(104, 16)
		Me.labelVersion.TabIndex = 9
		Me.labelVersion.TextAlign = System.Drawing.ContentAlignment.MiddleRight
		' 
		' labelContactDetails
		' 
		Me.labelContactDetails.BackColor = System.Drawing.Color.Transparent
		Me.labelContactDetails.Font = New System.Drawing.Font("Verdana", 14.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, (CByte(0)))
		Me.labelContactDetails.ForeColor = System.Drawing.Color.FromArgb((CInt(Fix((CByte(125))))), (CInt(Fix((CByte(197))))), (CInt(Fix((CByte(251))))))
		Me.labelContactDetails.Location = New System.Drawing.Point(17, 72)
		Me.labelContactDetails.Name = "labelContactDetails"
		Me.labelContactDetails.Size = New System.Drawing.Size(336, 70)
		Me.labelContactDetails.TabIndex = 8
		Me.labelContactDetails.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.labelContactDetails.Visible = True
		' 
		' labelCopyright
		' 
		Me.labelCopyright.BackColor = System.Drawing.Color.Transparent
		Me.labelCopyright.Font = New System.Drawing.Font("Agency FB", 14.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, (CByte(0)))
		Me.labelCopyright.ForeColor = System.Drawing.Color.FromArgb((CInt(Fix((CByte(125))))), (CInt(Fix((CByte(197))))), (CInt(Fix((CByte(251))))))
		Me.labelCopyright.Location = New System.Drawing.Point(17, 143)
		Me.labelCopyright.Name = "labelCopyright"
		Me.labelCopyright.Size = New System.Drawing.Size(336, 24)
		Me.labelCopyright.TabIndex = 7
		Me.labelCopyright.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.labelCopyright.Visible = True
		' 
		' pictureBox
		' 
		Me.pictureBox.Dock = System.Windows.Forms.DockStyle.Fill
		Me.pictureBox.Image = CType(resources.GetObject("pictureBox.Image"), System.Drawing.Image)
		Me.pictureBox.Location = New System.Drawing.Point(0, 0)
		Me.pictureBox.Name = "pictureBox"
		Me.pictureBox.Size = New System.Drawing.Size(360, 190)
		Me.pictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
		Me.pictureBox.TabIndex = 0
		Me.pictureBox.TabStop = False
		' 
		' progressBar
		' 
		Me.progressBar.Dock = System.Windows.Forms.DockStyle.Bottom
		Me.progressBar.Location = New System.Drawing.Point(0, 190)
		Me.progressBar.Name = "progressBar"
		Me.progressBar.Size = New System.Drawing.Size(360, 16)
		Me.progressBar.TabIndex = 6
		Me.progressBar.Visible = False
		' 
		' timer
		' 
		Me.timer.Interval = 1000
		AddHandler Me.timer.Tick, AddressOf Me.timer_Tick
		' 
		' AboutForm
		' 
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.BackColor = System.Drawing.Color.Navy
		Me.ClientSize = New System.Drawing.Size(376, 226)
		Me.Controls.Add(Me.panel1)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "AboutForm"
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "About"
		AddHandler Me.Activated, AddressOf Me.AboutForm_Activated
		Me.panel1.ResumeLayout(False)
		CType(Me.pictureBox, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
	End Sub
	#End Region
End Class
End Namespace
