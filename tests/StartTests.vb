''' <summary>
''' Job 1 (start) and job 2 (tester details), and the Driver's configuration read underneath.
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub StartOpensTheTesterAndShowsItsDetails()
        UseTester(channels:=2)
        Using main As New MainForm(New String() {}), answers As New ModalAnswers(DialogResult.OK)
            ' OpenDevice comes before Show, and CheckDevices must then raise no message while a
            ' tester is present.
            Assert.True(main.OpenDevice())
            main.Show()
            main.CheckDevices()
            Assert.Empty(answers.Seen)

            ' The click handler is private, so it is called by reflection; it opens the details as
            ' an MDI child window.
            CallPrivate(main, "menuToolsTesterDetails_Click", main, EventArgs.Empty)
            Dim details As TesterInfoForm = main.MdiChildren.OfType(Of TesterInfoForm).Single()
            Assert.Equal("No. of Channels: 2", CType(GetPrivate(details, "lblNumChannels"), Label).Text)
            ' The label follows the driver's StandardName, whatever standard the tester reports.
            Assert.Equal("Standard: " & main.driver.StandardName, CType(GetPrivate(details, "lblStandard"), Label).Text)
            Assert.Equal("Max. Pressure: 1800", CType(GetPrivate(details, "lblMaxP"), Label).Text)
            main.CloseDevice()
        End Using
    End Sub

    <Fact>
    Public Sub TheSplashClosesAfterAPeriodThatIsNoMultipleOfFifty()
        UseTester(testers:=0)
        ' In calibration mode the splash leaves the tester alone.
        Using main As New MainForm({MainForm.CALIBRATE_SWITCH}), answers As New ModalAnswers(DialogResult.OK)
            Dim splash As New AboutForm(main)
            ' 1030 is 30 more than a multiple of fifty, so the splash must close even when its
            ' period does not divide evenly.
            splash.showPeriod = 1030
            splash.Show()
            ' Raised by a window manager when the splash gets the focus.
            CallPrivate(splash, "AboutForm_Activated", splash, EventArgs.Empty)
            ' Messages are pumped for up to ten seconds until the splash has closed itself.
            Assert.True(PumpUntil(Function() splash.IsDisposed, 10))
            Assert.Empty(answers.Seen)
        End Using
    End Sub

    <Fact>
    Public Sub StartWithoutTesterSaysSo()
        UseTester(testers:=0)
        Using main As New MainForm(New String() {}), answers As New ModalAnswers(DialogResult.OK)
            ' Without a tester OpenDevice returns False, and CheckDevices then shows the message.
            Assert.False(main.OpenDevice())
            main.Show()
            main.CheckDevices()
            Assert.Contains(answers.Seen, Function(text) text.Contains("No Suitcheck tester was found"))
        End Using
    End Sub

    <Fact>
    Public Sub DriverReadsTheConfigurationAndARefusedSettingChangesNothing()
        UseTester()
        Dim driver As New Driver
        Assert.Equal(1UI, driver.NumDevices)
        Assert.True(driver.Open(0))
        Try
            ' These values are read from the tester's configuration when the device opens.
            Assert.Equal(1, driver.NumChannels)
            Assert.False(driver.TestChannelAvailableB)
            Assert.Equal("Pa", driver.UnitsString)
            Assert.Equal(1350.0F, driver.LimPressure)
            Assert.Equal(360, driver.MaxSamples)
            Assert.True(driver.SerialNumber > 0)
            Assert.NotEqual(DateTime.MinValue, driver.CalDate)
            ' Units code 7 does not exist: the tester answers "refused".
            Assert.False(driver.DoSetUnits(7))
            ' The refused setting leaves the units as they were.
            Assert.Equal("Pa", driver.UnitsString)
        Finally
            driver.Close()
        End Try
        ' Close resets the channel count to 0 and the standard name to an empty string.
        Assert.Equal(0, driver.NumChannels)
        Assert.Equal("", driver.StandardName)
    End Sub

End Class
