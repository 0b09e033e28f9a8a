' Constructs the form by calling the base constructor, then InitializeComponent.
Namespace Seldevio.Calbevio.Suitcheck
Public Class SelectChannelForm

    Public Sub New()
        MyBase.New()

        InitializeComponent()
    End Sub

End Class
End Namespace
