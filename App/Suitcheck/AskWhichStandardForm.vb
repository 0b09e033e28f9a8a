' Reports which of four radio buttons the user checked, so a caller can read the chosen standard
' or method after showing the dialog.
Namespace Suitcheck
Public Class AskWhichStandardForm

    Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Each property reads its button's live Checked state.
    ''' </summary>
    Public ReadOnly Property ISO17491Method1() As Boolean
        Get
            Return rbISO17491Method1.Checked
        End Get
    End Property

    Public ReadOnly Property ISO17491Method2() As Boolean
        Get
            Return rbISO17491Method2.Checked
        End Get
    End Property

    Public ReadOnly Property HEADS() As Boolean
        Get
            Return rbHEADS.Checked
        End Get
    End Property

    Public ReadOnly Property Custom() As Boolean
        Get
            Return rbCustom.Checked
        End Get
    End Property

End Class
End Namespace
