' Shows the tester's details from the main form's driver, each label prefixed by its designer
' caption. The constructor stores those captions once, in a fixed order, before the first
' UpdateDetails call. UpdateDetails then rebuilds every label from the stored caption plus the
' current driver value, so repeated calls replace the value rather than append to it.
Imports Seldevio.Calbevio.Suitcheck
Imports System.Resources

Namespace Seldevio.Calbevio.Suitcheck
Public Class TesterInfoForm

#Region "Declarations"
    Private captions As ArrayList
    Private callingForm As Object
    Public driver As Driver
#End Region

#Region "Constructor"
    Public Sub New(ByVal MainParentForm As Object)
        InitializeComponent()
        callingForm = MainParentForm
        ' The parent passed in must be a MainForm, or this cast throws.
        driver = CType(callingForm, MainForm).driver
        captions = New ArrayList
        ' The order of these additions sets the indices UpdateDetails reads; for example, index 3
        ' must stay the calibration date caption.
        captions.Add(lblNumChannels.Text)
        captions.Add(lblStandard.Text)
        captions.Add(lblUnits.Text)
        captions.Add(lblCalDate.Text)
        captions.Add(lblSNo.Text)
        captions.Add(lblMaxP.Text)
        captions.Add(lblMinP.Text)
        captions.Add(lblLimP.Text)
        captions.Add(lblHWver.Text)
        captions.Add(lblFWver.Text)

        UpdateDetails()
    End Sub
#End Region

#Region "Functions"
    Public Sub UpdateDetails()
        lblNumChannels.Text = DirectCast(captions(0), String) & " " & driver.NumChannels.ToString
        lblStandard.Text = DirectCast(captions(1), String) & " " & driver.StandardName
        lblUnits.Text = DirectCast(captions(2), String) & " " & driver.UnitsString
        ' Gives an abbreviated month name (culture-dependent), a two-digit day and a four-digit
        ' year, joined by hyphens.
        lblCalDate.Text = DirectCast(captions(3), String) & " " & driver.CalDate.ToString("MMM-dd-yyyy")
        lblSNo.Text = DirectCast(captions(4), String) & " " & driver.SerialNumber.ToString
        lblMaxP.Text = DirectCast(captions(5), String) & " " & driver.MaxPressure.ToString
        lblMinP.Text = DirectCast(captions(6), String) & " " & driver.MinPressure.ToString
        lblLimP.Text = DirectCast(captions(7), String) & " " & driver.LimPressure.ToString
        lblHWver.Text = DirectCast(captions(8), String) & " " & driver.HWVersion.ToString
        lblFWver.Text = DirectCast(captions(9), String) & " " & driver.FWVersion.ToString
    End Sub
    Public Sub RemoveCloseButton()
        ' Hides the whole title-bar control box, so minimize and maximize go along with close.
        Me.ControlBox = False
    End Sub
#End Region
End Class
End Namespace
