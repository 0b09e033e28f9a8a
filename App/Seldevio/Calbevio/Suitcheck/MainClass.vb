Namespace Seldevio.Calbevio.Suitcheck
Public Class MainClass
	Public Const COPYRIGHT As String = "Copyright © 2006-2012 - Calbevio Limited"
	Public Const CONTACT As String = "Tel: +44 (0)1632 960000" & vbCrLf & "Web: www.supplier.example" & vbCrLf & "Email: info@supplier.example"
	''' <summary>
	''' Kept in a shared field so the mutex lives as long as the process.
	''' </summary>
	Private Shared appMutex As System.Threading.Mutex

	<STAThread()> _
	Public Shared Sub Main(ByVal args As String())
		' hold a named mutex for this application instance
		appMutex = New System.Threading.Mutex(True, Seldevio.Calbevio.Suitcheck.MainForm.InstanceUniqueName)
		' handle unhandled thread exceptions unless running under a debugger
		If Not System.Diagnostics.Debugger.IsAttached Then
			' Only covers exceptions on the UI thread, not the splash form's worker thread.
			AddHandler Application.ThreadException, AddressOf application_ThreadException
		End If
		Dim mainForm As New MainForm(args)
		Dim aboutForm As New AboutForm(mainForm)

		aboutForm.Copyright = COPYRIGHT
		aboutForm.ContactDetails = CONTACT
		aboutForm.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
		aboutForm.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		aboutForm.showPeriod = 5000 ' show for 5 sec
		' Blocks until the splash closes itself; the device is opened meanwhile.
		aboutForm.ShowDialog()
		' Disposing of about resources
		aboutForm.Dispose()

		mainForm.Show()
		' Lets the main window paint before the device search runs.
		Application.DoEvents()

		' search for devices
		mainForm.CheckDevices()
		Application.Run(mainForm)
	End Sub

	Private Shared Sub application_ThreadException(ByVal sender As Object, ByVal e As System.Threading.ThreadExceptionEventArgs)
		' show the UnhandledExceptionReport form
		Try
			Dim rForm As New UnhandledExceptionReport(e)
			rForm.ShowDialog()
		Catch
			' Used when the report form itself fails; the application exits either way.
			Try
				MessageBox.Show("Fatal Error", "Application Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
			Finally
				Application.Exit()
			End Try
		End Try

		' shuts down the form and exit the application
		Application.Exit()
	End Sub
End Class
End Namespace
