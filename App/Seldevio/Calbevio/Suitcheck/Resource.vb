Namespace Seldevio.Calbevio.Suitcheck
''' <summary>
''' Texts the Graph draws and measures.
''' </summary>
Public Class Resource
    ' Measured for the height of a label line.
    Public Const STR_FORMAT As String = "0"
    Public Const STR_SPACE As String = " "
    Public Const STR_SECONDS As String = "Seconds"
    ' The caption's right edge is placed from these two widths.
    Public Const STR_LAST As String = "Seconds"
    Public Const STR_360 As String = "360"
    Public Const STR_SECONDS_ADGO_BRACKET As String = " s)"
End Class
End Namespace
