''' <summary>
''' Job 11: custom test parameters through CustomParametersForm and MainForm.
''' </summary>
Public Class CustomParametersTests

    <Fact>
    Public Sub AcceptedParametersAreSavedAndReachTheTester()
        UseTester()
        Dim settings As Global.Suitcheck.Settings = Global.Suitcheck.Settings.Default
        ' With no arguments Calibrating stays False, so this is normal mode.
        Using main As New MainForm({})
            ' Opens the tester so that NumChannels is above zero and the menu handler sends the
            ' parameters.
            Assert.True(main.OpenDevice())
            main.Show()
            Using answers As New ModalAnswers(DialogResult.OK,
                Sub(form)
                    Dim parameters As CustomParametersForm = CType(form, CustomParametersForm)
                    parameters.CustomName = "Site7"
                    parameters.InflationPressure = 1760
                    parameters.StabilisePressure = 1690
                    parameters.TestPressure = 1600
                    parameters.PassFailLimit = 1400
                    parameters.StabiliseTime = 300
                    parameters.TestTime = 240
                    ' The values are strictly decreasing (1760 > 1690 > 1600 > 1400), so apply
                    ' accepts them.
                    CallPrivate(parameters, "OnApplyClick", parameters, EventArgs.Empty)
                End Sub)
                CallPrivate(main, "menuToolsCustomParameters_Click", main, EventArgs.Empty)
                ' Only the parameters form appeared; a refusal from the tester would have shown a
                ' second, message box.
                Assert.Single(answers.Seen)
            End Using

            ' Read back from the saved file, as after a restart.
            settings.Reload()
            Assert.Equal("Site7", settings.CustomName)
            ' Same order as the settings properties: the four pressures, then the stabilise and
            ' test seconds.
            Assert.Equal({1760, 1690, 1600, 1400, 300, 240}, {settings.InflationPressure, settings.StabilisePressure, _
                settings.TestPressure, settings.PassFailPressure, settings.StabiliseSeconds, settings.TestSeconds})

            Dim name As String = Nothing
            Dim values(17) As Integer
            Assert.True(main.driver.DoGetCustomParameters(name, values(0), values(1), values(2), values(3), values(4), _
                values(5), values(6), values(7), values(8), values(9), values(10), values(11), values(12), values(13), _
                values(14), values(15), values(16), values(17)))
            Assert.Equal("Site7", name)
            ' From SendCustomParameters with an inflation pressure of 1760: 1760/100 = 17.6 gives
            ' 18, 1760/9.80665 ≈ 179.47 gives 179, 1760/249.089 ≈ 7.07 gives 7, then pass/fail,
            ' test seconds, stabilise, inflation, stabilise, test pressure, stabilise seconds and
            ' three zeros.
            Assert.Equal({1760, 0, 18, 0, 179, 0, 7, 0, 1400, 240, 1690, 1760, 1690, 1600, 300, 0, 0, 0}, values)
            main.CloseDevice()
        End Using
    End Sub

    <Fact>
    Public Sub InconsistentParametersAreRefusedWithTheFormsOwnMessages()
        Using form As New CustomParametersForm
            ' Unit index 0 takes whole pascals, so the values below go in unchanged.
            form.Units = 0
            form.Show()
            ' Sets a consistent base each time and then applies one change, so each call trips
            ' exactly one rule.
            Dim refusal As Func(Of Action, String) =
                Function(change)
                    form.CustomName = "Site"
                    form.InflationPressure = 1750
                    form.StabilisePressure = 1700
                    form.TestPressure = 1650
                    form.PassFailLimit = 1350
                    change()
                    Using answers As New ModalAnswers(DialogResult.OK)
                        CallPrivate(form, "OnApplyClick", form, EventArgs.Empty)
                        ' A DialogResult of None leaves the modal form open after a refusal.
                        Assert.Equal(DialogResult.None, form.DialogResult)
                        ' Single fails unless the refusal showed exactly one message.
                        Return answers.Seen.Single()
                    End Using
                End Function
            Assert.Contains("The stabilise pressure must be lesser than the inflation pressure.", refusal(Sub() form.StabilisePressure = 1800))
            Assert.Contains("The test pressure must be lesser than stabilise pressure.", refusal(Sub() form.TestPressure = 1720))
            Assert.Contains("The pass/fail limit must be lesser than the test pressure.", refusal(Sub() form.PassFailLimit = 1700))
            Assert.Contains("Please specify a parametername.", refusal(Sub() form.CustomName = ""))
            Assert.Contains("Parametername cannot contain an '-'", refusal(Sub() form.CustomName = "Site-7"))
            ' After five refused applies the form is still open, not disposed.
            Assert.False(form.IsDisposed)
        End Using
    End Sub

    <Fact>
    Public Sub PressuresConvertAndClampInTheFormsUnits()
        Using form As New CustomParametersForm
            ' Reads the control itself, which shows the value in the form's current unit.
            Dim shown As Func(Of Decimal) = Function() CType(GetPrivate(form, "nudInflationPressure"), NumericUpDown).Value
            ' kPa are kept in hundredths.
            form.Units = 1
            form.InflationPressure = 1250
            ' 1250 Pa divided by 100 is shown as 12.5.
            Assert.Equal(12.5D, shown())
            Assert.Equal(1250, form.InflationPressure)
            form.InflationPressure = 3000
            ' At the kPa index, 3000 is clamped to 2500, which is 25 shown.
            Assert.Equal(2500, form.InflationPressure)
            ' Inches of water are kept in tenths.
            form.Units = 2
            form.InflationPressure = 1234
            Assert.Equal(123.4D, shown())
            ' 1234 comes back unchanged from the value shown as 123.4.
            Assert.Equal(1234, form.InflationPressure)
            ' Times are shown in whole minutes.
            form.StabiliseTime = 150
            ' 150 seconds is 2.5 minutes; it comes back as 2 minutes, which is 120 seconds.
            Assert.Equal(120, form.StabiliseTime)
        End Using
    End Sub

End Class
