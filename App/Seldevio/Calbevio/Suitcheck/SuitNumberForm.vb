' Exposes whatever is typed in the suit number box as a read-only value.
Namespace Seldevio.Calbevio.Suitcheck
Public Class SuitNumberForm

    Public Sub New()
        InitializeComponent()
    End Sub

    Public ReadOnly Property SuitNumber() As String
        Get
            Return suitNumberTextBox.Text
        End Get
    End Property
End Class
End Namespace
