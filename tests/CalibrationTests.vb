''' <summary>
''' Job 10: calibration mode through CalibrationForm, and the Driver's set commands underneath.
''' </summary>
Public Class CalibrationTests

    ''' <summary>
    ''' Starts calibration mode as the command line does and opens the tester with take-reading.
    ''' </summary>
    Private Shared Function OpenCalibration(ByVal main As MainForm) As CalibrationForm
        ' The switch in the constructor arguments set Calibrating, so CheckDevices opens
        ' CalibrationForm rather than reporting a missing tester.
        Assert.True(main.Calibrating)
        ' Shown before CheckDevices, in the same order MainClass uses.
        main.Show()
        main.CheckDevices()
        ' Single fails unless CheckDevices opened exactly one calibration form.
        Dim calibration As CalibrationForm = main.MdiChildren.OfType(Of CalibrationForm).Single()
        CallPrivate(calibration, "bTakeReading_Click", calibration, EventArgs.Empty)
        ' MainForm uses NumChannels above zero as its test for an open tester.
        Assert.True(main.driver.NumChannels > 0)
        Return calibration
    End Function

    Private Shared Function DetailsLine(ByVal main As MainForm, ByVal label As String) As String
        ' Fails unless exactly one tester details window is open; label names the private control.
        Return CType(GetPrivate(main.MdiChildren.OfType(Of TesterInfoForm).Single(), label), Label).Text
    End Function

    <Fact>
    Public Sub ASerialNumberAndTodaysDateReachTheTesterAndTheDetails()
        UseTester()
        Using main As New MainForm({MainForm.CALIBRATE_SWITCH})
            Dim calibration As CalibrationForm = OpenCalibration(main)
            Try
                ' 4242 is hex 1092: its low byte is above 127.
                CType(GetPrivate(calibration, "nudSerial"), NumericUpDown).Value = 4242
                CallPrivate(calibration, "bSetSerial_Click", calibration, EventArgs.Empty)
                ' The serial number is checked on the driver and also on the details window that
                ' stands beside the form.
                Assert.Equal(4242, main.driver.SerialNumber)
                Assert.Equal("Serial No.: 4242", DetailsLine(main, "lblSNo"))

                CallPrivate(calibration, "bSetCalDate_Click", calibration, EventArgs.Empty)
                Assert.Equal(DateTime.Today, main.driver.CalDate)
                ' The details window shows the date as "MMM-dd-yyyy", a different layout from
                ' DEVICE_DATE_FORMAT.
                Assert.Equal("Calibration Date: " & DateTime.Today.ToString("MMM-dd-yyyy"), DetailsLine(main, "lblCalDate"))
            Finally
                ' Puts back serial 1001, the same value the last test restores.
                main.driver.DoSetSerialNumber(1001)
            End Try

            ' The form stays open while the tester is; copy closes the tester.
            calibration.Close()
            Assert.False(calibration.IsDisposed)
            CallPrivate(calibration, "bCopy_Click", calibration, EventArgs.Empty)
            ' No channels means copy closed the tester, so the second Close below is allowed to
            ' dispose the form.
            Assert.Equal(0, main.driver.NumChannels)
            calibration.Close()
            Assert.True(calibration.IsDisposed)
        End Using
    End Sub

    <Fact>
    Public Sub CalibrateRunsUntilTheTesterEndsAndThenDatesTheCalibration()
        UseTester()
        Using main As New MainForm({MainForm.CALIBRATE_SWITCH})
            Dim calibration As CalibrationForm = OpenCalibration(main)
            ' An earlier date is set first, so a CalDate of today afterwards shows that
            ' calibration wrote it.
            main.driver.DoSetCalDate(New DateTime(2026, 1, 1))
            CallPrivate(calibration, "bCalibrate_Click", calibration, EventArgs.Empty)
            Assert.True(CBool(GetPrivate(calibration, "_CALIBRATING")))
            ' Pumps the message loop until _CALIBRATING clears, giving up at the given limit.
            Assert.True(PumpUntil(Function() Not CBool(GetPrivate(calibration, "_CALIBRATING")), 10))
            Assert.Equal(DateTime.Today, main.driver.CalDate)
            ' The tester stays open after calibrating, so the test closes it itself.
            Assert.True(CBool(GetPrivate(calibration, "_DEVICE_OPEN")))
            main.CloseDevice()
        End Using
    End Sub

    <Fact>
    Public Sub TheSerialNumberGoesAsTwoBytesTheDateAsDdMMMyyAndARefusalChangesNothing()
        UseTester()
        Dim driver As New Driver
        ' NumDevices is unsigned, hence 1UI; exactly one tester must be present.
        Assert.Equal(1UI, driver.NumDevices)
        Assert.True(driver.Open(0))
        Try
            ' 70000 keeps its low 16 bits: 4464.
            Assert.True(driver.DoSetSerialNumber(70000))
            ' 70000 is 65536 + 4464, so only the part above 16 bits is lost.
            Assert.Equal(4464, driver.SerialNumber)
            ' 65536 goes out as two zero bytes, which the tester refuses.
            Assert.False(driver.DoSetSerialNumber(65536))
            ' After the refusal, the driver still reports the last accepted number.
            Assert.Equal(4464, driver.SerialNumber)

            Assert.True(driver.DoSetCalDate(New DateTime(2027, 2, 5, 14, 30, 0)))
            ' The time of day is dropped; only the date comes back.
            Assert.Equal(New DateTime(2027, 2, 5), driver.CalDate)
        Finally
            ' Restores the serial and date that the other tests expect, then closes the tester.
            driver.DoSetSerialNumber(1001)
            driver.DoSetCalDate(New DateTime(2026, 1, 1))
            driver.Close()
        End Try
    End Sub

End Class
