Imports System.Threading

''' <summary>
''' The rules a suit test rests on: the Driver's exchange with the tester, DataStore rows and
''' Parameter checks.
''' </summary>
Public Class RulesTests

    ''' <summary>
    ''' Each driver test expects exactly one device to be reported and opens the first one.
    ''' </summary>
    Private Shared Function OpenDriver() As Driver
        Dim driver As New Driver
        Assert.Equal(1UI, driver.NumDevices)
        Assert.True(driver.Open(0))
        Return driver
    End Function

    ''' <summary>
    ''' Starts a test through the driver's timer and waits for the tester's test stage.
    ''' </summary>
    Private Shared Sub StartTesting(ByVal driver As Driver)
        ' The tester reaches its test mode some time after the start, so the mode is polled every
        ' 20 ms for up to ten seconds; on timeout the loop just ends and the caller's assertions
        ' fail.
        driver.DoStartTest(0, True)
        Dim deadline As DateTime = DateTime.Now.AddSeconds(10)
        While driver.GetMode(0, False) <> Driver.TEST_MODES.testing AndAlso DateTime.Now < deadline
            Thread.Sleep(20)
        End While
    End Sub

    <Fact>
    Public Sub RepliesAreFoundAmongTheSamplesTheTesterSends()
        UseTester(sampleMs:=5)
        Dim driver As Driver = OpenDriver()
        Try
            StartTesting(driver)
            ' A sample byte arrives every 5 ms, so each reply comes with samples around it.
            For i As Integer = 1 To 5
                ' A reply confused with a sample, or a sample confused with a reply, would give a
                ' pressure outside this range or a mode other than testing.
                Assert.InRange(driver.ReadPressure(0), 1200.0F, 1650.0F)
                Assert.Equal(Driver.TEST_MODES.testing, driver.GetMode(0, False))
            Next
            ' The abort leaves the tester idle as soon as DoAbort returns, with no wait before the
            ' check.
            driver.DoAbort(0)
            Assert.Equal(Driver.TEST_MODES.idle, driver.GetMode(0, False))
        Finally
            driver.Close()
        End Try
    End Sub

    <Fact>
    Public Sub ATesterThatDoesNotAnswerFailsTheReadAfterItsRetries()
        ' silentAfter 0 makes the tester answer nothing from the start.
        UseTester(sampleMs:=5, silentAfter:=0)
        Dim driver As Driver = OpenDriver()
        Dim errors As New List(Of String)
        AddHandler driver.adviseDriverError, Sub(sender, message) errors.Add(message)
        Try
            driver.DoStartTest(0, True)
            ' The second's pause lets the driver's timer send the start before the read begins.
            Thread.Sleep(1000)
            Dim started As DateTime = DateTime.Now
            Assert.Equal(-1.0F, driver.ReadPressure(0))
            ' Across its retries the read waits at least two seconds before giving up and
            ' returning -1.
            Assert.True(DateTime.Now - started >= TimeSpan.FromSeconds(2))
            Assert.Equal(Driver.TEST_MODES.error, driver.GetMode(0, False))
            ' The error event fires twice with the same text, and afterwards the mode reads as
            ' error.
            Assert.Equal({"The tester did not answer the command.", "The tester did not answer the command."}, errors)
        Finally
            driver.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Made on a thread that has ended, so no stack slot keeps it from the collector.
    ''' </summary>
    Private Shared Sub MakeAndDropADriver()
        Dim maker As New Thread(Sub()
                                    Dim unused As New Driver
                                End Sub)
        maker.Start()
        maker.Join()
    End Sub

    <Fact>
    Public Sub ADriverMadeOrFinalizedBesideAnOpenTesterLeavesItOpen()
        UseTester()
        Dim driver As Driver = OpenDriver()
        Try
            MakeAndDropADriver()
            ' Collect and WaitForPendingFinalizers make the dropped driver's finalizer run now;
            ' the open driver must still report its mode afterwards.
            GC.Collect()
            GC.WaitForPendingFinalizers()
            Assert.Equal(Driver.TEST_MODES.idle, driver.GetMode(0, False))
        Finally
            driver.Close()
        End Try
    End Sub

    <Fact>
    Public Sub ReadsBesideTheReadThreadNeverWaitForEachOther()
        UseTester()
        Dim serial As String = Nothing
        ' The device's serial number is looked up and the port opened by it directly, without a
        ' Driver.
        Seldevio.FTDI232.FTDI232Driver.NumberOfDevices(0UI)
        Seldevio.FTDI232.FTDI232Driver.DeviceInfo(0, serial, Seldevio.FTDI232.FTDI232Driver.DEVICE_INFO.SERIAL_NUMBER)
        Dim port As New Seldevio.FTDI232.FTDI232Driver
        Assert.True(port.Open(serial, Seldevio.FTDI232.FTDI232Driver.DEVICE_INFO.SERIAL_NUMBER))
        ' Turns on the port's own read thread with a 1024-byte buffer, so the test thread's
        ' ReadBytes calls run beside it.
        port.SetReadThread(True, 1024)
        Dim reader As New Thread(Sub()
                                     Dim buffer(9) As Byte
                                     Dim deadline As DateTime = DateTime.Now.AddSeconds(2)
                                     While DateTime.Now < deadline
                                         port.ReadBytes(buffer)
                                     End While
                                 End Sub)
        ' The background flag keeps a stuck reader from holding the process open.
        reader.IsBackground = True
        reader.Start()
        ' The reader stops itself after two seconds; reads that blocked each other would push it
        ' past the ten-second Join, which then returns False.
        Dim finished As Boolean = reader.Join(10000)
        ' The read thread is stopped before the port is closed.
        port.SetReadThread(False, 0)
        port.Close()
        Assert.True(finished)
    End Sub

    <Fact>
    Public Sub DataStoreKeepsCommittedRowsInOrderAndFindsThemAfterARehash()
        Dim pressure As New Parameter("Pressure", Parameter.DataTypes.Single)
        ' Made last, so it holds the newest hash.
        Dim limit As New Parameter("Limit", Parameter.DataTypes.Single)
        Dim parameters As New ParameterSet("set")
        parameters.AddParameter(pressure)
        parameters.AddParameter(limit)
        Dim store As New DataStore("store")
        Assert.Equal(0, store.NumReadings)
        store.AddParameter(pressure)
        store.AddParameter(limit)
        ' limit is set once and copied into every row.
        limit.Value = 1350.0F
        For Each reading As Single In {1650.0F, 1640.5F}
            pressure.Value = reading
            store.CreateNewRow()
            store.SetValue(pressure)
            store.SetValue(limit)
            store.CommitDataRow()
        Next
        ' A row that is never committed is not a reading.
        store.CreateNewRow()
        ' Only the two committed rows count.
        Assert.Equal(2, store.NumReadings)

        ' After the lookup is rebuilt from the set, values must still be found by the same
        ' parameter objects and row indexes.
        store.RehashParameters(parameters)
        Assert.Equal(1650.0F, CSng(store.GetValue(pressure, 0)))
        Assert.Equal(1640.5F, CSng(store.GetValue(pressure, 1)))
        Assert.Equal(1350.0F, CSng(store.GetValue(limit, 1)))
    End Sub

    <Fact>
    Public Sub AParameterRefusesOtherTypesAndAlarmsBelowItsLowLimitOnlyWhenAllowed()
        Dim pressure As New Parameter("Pressure", Parameter.DataTypes.Single)
        ' 1650 is an Integer and 1350.0R a Double, so both are refused by a Single parameter.
        Assert.Throws(Of ArgumentException)(Sub() pressure.Value = 1650)
        Assert.Throws(Of ArgumentException)(Sub() pressure.AlarmLow = 1350.0R)
        pressure.AlarmLow = 1350.0F
        pressure.Value = 1300.0F
        ' The value is below the alarm level, but no alarm is raised while AlarmAllowed is False.
        Assert.False(pressure.AlarmActive)

        pressure.AlarmAllowed = True
        ' Allowing the alarm raises it at once for the current value, with no new Value set.
        Assert.True(pressure.AlarmActive)
        pressure.CancelAlarm()
        Assert.True(pressure.AlarmCancelled)
        ' A value above the alarm level clears the alarm and the cancelled flag together.
        pressure.Value = 1400.0F
        Assert.False(pressure.AlarmActive)
        Assert.False(pressure.AlarmCancelled)
        pressure.Value = Single.NaN
        ' NaN compares false with the alarm level, so it never raises the alarm.
        Assert.False(pressure.AlarmActive)
    End Sub

End Class
