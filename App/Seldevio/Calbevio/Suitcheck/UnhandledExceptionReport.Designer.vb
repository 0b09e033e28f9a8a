Namespace Seldevio.Calbevio.Suitcheck
Partial Class UnhandledExceptionReport
    Inherits System.Windows.Forms.Form

#Region "Declarations"
    Private txtDetail As System.Windows.Forms.RichTextBox

    Private components As System.ComponentModel.Container
#End Region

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
        Me.txtDetail = New System.Windows.Forms.RichTextBox()
        Me.SuspendLayout()
        '
        'txtDetail
        '
        Me.txtDetail.Location = New System.Drawing.Point(8, 8)
        Me.txtDetail.Name = "txtDetail"
        Me.txtDetail.ReadOnly = True
        Me.txtDetail.Size = New System.Drawing.Size(416, 40)
        Me.txtDetail.TabIndex = 1
        Me.txtDetail.Text = "Please restart Suitcheck."
        '
        'UnhandledExceptionReport
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(432, 56)
        Me.Controls.Add(Me.txtDetail)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "UnhandledExceptionReport"
        Me.ShowInTaskbar = False
        Me.Text = "An error has occurred, Suitcheck will be terminated now."
        Me.TopMost = True
        Me.ResumeLayout(False)

    End Sub
#End Region

End Class
End Namespace
