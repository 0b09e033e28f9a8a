Imports System.Reflection

' The tester stand-in is one process-wide device, and Windows Forms wants one thread at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Sets up the tester stand-in, pumps the message loop and answers modal windows for the tests.
''' </summary>
Public Module TestSupport

    ''' <summary>
    ''' Sets the stand-in's attached testers and behaviour, read when the tester is opened.
    ''' </summary>
    Public Sub UseTester(Optional ByVal testers As Integer = 1, Optional ByVal channels As Integer = 1, _
                         Optional ByVal sampleMs As Integer = 20, Optional ByVal leak As Double = 0.5, _
                         Optional ByVal silentAfter As Integer = -1, Optional ByVal buttonAfter As Double = -1)
        ' The program has one Driver for its life; the tests make one each, and earlier tests'
        ' drivers are finalized here rather than while this test runs.
        GC.Collect()
        GC.WaitForPendingFinalizers()
        Environment.SetEnvironmentVariable("STANDIN_TESTERS", testers.ToString)
        Environment.SetEnvironmentVariable("STANDIN_CHANNELS", channels.ToString)
        Environment.SetEnvironmentVariable("STANDIN_SAMPLE_MS", sampleMs.ToString)
        Environment.SetEnvironmentVariable("STANDIN_LEAK", leak.ToString(Globalization.CultureInfo.InvariantCulture))
        Environment.SetEnvironmentVariable("STANDIN_SILENT_AFTER", silentAfter.ToString)
        Environment.SetEnvironmentVariable("STANDIN_BUTTON_AFTER", buttonAfter.ToString(Globalization.CultureInfo.InvariantCulture))
    End Sub

    ''' <summary>
    ''' Runs the message loop until the condition holds; False when the time runs out first.
    ''' </summary>
    Public Function PumpUntil(ByVal condition As Func(Of Boolean), ByVal seconds As Double) As Boolean
        Dim deadline As DateTime = DateTime.Now.AddSeconds(seconds)
        While Not condition()
            If DateTime.Now > deadline Then
                Return False
            End If
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        End While
        Return True
    End Function

    Public Function PanelText(ByVal display As DisplayForm, ByVal panelName As String) As String
        Return CType(GetPrivate(display, panelName), StatusBarPanel).Text
    End Function

    Public Function Readings(ByVal store As DataStore, ByVal parameter As Parameter) As List(Of Single)
        Return Enumerable.Range(0, store.NumReadings).Select(Function(i) CSng(store.GetValue(parameter, i))).ToList()
    End Function

    Public Function DrawnCount(ByVal display As DisplayForm) As Integer
        Return CType(GetPrivate(display, "ds"), DataStore).NumReadings
    End Function

    Public Function Drawn(ByVal display As DisplayForm) As List(Of Single)
        Return Readings(CType(GetPrivate(display, "ds"), DataStore), CType(GetPrivate(display, "ps"), ParameterSet).GetParameter(0))
    End Function

    ''' <summary>
    ''' While it lives, each modal window that opens on this thread is closed with the answer, after
    ''' the choice is made in it, and the texts it held are kept in Seen.
    ''' </summary>
    Public Class ModalAnswers
        Implements IDisposable

        Public ReadOnly Seen As New List(Of String)
        Private ReadOnly closer As New Timer()

        Public Sub New(ByVal answer As DialogResult, Optional ByVal choose As Action(Of Form) = Nothing)
            closer.Interval = 50
            AddHandler closer.Tick, Sub()
                                        For Each open As Form In Application.OpenForms
                                            If open.Modal AndAlso open.Visible AndAlso open.DialogResult = DialogResult.None Then
                                                Seen.Add(open.Text & " " & String.Join(" ", TextsOf(open)))
                                                If choose IsNot Nothing Then
                                                    choose(open)
                                                End If
                                                open.DialogResult = answer
                                                Return
                                            End If
                                        Next
                                    End Sub
            closer.Start()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            closer.Dispose()
        End Sub
    End Class

    ''' <summary>
    ''' The string fields of a window, where a message box keeps its message.
    ''' </summary>
    Private Function TextsOf(ByVal target As Object) As IEnumerable(Of String)
        Dim texts As New List(Of String)
        For Each field As FieldInfo In target.GetType().GetFields(BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public)
            If field.FieldType Is GetType(String) AndAlso field.GetValue(target) IsNot Nothing Then
                texts.Add(CStr(field.GetValue(target)))
            End If
        Next
        Return texts
    End Function

    ''' <summary>
    ''' Calls a private member, as an event of the window would.
    ''' </summary>
    Public Function CallPrivate(ByVal target As Object, ByVal name As String, ByVal ParamArray args As Object()) As Object
        Return target.GetType().GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).Invoke(target, args)
    End Function

    Public Function GetPrivate(ByVal target As Object, ByVal name As String) As Object
        Return target.GetType().GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(target)
    End Function

End Module
