Namespace Suitcheck
Partial Class AskWhichStandardForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    'Required method for Designer support - do not modify
    'the contents of this method with the code editor.
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AskWhichStandardForm))
        Me.groupBox1 = New System.Windows.Forms.GroupBox
        Me.rbCustom = New System.Windows.Forms.RadioButton
        Me.rbHEADS = New System.Windows.Forms.RadioButton
        Me.rbISO17491Method2 = New System.Windows.Forms.RadioButton
        Me.rbISO17491Method1 = New System.Windows.Forms.RadioButton
        Me.btnDone = New System.Windows.Forms.Button
        Me.label1 = New System.Windows.Forms.Label
        Me.label2 = New System.Windows.Forms.Label
        Me.label3 = New System.Windows.Forms.Label
        Me.groupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'groupBox1
        '
        Me.groupBox1.Controls.Add(Me.rbCustom)
        Me.groupBox1.Controls.Add(Me.rbHEADS)
        Me.groupBox1.Controls.Add(Me.rbISO17491Method2)
        Me.groupBox1.Controls.Add(Me.rbISO17491Method1)
        Me.groupBox1.Location = New System.Drawing.Point(12, 79)
        Me.groupBox1.Name = "groupBox1"
        Me.groupBox1.Size = New System.Drawing.Size(174, 130)
        Me.groupBox1.TabIndex = 3
        Me.groupBox1.TabStop = False
        Me.groupBox1.Text = "Available Standards"
        '
        'rbCustom
        '
        Me.rbCustom.AutoSize = True
        Me.rbCustom.Location = New System.Drawing.Point(22, 97)
        Me.rbCustom.Name = "rbCustom"
        Me.rbCustom.Size = New System.Drawing.Size(60, 17)
        Me.rbCustom.TabIndex = 3
        Me.rbCustom.Text = "Custom"
        Me.rbCustom.UseVisualStyleBackColor = True
        '
        'rbHEADS
        '
        Me.rbHEADS.AutoSize = True
        Me.rbHEADS.Location = New System.Drawing.Point(22, 74)
        Me.rbHEADS.Name = "rbHEADS"
        Me.rbHEADS.Size = New System.Drawing.Size(62, 17)
        Me.rbHEADS.TabIndex = 2
        Me.rbHEADS.Text = "HEADS"
        Me.rbHEADS.UseVisualStyleBackColor = True
        '
        'rbISO17491Method2
        '
        Me.rbISO17491Method2.AutoSize = True
        Me.rbISO17491Method2.Location = New System.Drawing.Point(22, 51)
        Me.rbISO17491Method2.Name = "rbISO17491Method2"
        Me.rbISO17491Method2.Size = New System.Drawing.Size(118, 17)
        Me.rbISO17491Method2.TabIndex = 1
        Me.rbISO17491Method2.Text = "ISO17491 Method2"
        Me.rbISO17491Method2.UseVisualStyleBackColor = True
        '
        'rbISO17491Method1
        '
        Me.rbISO17491Method1.AutoSize = True
        Me.rbISO17491Method1.Checked = True
        Me.rbISO17491Method1.Location = New System.Drawing.Point(22, 28)
        Me.rbISO17491Method1.Name = "rbISO17491Method1"
        Me.rbISO17491Method1.Size = New System.Drawing.Size(118, 17)
        Me.rbISO17491Method1.TabIndex = 0
        Me.rbISO17491Method1.TabStop = True
        Me.rbISO17491Method1.Text = "ISO17491 Method1"
        Me.rbISO17491Method1.UseVisualStyleBackColor = True
        '
        'btnDone
        '
        Me.btnDone.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnDone.Location = New System.Drawing.Point(205, 130)
        Me.btnDone.Name = "btnDone"
        Me.btnDone.Size = New System.Drawing.Size(75, 23)
        Me.btnDone.TabIndex = 4
        Me.btnDone.Text = "Done"
        Me.btnDone.UseVisualStyleBackColor = True
        '
        'label1
        '
        Me.label1.AutoSize = True
        Me.label1.Location = New System.Drawing.Point(12, 9)
        Me.label1.Name = "label1"
        Me.label1.Size = New System.Drawing.Size(268, 13)
        Me.label1.TabIndex = 5
        Me.label1.Text = "Old file format detected which does not store the details"
        '
        'label2
        '
        Me.label2.AutoSize = True
        Me.label2.Location = New System.Drawing.Point(12, 22)
        Me.label2.Name = "label2"
        Me.label2.Size = New System.Drawing.Size(199, 13)
        Me.label2.TabIndex = 6
        Me.label2.Text = "of the standard that was used for testing."
        '
        'label3
        '
        Me.label3.AutoSize = True
        Me.label3.Location = New System.Drawing.Point(12, 47)
        Me.label3.Name = "label3"
        Me.label3.Size = New System.Drawing.Size(202, 13)
        Me.label3.TabIndex = 7
        Me.label3.Text = "Please select the correct standard below."
        '
        'AskWhichStandardForm
        '
        Me.AcceptButton = Me.btnDone
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(292, 224)
        Me.Controls.Add(Me.label3)
        Me.Controls.Add(Me.label2)
        Me.Controls.Add(Me.label1)
        Me.Controls.Add(Me.btnDone)
        Me.Controls.Add(Me.groupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "AskWhichStandardForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Select Correct Standard"
        Me.groupBox1.ResumeLayout(False)
        Me.groupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private groupBox1 As System.Windows.Forms.GroupBox
    Private rbCustom As System.Windows.Forms.RadioButton
    Private rbHEADS As System.Windows.Forms.RadioButton
    Private rbISO17491Method2 As System.Windows.Forms.RadioButton
    Private rbISO17491Method1 As System.Windows.Forms.RadioButton
    Private btnDone As System.Windows.Forms.Button
    Private label1 As System.Windows.Forms.Label
    Private label2 As System.Windows.Forms.Label
    Private label3 As System.Windows.Forms.Label
End Class
End Namespace
