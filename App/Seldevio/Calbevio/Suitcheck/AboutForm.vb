Imports System.Threading

Namespace Seldevio.Calbevio.Suitcheck
	''' <summary>
	''' Summary description for About.
	''' Shows an about dialog for a certain period of time.
	''' </summary>
Public Class AboutForm
	Private workThread As Thread
    Private parentMainForm As MainForm
    Private firstRunAfterActivate As Boolean = True
	Public showPeriod As Integer

    Public Sub New(ByVal MainParentForm As Object)
        '
        ' Required for Windows Form Designer support
        '
        InitializeComponent()

        parentMainForm = DirectCast(MainParentForm, MainForm)

        '' Add the version number (build)
        Dim version As String = Application.ProductVersion
        version = version.Substring(0, version.LastIndexOf("."))
        labelVersion.Text = myText.Bv & version & ")"

		'
		' We are not properly rendering the contents in Designer View on DELL N/B (XP) and EEE PC (Xandros Linux Mono)
		' so we enclose these label controls to the PictureBox control. This will ease our developments 
		' under DELL N/B (XP) and EEE PC (Xandros Linux Mono) host devices
		'
		labelVersion.Parent = pictureBox
		' Transparent labels show their parent's background, so parenting them to the picture box
		' lets them draw over the image.
		labelCopyright.Parent = pictureBox
		labelContactDetails.Parent = pictureBox

    End Sub

	''' <summary>
	''' the code in this method will run in a different thread
	''' Telling the main form to open the device when it is not calibrating.
	''' </summary>
    Private Sub OpenDeviceThreadProc()
        ' Runs on the worker thread, so the splash keeps ticking while the device opens.
        If Not parentMainForm.Calibrating Then parentMainForm.OpenDevice()
    End Sub

    ''' <summary>
    ''' Start the progress of the progressBar
    ''' </summary>
    Private Sub AboutForm_Activated(ByVal sender As Object, ByVal e As System.EventArgs)
        ' With no positive period the timer never starts and the form does not close by itself.
        If showPeriod > 0 Then
            progressBar.Visible = True
            ' The period is split into 50 ticks: 5000 gives a 100 ms interval. A period under 50
            ' gives an interval of 0, which the timer rejects.
            timer.Interval = showPeriod \ 50
            progressBar.Maximum = showPeriod
            timer.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Set the copyright in run-time
    ''' </summary>
    Public WriteOnly Property Copyright() As String
        Set(ByVal value As String)
            labelCopyright.Text = value
        End Set
    End Property

    ''' <summary>
    ''' Set the contact details in run-time
    ''' </summary>
    Public WriteOnly Property ContactDetails() As String
        Set(ByVal value As String)
            labelContactDetails.Text = value
        End Set
    End Property

    ''' <summary>
    ''' Starts the thread that tells the main form to open the device,
    ''' advances the progressBar and closes the form when the time ends
    ''' </summary>
    Private Sub timer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' The device is opened only once, on the first tick after the splash is shown, even if
        ' Activated fires again.
        If firstRunAfterActivate Then
            firstRunAfterActivate = False
            workThread = New Thread(New ThreadStart(AddressOf OpenDeviceThreadProc))
            workThread.Start()
        End If

        ' The last step stops at Maximum, so the form closes once the steps reach it whatever the
        ' period: 5000 takes 50 steps of 100, 1030 takes 52 steps of 20.
        progressBar.Value = Math.Min(progressBar.Value + showPeriod \ 50, progressBar.Maximum)

        If progressBar.Value = progressBar.Maximum Then
            timer.Enabled = False
            Me.Close()
        End If
    End Sub
End Class
End Namespace
