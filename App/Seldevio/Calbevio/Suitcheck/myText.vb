Namespace Seldevio.Calbevio.Suitcheck
''' <summary>
''' Texts of the About box.
''' </summary>
Public Class myText
    ' Put before the version number, which is followed by ")".
    Public Const Bv As String = "Version ("
End Class
End Namespace
