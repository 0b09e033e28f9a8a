Namespace Seldevio.Calbevio.Suitcheck
Partial Class SuitNumberForm
    Inherits System.Windows.Forms.Form
    Private OKButton As System.Windows.Forms.Button
    Private suitNumberTextBox As System.Windows.Forms.TextBox

    Private components As System.ComponentModel.Container = Nothing

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

#Region " Windows Form Designer generated code "

    ' NOTE: The following procedure is required by the Windows Form Designer
    ' It can be modified using the Windows Form Designer.
    ' Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Me.OKButton = New System.Windows.Forms.Button
        Me.suitNumberTextBox = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'OKButton
        '
        Me.OKButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OKButton.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.OKButton.Location = New System.Drawing.Point(52, 40)
        Me.OKButton.Name = "OKButton"
        Me.OKButton.TabIndex = 1
        Me.OKButton.Text = "OK"
        '
        'suitNumberTextBox
        '
        Me.suitNumberTextBox.Location = New System.Drawing.Point(9, 8)
        Me.suitNumberTextBox.Name = "suitNumberTextBox"
        Me.suitNumberTextBox.Size = New System.Drawing.Size(160, 20)
        Me.suitNumberTextBox.TabIndex = 0
        Me.suitNumberTextBox.Text = ""
        '
        'SuitNumberForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(178, 72)
        Me.ControlBox = False
        Me.Controls.Add(Me.suitNumberTextBox)
        Me.Controls.Add(Me.OKButton)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "SuitNumberForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Suit Number"
        Me.ResumeLayout(False)

    End Sub

#End Region
End Class
End Namespace
