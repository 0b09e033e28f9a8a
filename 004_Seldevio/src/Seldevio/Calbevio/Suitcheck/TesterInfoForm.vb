Imports Seldevio.Calbevio.Suitcheck
Imports Seldevio.Calbevio.Suitcheck.Parameters
Imports System.Resources

Namespace Seldevio.Calbevio.Suitcheck
Public Class TesterInfoForm

#Region "Declarations"
    Private stringArray As ArrayList
    Private callingForm As Object
    Public driver As Driver
#End Region

#Region "Constructor"
    Public Sub New(ByVal MainParentForm As Object)
        InitializeComponent()
        callingForm = MainParentForm
        ' MainParentForm must be a MainForm or this cast throws; the driver reference is taken
        ' only once, here.
        driver = CType(callingForm, MainForm).driver
        ' The designer captions are saved so each update builds a label from its caption, such as
        ' "No. of Channels: 4", instead of appending again. The index order must match
        ' UpdateDetails.
        stringArray = New ArrayList
        stringArray.Add(lblNumChannels.Text)
        stringArray.Add(lblStandard.Text)
        stringArray.Add(lblUnits.Text)
        stringArray.Add(lblCalDate.Text)
        stringArray.Add(lblSNo.Text)
        stringArray.Add(lblMaxP.Text)
        stringArray.Add(lblMinP.Text)
        stringArray.Add(lblLimP.Text)
        stringArray.Add(lblHWver.Text)
        stringArray.Add(lblFWver.Text)

        UpdateDetails()
    End Sub
#End Region

#Region "Functions"
    ''' <summary>
    ''' Can be called repeatedly to refresh every label.
    ''' </summary>
    Public Sub UpdateDetails()
        lblNumChannels.Text = DirectCast(stringArray(0), String) & " " & driver.NumChannels.ToString
        lblStandard.Text = DirectCast(stringArray(1), String) & " " & driver.StandardName
        lblUnits.Text = DirectCast(stringArray(2), String) & " " & driver.UnitsString
        lblCalDate.Text = DirectCast(stringArray(3), String) & " " & driver.CalDate.ToString("MMM-dd-yyyy")
        lblSNo.Text = DirectCast(stringArray(4), String) & " " & driver.SerialNumber.ToString
        lblMaxP.Text = DirectCast(stringArray(5), String) & " " & driver.MaxPressure.ToString
        lblMinP.Text = DirectCast(stringArray(6), String) & " " & driver.MinPressure.ToString
        lblLimP.Text = DirectCast(stringArray(7), String) & " " & driver.LimPressure.ToString
        lblHWver.Text = DirectCast(stringArray(8), String) & " " & driver.HWVersion.ToString
        lblFWver.Text = DirectCast(stringArray(9), String) & " " & driver.FWVersion.ToString
    End Sub
    ''' <summary>
    ''' Removes the whole control box, including Close.
    ''' </summary>
    Public Sub RemoveCloseButton()
        Me.ControlBox = False
    End Sub
#End Region
End Class
End Namespace
