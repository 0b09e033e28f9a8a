Namespace Seldevio.Calbevio.Suitcheck
Partial Class SelectChannelForm
    Inherits System.Windows.Forms.Form

    Private _Button1 As System.Windows.Forms.Button
    Private _Button2 As System.Windows.Forms.Button

    Private components As System.ComponentModel.Container

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private Sub InitializeComponent()
        Me._Button1 = New System.Windows.Forms.Button
        Me._Button2 = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        '_Button1
        '
        Me._Button1.DialogResult = System.Windows.Forms.DialogResult.Yes
        Me._Button1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me._Button1.Location = New System.Drawing.Point(8, 8)
        Me._Button1.Name = "_Button1"
        Me._Button1.TabIndex = 0
        Me._Button1.Text = "Suit A"
        '
        '_Button2
        '
        Me._Button2.DialogResult = System.Windows.Forms.DialogResult.No
        Me._Button2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me._Button2.Location = New System.Drawing.Point(96, 8)
        Me._Button2.Name = "_Button2"
        Me._Button2.TabIndex = 1
        Me._Button2.Text = "Suit B"
        '
        'SelectChannelForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(178, 40)
        Me.ControlBox = False
        Me.Controls.Add(Me._Button2)
        Me.Controls.Add(Me._Button1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "SelectChannelForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Select Channel"
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
