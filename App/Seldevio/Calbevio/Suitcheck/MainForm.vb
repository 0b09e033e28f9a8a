Namespace Seldevio.Calbevio.Suitcheck
''' <summary>
''' The MDI parent. It holds the application's one Driver, opens the tester, opens the test
''' windows and keeps the menus in step with the active window.
''' </summary>
Public Class MainForm

    ''' <summary>
    ''' Names the mutex that MainClass holds for this instance.
    ''' </summary>
    Public Const InstanceUniqueName As String = "Seldevio.Calbevio.Suitcheck.Suitcheck"

    ''' <summary>
    ''' This command-line switch starts calibration mode; any other argument names a test file.
    ''' </summary>
    Public Const CALIBRATE_SWITCH As String = "/calibrate"

    Private Const TEST_FILE_EXTENSION As String = "sct"
    Private Const FILE_FILTER As String = "Suitcheck test files (*." & TEST_FILE_EXTENSION & ")|*." & TEST_FILE_EXTENSION & _
        "|Legacy test files (*" & LEGACY_FILE_FORMAT & ")|*" & LEGACY_FILE_FORMAT
    Private Const MESSAGE_NO_TESTER As String = "No Suitcheck tester was found. Connect the tester and restart Suitcheck to run tests."
    Private Const MESSAGE_NO_CHANNEL As String = "Every channel of the tester is already in use."
    Private Const MESSAGE_PARAMETERS_REFUSED As String = "The tester did not accept the custom parameters."

    'The global driver object. Only one object for the whole application.
    Public driver As Driver

    'Read by the splash before anything else runs, so it comes from the command line.
    Public Calibrating As Boolean

    'A test file named on the command line, opened by CheckDevices.
    Private startFile As String

    Public Sub New(ByVal args As String())
        MyBase.New()
        InitializeComponent()

        driver = New Driver

        For Each arg As String In args
            If String.Compare(arg, CALIBRATE_SWITCH, True) = 0 Then
                Calibrating = True
            Else
                startFile = arg
            End If
        Next

        'Carry the user settings over from an earlier version, once.
        If Global.Suitcheck.Settings.Default.CallUpgrade Then
            Global.Suitcheck.Settings.Default.Upgrade()
            Global.Suitcheck.Settings.Default.CallUpgrade = False
            SaveSettings(Global.Suitcheck.Settings.Default)
        End If

        UpdateMenus()
    End Sub

#Region "Tester"

    ''' <summary>
    ''' Opens the first tester found. The splash calls this on its worker thread, so it touches no
    ''' control.
    ''' </summary>
    Public Function OpenDevice() As Boolean
        If driver.NumDevices = 0 Then
            Return False
        End If
        Return driver.Open(0)
    End Function

    Public Sub CloseDevice()
        driver.Close()
    End Sub

    ''' <summary>
    ''' Runs once the main window is shown: calibration mode shows the calibration forms, otherwise
    ''' the user is told when no tester is open. A file named on the command line is then opened.
    ''' </summary>
    Public Sub CheckDevices()
        If Calibrating Then
            Dim calibration As New CalibrationForm(Me)
            calibration.MdiParent = Me
            calibration.Show()
            'Its tester details window stands beside it.
            For Each details As TesterInfoForm In Me.MdiChildren.OfType(Of TesterInfoForm)()
                details.Location = New Point(calibration.Right, calibration.Top)
            Next
        ElseIf driver.NumChannels = 0 Then
            MessageBox.Show(Me, MESSAGE_NO_TESTER, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If

        If startFile IsNot Nothing Then
            OpenTestFile(startFile)
        End If
        UpdateMenus()
    End Sub

#End Region

#Region "Test windows"

    Private Sub OpenTestFile(ByVal fileName As String)
        'DisplayForm splits the name into folder and file, so it needs a full path.
        Dim display As New DisplayForm(Me, System.IO.Path.GetFullPath(fileName), False, 0, "")
        display.MdiParent = Me
        display.Show()
    End Sub

    ''' <summary>
    ''' A test started on the tester starts every other new-test window too. The driver's timer
    ''' thread calls this.
    ''' </summary>
    Public Sub StartAllTests()
        If Me.InvokeRequired Then
            Me.Invoke(New MethodInvoker(AddressOf StartAllTests))
            Return
        End If
        For Each display As DisplayForm In Me.MdiChildren.OfType(Of DisplayForm)()
            display.StartLogging()
        Next
    End Sub

    Public Sub DisplayFormClosed(ByVal display As DisplayForm)
        'The closed window may still be the active one, so the menus follow once it has gone.
        Me.BeginInvoke(New MethodInvoker(AddressOf UpdateMenus))
    End Sub

    ''' <summary>
    ''' Printing follows the active test window. The test windows call this from the driver's timer
    ''' thread too.
    ''' </summary>
    Public Sub UpdateMenus()
        If Me.InvokeRequired Then
            Me.Invoke(New MethodInvoker(AddressOf UpdateMenus))
            Return
        End If
        Dim display As DisplayForm = TryCast(Me.ActiveMdiChild, DisplayForm)
        Dim canPrint As Boolean = display IsNot Nothing AndAlso display.EnablePrintMenu()
        menuFilePrint.Enabled = canPrint
        menuFilePrintPreview.Enabled = canPrint
        menuFileNew.Enabled = Not Calibrating
    End Sub

    Private Sub MainForm_MdiChildActivate(ByVal sender As Object, ByVal e As System.EventArgs)
        UpdateMenus()
    End Sub

    ''' <summary>
    ''' Returns the active window's page, saved first when it holds a finished test that is not
    ''' saved yet.
    ''' </summary>
    Private Function ActivePrintDocument() As System.Drawing.Printing.PrintDocument
        Dim display As DisplayForm = DirectCast(Me.ActiveMdiChild, DisplayForm)
        If Not display.CanPrint() Then
            display.SaveFile()
        End If
        Return display.PrintDocument
    End Function

#End Region

#Region "Menus"

    Private Sub menuFileNew_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If driver.NumChannels = 0 Then
            MessageBox.Show(Me, MESSAGE_NO_TESTER, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If
        If Not driver.TestChannelAvailableA AndAlso Not driver.TestChannelAvailableB Then
            MessageBox.Show(Me, MESSAGE_NO_CHANNEL, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If

        Dim suitForm As New SuitNumberForm
        If suitForm.ShowDialog(Me) <> DialogResult.OK Then
            Return
        End If

        'A single-channel tester never frees channel B, so the choice is offered only when both
        'channels are free.
        Dim channel As Integer = 0
        If driver.TestChannelAvailableA AndAlso driver.TestChannelAvailableB Then
            If New SelectChannelForm().ShowDialog(Me) <> DialogResult.Yes Then
                channel = 1
            End If
        ElseIf Not driver.TestChannelAvailableA Then
            channel = 1
        End If

        Dim saveDialog As New SaveFileDialog
        saveDialog.Filter = FILE_FILTER
        saveDialog.DefaultExt = TEST_FILE_EXTENSION
        saveDialog.FileName = suitForm.SuitNumber
        If saveDialog.ShowDialog(Me) <> DialogResult.OK Then
            Return
        End If

        Dim display As New DisplayForm(Me, saveDialog.FileName, True, channel, suitForm.SuitNumber)
        display.MdiParent = Me
        display.Show()
    End Sub

    Private Sub menuFileOpen_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim openDialog As New OpenFileDialog
        openDialog.Filter = FILE_FILTER
        If openDialog.ShowDialog(Me) = DialogResult.OK Then
            OpenTestFile(openDialog.FileName)
        End If
    End Sub

    Private Sub menuFilePrintPreview_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim preview As New PrintPreviewDialog
        preview.Document = ActivePrintDocument()
        preview.ShowDialog(Me)
    End Sub

    Private Sub menuFilePrint_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim printDialog As New PrintDialog
        printDialog.Document = ActivePrintDocument()
        If printDialog.ShowDialog(Me) = DialogResult.OK Then
            'Mono's preview leaves its own controller on the document; pages go to the printer.
            printDialog.Document.PrintController = New System.Drawing.Printing.StandardPrintController
            printDialog.Document.Print()
        End If
    End Sub

    Private Sub menuFileExit_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

    Private Sub menuToolsTesterDetails_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim details As New TesterInfoForm(Me)
        details.MdiParent = Me
        details.Show()
    End Sub

    ''' <summary>
    ''' Shows the user's custom parameters; accepted values are saved and sent to the tester.
    ''' </summary>
    Private Sub menuToolsCustomParameters_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim settings As Global.Suitcheck.Settings = Global.Suitcheck.Settings.Default
        Dim parametersForm As New CustomParametersForm

        'Units first: the pressure properties convert with it.
        Select Case settings.Units
            Case UNITNAME_KPA
                parametersForm.Units = 1
            Case UNITNAME_INH2O
                parametersForm.Units = 2
            Case UNITNAME_PSI
                parametersForm.Units = 3
            Case Else
                parametersForm.Units = 0
        End Select
        parametersForm.CustomName = settings.CustomName
        parametersForm.InflationPressure = settings.InflationPressure
        parametersForm.StabilisePressure = settings.StabilisePressure
        parametersForm.TestPressure = settings.TestPressure
        parametersForm.PassFailLimit = settings.PassFailPressure
        parametersForm.StabiliseTime = settings.StabiliseSeconds
        parametersForm.TestTime = settings.TestSeconds

        If parametersForm.ShowDialog(Me) <> DialogResult.OK Then
            Return
        End If

        settings.CustomName = parametersForm.CustomName
        settings.InflationPressure = parametersForm.InflationPressure
        settings.StabilisePressure = parametersForm.StabilisePressure
        settings.TestPressure = parametersForm.TestPressure
        settings.PassFailPressure = parametersForm.PassFailLimit
        settings.StabiliseSeconds = parametersForm.StabiliseTime
        settings.TestSeconds = parametersForm.TestTime
        SaveSettings(settings)

        If driver.NumChannels > 0 AndAlso Not SendCustomParameters(settings) Then
            MessageBox.Show(Me, MESSAGE_PARAMETERS_REFUSED, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If
    End Sub

    ''' <summary>
    ''' Every setting is set before the save: Mono writes a setting that still holds its default as
    ''' empty, which empties the text settings.
    ''' </summary>
    Private Shared Sub SaveSettings(ByVal settings As Global.Suitcheck.Settings)
        For Each setting As System.Configuration.SettingsProperty In settings.Properties
            settings(setting.Name) = settings(setting.Name)
        Next
        settings.Save()
    End Sub

    ''' <summary>
    ''' The tester takes pascals: the graph runs from 0 to the inflation pressure in each of its
    ''' units, the fill goes fast to the stabilise pressure and slowly on to the inflation pressure,
    ''' and the test takes one sample a second.
    ''' </summary>
    Private Function SendCustomParameters(ByVal settings As Global.Suitcheck.Settings) As Boolean
        Dim maxPa As Integer = settings.InflationPressure
        Return driver.DoSetCustomParameters(settings.CustomName, maxPa, 0, _
            CInt(maxPa / 100), 0, CInt(maxPa / 9.80665), 0, CInt(maxPa / 249.089), 0, _
            settings.PassFailPressure, settings.TestSeconds, settings.StabilisePressure, _
            settings.InflationPressure, settings.StabilisePressure, settings.TestPressure, _
            settings.StabiliseSeconds, 0, 0, 0)
    End Function

    Private Sub menuHelpContents_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        HelpHelper.ShowHelpContents(Me)
    End Sub

    Private Sub menuHelpIndex_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        HelpHelper.ShowHelpIndex(Me)
    End Sub

    Private Sub menuHelpSearch_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        HelpHelper.ShowHelpSearch(Me, "")
    End Sub

    Private Sub menuHelpAbout_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        'Without a showPeriod the box neither times out nor opens the tester.
        Dim about As New AboutForm(Me)
        about.Copyright = MainClass.COPYRIGHT
        about.ContactDetails = MainClass.CONTACT
        about.ShowDialog(Me)
        about.Dispose()
    End Sub

#End Region

End Class
End Namespace
