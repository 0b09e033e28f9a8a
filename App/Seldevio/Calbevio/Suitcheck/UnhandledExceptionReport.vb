' Keeps the thread exception arguments passed at construction so the report form holds the
' unhandled exception.
Imports System.Threading

Namespace Seldevio.Calbevio.Suitcheck
Public Class UnhandledExceptionReport

#Region "Declarations"
    Private reportException As ThreadExceptionEventArgs
#End Region

#Region "Constructor"
    Public Sub New(ByVal e As ThreadExceptionEventArgs)
        InitializeComponent()
        reportException = e
    End Sub
#End Region

End Class
End Namespace
