Imports System.Reflection
Imports System.Threading

''' <summary>
''' Job 13: an exception that escapes a window's event.
''' </summary>
Public Class ErrorReportTests

    <Fact>
    Public Sub AnEscapedExceptionShowsTheReportAndEndsTheProgram()
        ' Attached as MainClass.Main attaches it.
        Dim handler As ThreadExceptionEventHandler = CType([Delegate].CreateDelegate(GetType(ThreadExceptionEventHandler), _
            GetType(MainClass).GetMethod("application_ThreadException", BindingFlags.Static Or BindingFlags.NonPublic)), ThreadExceptionEventHandler)
        AddHandler Application.ThreadException, handler
        Try
            Using window As New Form, answers As New ModalAnswers(DialogResult.OK)
                window.Show()
                Application.OnThreadException(New ArgumentOutOfRangeException("index"))
                Assert.Single(answers.Seen)
                Assert.Contains("An error has occurred, Suitcheck will be terminated now.", answers.Seen(0))
                ' Application.Exit closes every window.
                Assert.True(window.IsDisposed)
            End Using
        Finally
            RemoveHandler Application.ThreadException, handler
            ' The exit leaves a quit message for this thread's message loop.
            Application.DoEvents()
        End Try
    End Sub

End Class
