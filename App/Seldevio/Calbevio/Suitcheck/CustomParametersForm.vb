' A dialog for editing a named set of test parameters: four pressures, two times and a name.
' Callers set Units first, which fixes the scale, decimal places and range of each pressure
' control. They then load values through the integer properties. Each pressure setter scales its
' integer with ConvertToDecimal and clamps it into the control's range, and each getter reverses
' the scaling with ConvertToInteger. The two times are held in the controls as whole minutes and
' exposed in seconds. Apply checks that the pressures descend from inflation down to the pass/fail
' limit and that the name is non-empty and has no '-', and closes with OK only when every check
' passes.
Namespace Seldevio.Calbevio.Suitcheck
Partial Public Class CustomParametersForm
    Public Sub New()
        InitializeComponent()

    End Sub
    ''' <summary>
    ''' Closes without setting DialogResult to OK, so a caller that tests for OK treats the edit as
    ''' abandoned.
    ''' </summary>
    Private Sub OnCancelClick(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub
    Private Sub OnApplyClick(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Checks run in order and only the first failure is reported. Each pressure comparison is
        ' a strict greater-than, so equal neighbours pass; for example, stabilise 15.00 with
        ' inflation 15.00 is accepted.
        Dim closeForm As Boolean = True

        If nudStabilisePressure.Value > nudInflationPressure.Value Then
            closeForm = False
            MessageBox.Show("The stabilise pressure must be lesser than the inflation pressure.")
        ElseIf nudTestPressure.Value > nudStabilisePressure.Value Then
            closeForm = False
            MessageBox.Show("The test pressure must be lesser than stabilise pressure.")
        ElseIf nudPassFailLimit.Value > nudTestPressure.Value Then
            closeForm = False
            MessageBox.Show("The pass/fail limit must be lesser than the test pressure.")
        ElseIf txtName.Text = "" Then
            closeForm = False
            MessageBox.Show("Please specify a parametername.")
        ElseIf txtName.Text.Contains("-") Then
            closeForm = False
            MessageBox.Show("Parametername cannot contain an '-'")
        End If

        ' On any failure the form stays open so the user can correct the value.
        If closeForm Then
            Me.DialogResult = DialogResult.OK
            Me.Close()
        End If

    End Sub
    ''' <summary>
    ''' Sets the scale, decimal places and range of all four pressure controls. Set it before the
    ''' pressure properties, whose setters convert and clamp using these values. Any value other
    ''' than 1, 2 or 3 selects Pa.
    ''' </summary>
    Public WriteOnly Property Units() As Integer
        Set(ByVal value As Integer)
            unit_ = value
            ' The ranges are in the displayed unit; for example, kPa 10 to 25 corresponds to
            ' stored integers 1000 to 2500 once ConvertToDecimal divides by 100.
            Dim maximum As Integer
            Dim minimum As Integer
            Select Case unit_
                Case 1
                    SetAllUnits(UNITNAME_KPA)
                    maximum = 25
                    minimum = 10
                    decimals_ = 2
                Case 2
                    SetAllUnits(UNITNAME_INH2O)
                    maximum = 255
                    minimum = 102
                    decimals_ = 1

                Case 3
                    SetAllUnits(UNITNAME_PSI)
                    maximum = 10
                    minimum = 4
                    decimals_ = 2
                Case Else
                    SetAllUnits(UNITNAME_PA)
                    maximum = 2500
                    minimum = 1
                    decimals_ = 0
            End Select
            nudInflationPressure.DecimalPlaces = decimals_
            nudStabilisePressure.DecimalPlaces = decimals_
            nudTestPressure.DecimalPlaces = decimals_
            nudPassFailLimit.DecimalPlaces = decimals_

            ' Changing Minimum or Maximum on a NumericUpDown also pulls its current Value into the
            ' new range, so values loaded before Units may shift.
            nudInflationPressure.Maximum = maximum
            nudInflationPressure.Minimum = minimum
            nudStabilisePressure.Maximum = maximum
            nudStabilisePressure.Minimum = minimum
            nudTestPressure.Maximum = maximum
            nudTestPressure.Minimum = minimum
            nudPassFailLimit.Maximum = maximum
            nudPassFailLimit.Minimum = minimum
        End Set
    End Property

    Private unit_ As Integer
    Private decimals_ As Integer

    Public Property CustomName() As String
        Get
            Return txtName.Text
        End Get
        Set(ByVal value As String)
            txtName.Text = value
        End Set
    End Property


    Public Property InflationPressure() As Integer
        Get
            ' Scales the displayed decimal back to the stored integer; under unit 1, 15.00 returns
            ' 1500.
            Return ConvertToInteger(nudInflationPressure.Value)
        End Get
        Set(ByVal value As Integer)
            ' The value is clamped before assignment because NumericUpDown throws on a Value
            ' outside Minimum..Maximum. Under unit 1, 3000 becomes 30.00, is clamped to 25.00, and
            ' the getter then returns 2500.
            Dim temp As Decimal = ConvertToDecimal(value)
            If temp > nudInflationPressure.Maximum Then
                temp = nudInflationPressure.Maximum
            ElseIf temp < nudInflationPressure.Minimum Then
                temp = nudInflationPressure.Minimum
            End If
            nudInflationPressure.Value = temp
        End Set

    End Property

    ''' <summary>
    ''' Divides by 100 for units 1 and 3 and by 10 for unit 2, matching decimals_, so integer 1500
    ''' shows as 15.00 or 150.0. Any other unit leaves the value unchanged, in line with the Pa case
    ''' having no decimals.
    ''' </summary>
    Private Function ConvertToDecimal(ByVal value As Integer) As Decimal
        Dim resultValue As Decimal
        resultValue = value
        Select Case unit_
            Case 1
                resultValue /= 100
            Case 2
                resultValue /= 10
            Case 3
                resultValue /= 100
            Case 0
        End Select
        Return resultValue
    End Function
    ''' <summary>
    ''' The inverse of ConvertToDecimal. The product passes through Double, and CInt rounds it to
    ''' the nearest integer, with ties going to even.
    ''' </summary>
    Private Function ConvertToInteger(ByVal value As Decimal) As Integer
        Dim resultValue As Double
        resultValue = value
        Select Case unit_
            Case 1
                resultValue *= 100
            Case 2
                resultValue *= 10
            Case 3
                resultValue *= 100
            Case 0
        End Select
        Return CInt(resultValue)
    End Function

    Public Property StabilisePressure() As Integer
        Get
            Return ConvertToInteger(nudStabilisePressure.Value)
        End Get
        Set(ByVal value As Integer)
            Dim temp As Decimal = ConvertToDecimal(value)
            If temp > nudStabilisePressure.Maximum Then
                temp = nudStabilisePressure.Maximum
            ElseIf temp < nudStabilisePressure.Minimum Then
                temp = nudStabilisePressure.Minimum
            End If
            nudStabilisePressure.Value = temp
        End Set
    End Property

    Public Property StabiliseTime() As Integer
        Get
            ' Returns seconds from the whole minutes held in nudTestTime.
            Return (CType(nudTestTime.Value, Integer) * 60)
        End Get
        Set(ByVal value As Integer)
            ' Integer division drops leftover seconds, so 150 becomes 2 minutes and reads back as
            ' 120.
            nudTestTime.Value = value \ 60
        End Set
    End Property


    Public Property TestPressure() As Integer
        Get
            Return ConvertToInteger(nudTestPressure.Value)
        End Get
        Set(ByVal value As Integer)

            Dim temp As Decimal = ConvertToDecimal(value)
            If temp > nudTestPressure.Maximum Then
                temp = nudTestPressure.Maximum
            ElseIf temp < nudTestPressure.Minimum Then
                temp = nudTestPressure.Minimum
            End If
            nudTestPressure.Value = temp
        End Set
    End Property

    Public Property TestTime() As Integer
        Get
            ' Uses the same minutes-to-seconds mapping on nudPassFailDelayTime, with the same
            ' truncation in the setter.
            Return (CType(nudPassFailDelayTime.Value, Integer) * 60)
        End Get
        Set(ByVal value As Integer)
            nudPassFailDelayTime.Value = value \ 60
        End Set
    End Property

    Public Property PassFailLimit() As Integer
        Get
            Return ConvertToInteger(nudPassFailLimit.Value)
        End Get
        Set(ByVal value As Integer)
            Dim temp As Decimal = ConvertToDecimal(value)
            If temp > nudPassFailLimit.Maximum Then
                temp = nudPassFailLimit.Maximum
            ElseIf temp < nudPassFailLimit.Minimum Then
                temp = nudPassFailLimit.Minimum
            End If
            nudPassFailLimit.Value = temp
        End Set
    End Property

    ''' <summary>
    ''' Changes only the unit labels; Units sets the control scales and ranges separately.
    ''' </summary>
    Private Sub SetAllUnits(ByVal units As String)
        lbInflationPressureUnits.Text = units
        lbStabilisePressureUnits.Text = units
        lbTestPressureUnits.Text = units
        lbPassFailPressureUnits.Text = units
    End Sub
End Class
End Namespace
