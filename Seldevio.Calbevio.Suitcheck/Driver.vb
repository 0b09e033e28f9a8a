' Drives a tester with one or two test channels over an FTDI USB serial link. NumDevices scans for
' devices with the tester's description and lists their serial numbers; Open has to come after it,
' and it opens the chosen serial number, aborts both channels, caches the tester's fixed
' parameters through CrossChannelParams and starts a 100 ms timer. Each command is a command byte
' plus a payload, and the reply echoes that byte. Every exchange goes through GetData, which holds
' exchangeLock, pauses polling, retries for up to two seconds and raises adviseDriverError on
' failure. The timer thread treats waiting input as a sign of activity, runs the abort, start and
' mode-read requests that public methods leave as flags, and raises a seconds tick while no
' channel is under test; Close reverses Open and clears every cached value.
Imports System.Globalization
Imports System.Runtime.InteropServices

Imports Seldevio.FTDI232


''' <summary>
''' Each instance drives at most one tester at a time: portName holds the serial number it opened,
''' or an empty string when closed, and Close checks it to decide whether there is anything to undo.
''' </summary>
Public Class Driver

        '*************************** FTDI SECTION ***************************
        Private Const FTDI_DESCRIPTION As String = "Suitcheck Tester"
        ' Culture of the tester's seven-character calibration date (ddMMMyy, English months).
        Private Const STR_CONVERSION_CULTUREINFO As String = "en-GB"
        Private Const STR_LONGDATE As String = "dd/MM/yyyy HH:mm:ss.fff"
        Private Const STR_SHORT_TIME_FORMAT As String = "HH:mm:ss:ff"
        ' Messages passed to adviseDriverError and thrown.
        Private Const STR_FTDI_ERROR As String = "The USB driver reported an error."
        Private Const STR_FTDI_DATA_LOSS As String = "The tester has sent no data for 30 seconds."
        Private Const STR_FTDI_RECEIVE_RETRY As String = "The tester did not answer the command."
        Private Const COMMAND_NOT_PROCESSED As String = "The tester did not process the command."
        Private Const CALL_NO_DEVICE_PRESENT As String = "No Suitcheck tester is present."
        Private Const EV_HNDL_NOT_DEFD As String = "No handler is attached to adviseDataAvailable."
        ' Console trace lines.
        Private Const STR_TEST_STARTED As String = "Test started"
        Private Const STR_TEST_ABORTED As String = "Test aborted on channel "
        Private Const STR_CALL_START_TEST_CH_A As String = "Timer: start test channel A"
        Private Const STR_CALL_START_TEST_CH_B As String = "Timer: start test channel B"
        Private Const STR_CALL_ABORT_CH_A_TEST As String = "Timer: abort channel A"
        Private Const STR_CALL_ABORT_CH_B_TEST As String = "Timer: abort channel B"
        Private Const STR_RETURNED_FROM_CHA As String = "Timer: returned from channel A"
        Private Const STR_RETURNED_FROM_CHB As String = "Timer: returned from channel B"
        Private Const STR_RETURNED_FROM_ABORT_CH_A As String = "Timer: returned from abort channel A"
        Private Const STR_RETURNED_FROM_ABORT_CH_B As String = "Timer: returned from abort channel B"
        Private Const STR_RETURNED_FROM_START_CH_A As String = "Timer: returned from start channel A"
        Private Const STR_RETURNED_FROM_START_CH_B As String = "Timer: returned from start channel B"
        Private Const STR_CALL_GET_MODE_CH_A As String = "Timer: read mode channel A"
        Private Const STR_CALL_GET_MODE_CH_B As String = "Timer: read mode channel B"
        Private Const STR_RETURNED_FROM_MODE_CH_A As String = "Timer: returned from mode channel A"
        Private Const STR_RETURNED_FROM_MODE_CH_B As String = "Timer: returned from mode channel B"
        Private Const STR_TIMER_SECONDS_TICK As String = "Timer: seconds tick"
        ' FTDI Commands
        Private Enum COMMANDS As Integer
            ''' <summary>
            ''' Each value goes out as the first byte of a command, and the tester's reply starts
            ''' with the same value. GetData searches for that echo when it reads more bytes than
            ''' expected, and DoSetCustomParameters also checks it. For the set, start, abort and
            ''' calibrate commands, the second reply byte is 1 on acknowledgement.
            ''' </summary>
            CMD_HW_VER = 0
            CMD_SW_VER = 1
            CMD_NUM_CHANNELS = 2
            CMD_GET_MODE = 3
            CMD_GET_PRESSURE = 4
            CMD_GET_RESULT = 5
            CMD_GET_CAL_DATE = 6
            CMD_GET_SERIAL_NUM = 7
            CMD_MAX_PRESSURE = 8
            CMD_MIN_PRESSURE = 9
            CMD_LIM_PRESSURE = 10
            CMD_STD_STRING = 11
            CMD_UNITS_STRING = 12
            CMD_CALIBRATE = 13
            CMD_SET_CAL_DATE = 14
            CMD_SET_SERIAL_NUM = 15
            CMD_ABORT = 16
            CMD_SET_STANDARD = 17
            CMD_SET_UNITS = 18
            CMD_DECIMAL_PLACES = 19

            CMD_START_TEST = 20

            CMD_MAX_SAMPLES = 21
            CMD_GET_MAX_STAB_SECS = 22
            CMD_GET_STAB_SECS = 23
            CMD_SET_CUSTOM_PARAMS = 24
            CMD_GET_CUSTOM_PARAMS = 25
        End Enum

        ''' <summary>
        ''' Used as the fixed wait after sending and as the further wait for the reply, in
        ''' milliseconds, and as the minimum receive buffer size in GetData.
        ''' </summary>
        Private Const INT_USB_DELAY As Integer = 50
        ''' <summary>
        ''' Number of send-and-wait tries in one round of GetData. Rounds repeat until a reply is
        ''' accepted or two seconds have passed since the exchange began, so a tester that stays
        ''' silent can receive the same command more than three times.
        ''' </summary>
        Private Const INT_USB_RETRY As Integer = 3

        ''' <summary>
        ''' GetMode casts the tester's reply byte straight to this type, so the numbered values have
        ''' to match the tester's own mode codes, and a byte with no member passes through unnamed.
        ''' GetMode returns error for a failed read or an invalid channel. The aliases share values,
        ''' so complete, TEST_FS and CalibrateEnd compare equal.
        ''' </summary>
        Public Enum TEST_MODES As Integer
            [error] = -1
            idle = 0
            inflate_fast = 1
            inflate_slow = 2
            stabilising = 3
            prep_test = 4
            testing = 5
            complete = 6
            begin_test = 7
            calibrating = 8
            ' The names the forms use for the same stages.
            TEST_NONE = idle
            TEST_RAW_START_PULSE = begin_test
            TEST_RAW_PULSE = inflate_fast
            TEST_LS = inflate_slow
            TEST_RAW_STABILISATION = stabilising
            TEST_RAW_MONITOR = prep_test
            TEST_SUIT = testing
            TEST_FS = complete
            CalibrateEnd = complete
        End Enum

        Public Delegate Sub DataAvailableHandler(ByVal sender As Object, _
                                        ByVal numReadings As UInt32)

        ''' <summary>
        ''' Raised by OnData_BytesAvailable, on whatever thread the FTDI read thread calls it from,
        ''' each time the buffer set up by ActivateDataAvailable is full; numReadings is then the
        ''' buffer length in bytes.
        ''' </summary>
        Public Event adviseDataAvailable As DataAvailableHandler


        ''' <summary>
        ''' Shared by all instances: Open adds the serial number it opens before knowing whether the
        ''' open succeeds, and Close removes it.
        ''' </summary>
        Private Shared devices As New ArrayList(1)
        ''' <summary>
        ''' Serial numbers found by the last read of NumDevices, in discovery order; Open and
        ''' GetDevice use their devNum as an index into this list.
        ''' </summary>
        Private myDevices As New ArrayList(1)

        ' Windows Events
        Public Delegate Sub TimerTickHandler(ByVal sender As Object)
        ''' <summary>
        ''' Raised from the timer's Elapsed callback, which System.Timers.Timer runs on a
        ''' thread-pool thread, so handlers that update forms have to marshal to the UI thread
        ''' themselves. The same holds for the other two events here whenever the timer raises them.
        ''' </summary>
        Public Event adviseTimerTick As TimerTickHandler
        Public Delegate Sub TimerSecondsTickHandler(ByVal sender As Object)
        ''' <summary>
        ''' Raised about once a second, after ten counted 100 ms ticks, and only while no channel is
        ''' under test.
        ''' </summary>
        Public Event adviseTimerSecondsTick As TimerSecondsTickHandler
        Public Delegate Sub DriverErrorHandler(ByVal sender As Object, ByVal message As String)
        ''' <summary>
        ''' Raised by GetData on whichever thread made the call, and by the timer for driver errors
        ''' and data loss; the message is one of the constants above.
        ''' </summary>
        Public Event adviseDriverError As DriverErrorHandler

        ' Instantiate the FTDI232Driver object
        Private ftdiDriver As New FTDI232Driver
        Private portName As String = ""
        ''' <summary>
        ''' Buffer filled by OnData_BytesAvailable while the read-thread watch is active. Its length
        ''' is the byte count given to ActivateDataAvailable, and numDataAvailable counts how much
        ''' of it holds data.
        ''' </summary>
        Private byteData() As Byte
        Private numDataAvailable As UInt32
        ''' <summary>
        ''' True between ActivateDataAvailable and DeactivateDataAvailable. It keeps the handler
        ''' from being added twice and lets Close call DeactivateDataAvailable unconditionally.
        ''' </summary>
        Private watchEventSet As Boolean
        ''' <summary>
        ''' Channels with a test in progress as far as the driver knows, indexed by channel. A
        ''' successful start, or DoStartTest with startTester False, sets an entry; an abort, a
        ''' complete mode from GetMode, and Close clear it. Polling is turned off when the last
        ''' entry in use becomes false.
        ''' </summary>
        Private testChannel() As Boolean = {False, False}
        ''' <summary>
        ''' Channels reserved by callers through DoCaptureChannel, kept separate from testChannel.
        ''' On a one-channel tester, CrossChannelParams sets the second entry, so
        ''' TestChannelAvailableB reports false.
        ''' </summary>
        Private started() As Boolean = {False, False}
        Private dataTimer As System.Timers.Timer
        ''' <summary>
        ''' Set and checked only by OnData_Timed, so an Elapsed callback that starts while an
        ''' earlier one still holds it skips polling and deferred requests. Close clears it so the
        ''' next tester starts free.
        ''' </summary>
        Private ftdiBusy As Boolean
        ''' <summary>
        ''' Held by GetData for one command and its reply, so the UI thread and the timer thread never
        ''' exchange with the tester at the same time. The writes that turn polling on or off for a
        ''' test hold it too, so none falls between an exchange's pause and restore of polling.
        ''' </summary>
        Private ReadOnly exchangeLock As New Object
        Private m_numChannels As Integer
        Private m_maxSamples As Integer
        Private m_maxStabiliseSeconds As Integer
        Private m_calDate As Date
        Private m_serialNumber As Integer
        Private m_standardName As String
        Private m_unitsString As String
        Private m_maxPressure As Single
        Private m_minPressure As Single
        Private m_limPressure As Single
        Private m_decimalPlaces As Integer
        Private m_hwVersion As Integer
        Private m_swVersion As Integer
        ''' <summary>
        ''' Polling switch read by OnData_Timed, separate from dataTimer.Enabled: the timer fires
        ''' from Open to Close, but waiting input is checked only while this is true. It is set when
        ''' a test starts, cleared when no channel is left under test, and cleared by GetData for
        ''' the length of an exchange.
        ''' </summary>
        Private m_timerActive As Boolean
        ''' <summary>
        ''' Requests left by DoStartTest and DoAbort for the timer thread, one pair per channel. The
        ''' tick that acts on a flag clears it, and a tick handles only one request.
        ''' </summary>
        Private m_startTimerA As Boolean
        Private m_startTimerB As Boolean
        Private m_abortTesterA As Boolean
        Private m_abortTesterB As Boolean
        ''' <summary>
        ''' Time of the last sign of activity: waiting input seen by the timer, or the start of a
        ''' test. The timer raises a data-loss error when polling finds this more than 30 seconds
        ''' old.
        ''' </summary>
        Private lastDataTime As System.DateTime
        ''' <summary>
        ''' Last mode read for each channel, returned at once by an asynchronous GetMode while a
        ''' test runs. Each starts as idle, the zero value, and is replaced by every successful read
        ''' of that channel.
        ''' </summary>
        Private m_modeA As TEST_MODES
        Private m_modeB As TEST_MODES
        ''' <summary>
        ''' Set by an asynchronous GetMode during a test, and cleared by the tick that reads the
        ''' mode.
        ''' </summary>
        Private m_modeReadPendingA As Boolean
        Private m_modeReadPendingB As Boolean
        ''' <summary>
        ''' Counts timer ticks toward the ten that make one seconds tick. It is not reset when a
        ''' test starts, so counting resumes where it stopped.
        ''' </summary>
        Private secondsTickCount As Integer

#Region "Public Functions"


    ''' <summary>
    ''' The timer is created disabled with a 100 ms interval and is enabled only by ChannelParams at
    ''' the end of a successful Open; nothing here touches the USB driver.
    ''' </summary>
    Public Sub New()

    ' Timer code here.
    Me.dataTimer = New System.Timers.Timer(100)
        ' Disable the data timer.
    Me.dataTimer.Enabled = False
    ' Hook the data timer event.
    AddHandler Me.dataTimer.Elapsed, AddressOf Me.OnData_Timed

    End Sub
    ''' <summary>
    ''' Lets an instance that was never closed still release its port when it is collected. Close
    ''' does nothing when no port is recorded, so an explicit Close followed by finalisation does
    ''' not repeat the work.
    ''' </summary>
    Protected Overrides Sub Finalize()
        Close()
    End Sub

    Private Sub OnData_Timed(ByVal source As Object, ByVal e As System.Timers.ElapsedEventArgs)
        ' If the FTDI device has not been initialised yet then skip the polling.
        ' If the previous call to this function is not completed then skip the polling.
        If (m_timerActive = True) AndAlso (ftdiBusy = False) Then
            ftdiBusy = True
            System.Console.WriteLine(ftdiDriver.NumInBytes.ToString + " Timer event (" + System.DateTime.Now.ToString(STR_LONGDATE) + ")")
            ' Waiting input counts only as activity: both FTDI buffers are purged rather than
            ' read, so tick handlers learn that data came but not what it was. With no tick
            ' handler attached, nothing is purged and lastDataTime is not moved, so the data-loss
            ' error follows after 30 seconds.
            If (ftdiDriver.NumInBytes >= 1) AndAlso (adviseTimerTickEvent IsNot Nothing) Then
                ftdiDriver.PurgeIO(FTDI232Driver.PURGE.PURGE_BOTH)
                lastDataTime = DateTime.Now
                RaiseEvent adviseTimerTick(Me)
            ElseIf ftdiDriver.IsError() Then
                RaiseEvent adviseDriverError(Me, STR_FTDI_ERROR)
            End If

            ' Checked on every polled tick, so once 30 seconds pass without activity the error is
            ' raised again every 100 ms until input arrives or polling stops. For example, a test
            ' started at time zero with a silent tester gives its first data-loss error on the
            ' first polled tick after 30 seconds.
            If (DateTime.Now > lastDataTime.AddSeconds(30)) Then
                RaiseEvent adviseDriverError(Me, STR_FTDI_DATA_LOSS)
            End If
            ftdiBusy = False
        End If

        ' Deferred requests are handled one per tick, in this order: aborts, then starts, then
        ' pending mode reads. Each branch exits, so that tick raises no seconds tick. The tick
        ' holds ftdiBusy while it sends one, so a later tick neither polls nor sends the same
        ' request again before it is done.
        If ftdiBusy = False Then
            ftdiBusy = True
            ' Restart Tester
            If (m_abortTesterA = True) Then
                m_abortTesterA = False
                Console.WriteLine(STR_CALL_START_TEST_CH_A)
                DoAbortTest(0)
                Console.WriteLine(STR_RETURNED_FROM_CHA)
                ftdiBusy = False
                Exit Sub
            ElseIf (m_abortTesterB = True) Then
                m_abortTesterB = False
                Console.WriteLine(STR_CALL_START_TEST_CH_B)
                DoAbortTest(1)
                Console.WriteLine(STR_RETURNED_FROM_CHB)
                ftdiBusy = False
                Exit Sub
            ElseIf (m_startTimerA = True) Then
                Console.WriteLine(STR_CALL_ABORT_CH_A_TEST)
                DoAbortTest(0)
                Console.WriteLine(STR_RETURNED_FROM_ABORT_CH_A)
                m_startTimerA = False
                Console.WriteLine(STR_CALL_START_TEST_CH_A)
                DoStartTestChannel(0)
                Console.WriteLine(STR_RETURNED_FROM_START_CH_A)
                ftdiBusy = False
                Exit Sub
            ElseIf (m_startTimerB = True) Then
                Console.WriteLine(STR_CALL_ABORT_CH_B_TEST)
                DoAbortTest(1)
                Console.WriteLine(STR_RETURNED_FROM_ABORT_CH_B)
                m_startTimerB = False
                Console.WriteLine(STR_CALL_START_TEST_CH_B)
                DoStartTestChannel(1)
                Console.WriteLine(STR_RETURNED_FROM_START_CH_B)
                ftdiBusy = False
                Exit Sub
            ElseIf (m_modeReadPendingA = True) Then
                m_modeReadPendingA = False
                Console.WriteLine(STR_CALL_GET_MODE_CH_A)
                m_modeA = GetMode(0, False)
                Console.WriteLine(STR_RETURNED_FROM_MODE_CH_A)
                ftdiBusy = False
                Exit Sub
            ElseIf (m_modeReadPendingB = True) Then
                m_modeReadPendingB = False
                Console.WriteLine(STR_CALL_GET_MODE_CH_B)
                m_modeB = GetMode(1, False)
                Console.WriteLine(STR_RETURNED_FROM_MODE_CH_B)
                ftdiBusy = False
                Exit Sub
            End If
            ftdiBusy = False
        End If
        ' Reached only on ticks that handled no request. With one channel, only channel A's flag
        ' matters; with two, both must be clear. At 100 ms per tick, the tenth counted tick raises
        ' the event and resets the count, giving about one event a second while idle and none
        ' during a test.
        If (adviseTimerSecondsTickEvent IsNot Nothing) Then
            If ((testChannel(0) = False And m_numChannels = 1) Or _
            (testChannel(0) = False And testChannel(1) = False)) Then
                secondsTickCount = secondsTickCount + 1
                If (secondsTickCount = 10) Then
                    secondsTickCount = 0
                    Console.WriteLine(STR_TIMER_SECONDS_TICK)
                    RaiseEvent adviseTimerSecondsTick(Me)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' devNum indexes the list built by the last NumDevices read, so that property has to be read
    ''' first; an index past its end throws with CALL_NO_DEVICE_PRESENT. Each stage runs only if all
    ''' the stages before it succeeded, in this order: port set-up, aborting both channels, reading
    ''' the cached parameters, then enabling the timer.
    ''' </summary>
    Public Function Open(ByVal devNum As UInt32) As Boolean
        If (devNum >= myDevices.Count) Then
            ' Return an invalid device error.
            ThrowInvalidDeviceException()
        End If

        ' Initialise any variables that require the desired driver state
        ' to be active before initialising.
        portName = CStr(myDevices.Item(devNum))

        devices.Add(portName)

        ' Initialise the FTDI232Driver object
        Dim status As Boolean = False
        status = ftdiDriver.Open(portName, FTDI232Driver.DEVICE_INFO.SERIAL_NUMBER)
        status = status And ftdiDriver.SetBaudRate(FTDI232Driver.BAUD_RATE.FT_BAUD_115200)
        status = status And ftdiDriver.SetDataCharacteristics(FTDI232Driver.WORD_LENGTH.FT_BITS_8, _
                                                         FTDI232Driver.STOP_BITS.FT_STOP_BITS_1, _
                                                         FTDI232Driver.PARITY.FT_PARITY_NONE)
        status = status And ftdiDriver.RS232Power(True)
        status = status And IsOpen()
        ' IdleEvents runs before CrossChannelParams, so the channel count is still unknown and
        ' both channels are aborted whatever the tester has.
        If (status = True) Then
            ' Abort any test in progress on both channels.
            status = status And IdleEvents()
        End If
        If (status = True) Then
            ' Do all the stuff we need to do after power-up.
            status = status And CrossChannelParams()
        End If
        If (status = True) Then
            ' Enable the timer events
            status = status And ChannelParams()
        End If
        ' A tester that fails any stage is closed again.
        If (status = False) Then
            Close()
        End If
        Open = status
    End Function

    ''' <summary>
    ''' Acts only when a port is recorded, so a repeated call, or the finaliser after an explicit
    ''' Close, does nothing. The read thread and timer are stopped and the port closed only if the
    ''' driver still reports it open; the list entry and cached values are cleared in either case.
    ''' </summary>
    Public Sub Close()
            If portName <> "" Then
                If (ftdiDriver.IsOpen()) Then
                ' Disable the data events
                DeactivateDataAvailable()
                dataTimer.Enabled = False
                ftdiDriver.Close()
            End If
            devices.Remove(portName)
            portName = ""
            ' With zero channels, start and capture calls throw, aborts do nothing and GetMode
            ' returns error. No channel stays held or under test, polling stays off and no tick
            ' stays busy, for the next tester opened.
            started = New Boolean() {False, False}
            SyncLock exchangeLock
            testChannel = New Boolean() {False, False}
            m_timerActive = False
            End SyncLock
            ftdiBusy = False
            m_numChannels = 0
            m_maxSamples = 0
            m_maxStabiliseSeconds = 0
            m_serialNumber = 0
            m_calDate = DateTime.MinValue
            m_standardName = ""
            m_unitsString = ""
            m_maxPressure = 0
            m_minPressure = 0
            m_limPressure = 0
            m_decimalPlaces = 0
            m_hwVersion = 0
            m_swVersion = 0

            End If
        End Sub
#End Region

#Region "Mimic Old CheckCardReader Commands"

    ''' <summary>
    ''' The tester sends an integer, high byte first, in bytes 1 and 2, with m_decimalPlaces implied
    ''' decimal digits, and the loop peels those digits off the low end. With 1234 and two places,
    ''' fraction goes to 4 then 34, pressure to 123 then 12, and shift to 100, so 12.34 is returned.
    ''' A failed read skips the loop and returns -1.
    ''' </summary>
    Public Function ReadPressure(ByVal channel As Integer) As Single
        Dim pressure As Integer = -1
        Dim shift As Integer = 1
        Dim fraction As Integer = 0
        Dim dataString As String = ""
        Dim returnBytes(2) As Byte

        dataString += ChrW(channel)

        If (GetData(3, 3, COMMANDS.CMD_GET_PRESSURE, _
            returnBytes, dataString, 0) = True) Then
            pressure = (CInt(returnBytes(1)) << 8) + returnBytes(2)
            For loop1 As Integer = 0 To m_decimalPlaces - 1
                fraction += shift * (pressure Mod 10)
                pressure \= 10
                shift *= 10
            Next loop1
        End If
        ReadPressure = pressure + CSng(fraction) / CSng(shift)
    End Function

    ''' <summary>
    ''' Same two-byte value as ReadPressure, high byte first, with no decimal scaling. A failed read
    ''' returns 0, which cannot be told apart from a real zero.
    ''' </summary>
    Public Function ReadCurrentStabilisationSeconds(ByVal channel As Integer) As Integer
        Dim dataString As String = ""
        Dim returnBytes(2) As Byte
        Dim retVal As Integer = 0

        dataString += ChrW(channel)
        If (GetData(3, 3, _
            COMMANDS.CMD_GET_STAB_SECS, _
            returnBytes, dataString, 0) = True) Then
            retVal = (CInt(returnBytes(1)) << 8) + returnBytes(2)
        End If
        ReadCurrentStabilisationSeconds = retVal
    End Function

    ''' <summary>
    ''' True only when the second reply byte is exactly 1; a failed read and any other byte both
    ''' give False.
    ''' </summary>
    Public Function ReadResult(ByVal channel As Integer) As Boolean
        Dim returnBytes(1) As Byte
        Dim dataString As String = ""
        Dim retVal As Boolean = False

        dataString += ChrW(channel)
        If (GetData(2, 2, COMMANDS.CMD_GET_RESULT, _
                    returnBytes, dataString, 0) = True) Then
            retVal = (returnBytes(1) = 1)
        End If
        ReadResult = retVal
    End Function

    ''' <summary>
    ''' The date goes out as seven characters (two-digit day, three-letter English month
    ''' abbreviation and two-digit year), the form GetCalDate parses back; the time of day is
    ''' dropped. On acknowledgement, CrossChannelParams reads everything again so CalDate reflects
    ''' the tester; that re-read stops at its first failed query and does not affect the return
    ''' value.
    ''' </summary>
    Public Function DoSetCalDate(ByVal newDate As DateTime) As Boolean
        ' Used for setting the calibration date
        ' NOTE: setdate will cause a write to the flash
        Dim myCulture As CultureInfo = New CultureInfo(STR_CONVERSION_CULTUREINFO, True)
        Dim LRB(1) As Byte
        Dim dataString As String
        Dim retData As Boolean = False

        dataString = newDate.ToString("ddMMMyy", myCulture)
        If (GetData(2, 2, COMMANDS.CMD_SET_CAL_DATE, _
            LRB, dataString, 0) = True) Then
            retData = (LRB(1) = 1)
        End If
        If (retData = True) Then
            ' Update variables that are dependant on this call.
            CrossChannelParams()
        End If
        DoSetCalDate = retData
    End Function

    ''' <summary>
    ''' The low 16 bits go out high byte first: 1234 is sent as 4 then 210, since 4 times 256 plus
    ''' 210 is 1234. On acknowledgement, CrossChannelParams re-reads the cached values as in
    ''' DoSetCalDate, and its result is not part of the return value.
    ''' </summary>
    Public Function DoSetSerialNumber(ByVal newSerialNumber As Integer) As Boolean
        ' Used for setting the serial number of the device
        ' NOTE: this will cause a write to the flash
        Dim LRB(1) As Byte
        Dim dataString As String = ""
        Dim retData As Boolean = False

        dataString += ChrW((newSerialNumber >> 8) And &HFF)
        dataString += ChrW(newSerialNumber And &HFF)
        If (GetData(2, 2, COMMANDS.CMD_SET_SERIAL_NUM, _
            LRB, dataString, 0) = True) Then
            retData = (LRB(1) = 1)
        End If
        If (retData = True) Then
            ' Update variables that are dependant on this call.
            CrossChannelParams()
        End If
        DoSetSerialNumber = retData
    End Function

    ''' <summary>
    ''' Sends the calibrate command with no payload and returns the acknowledgement; nothing cached
    ''' is read again afterwards.
    ''' </summary>
    Public Function DoCalibrate() As Boolean
        Dim LRB(1) As Byte
        Dim retData As Boolean = False

        If (GetData(2, 2, COMMANDS.CMD_CALIBRATE, _
            LRB, "", 0) = True) Then
            retData = (LRB(1) = 1)
        End If
        DoCalibrate = retData
    End Function

    ''' <summary>
    ''' Any channel other than 0 or 1 throws, but a valid number at or past the tester's channel
    ''' count is ignored, and that includes any channel while closed. The return is True whenever
    ''' nothing is thrown, including when the abort was only queued or the tester refused it.
    ''' </summary>
    Public Function DoAbort(ByVal channel As Integer) As Boolean
        If ((channel = 0) Or (channel = 1)) Then
            If (channel < m_numChannels) Then
                If (m_numChannels = 1) Then
                    DoAbortTest(channel)
                Else
                    ' On a two-channel tester with a test on either channel, the abort is only
                    ' flagged for the timer thread; with one channel, or with neither channel
                    ' under test, it is sent at once on the calling thread.
                    If ((testChannel(0) = False) And (testChannel(1) = False)) Then
                        DoAbortTest(channel)
                    Else
                        If (channel = 0) Then
                            ' Set flag to abort when current state finished.
                            m_abortTesterA = True
                        Else
                            ' Set flag to abort when current state finished.
                            m_abortTesterB = True
                        End If
                    End If
                End If
            End If
        Else
            Throw New System.Exception("Attempt to abort test on invalid channel number")
        End If
        DoAbort = True
    End Function

    ''' <summary>
    ''' Sends one payload byte. The cached StandardName is not read again here; it changes only on
    ''' the next CrossChannelParams, run by Open, DoSetCalDate or DoSetSerialNumber.
    ''' </summary>
    Public Function DoSetStandard(ByVal newStandard As Integer) As Boolean
        Dim dataString As String = ""
        Dim LRB(1) As Byte
        Dim retData As Boolean = False

        dataString += ChrW(newStandard)
        If (GetData(2, 2, COMMANDS.CMD_SET_STANDARD, _
            LRB, dataString, 0) = True) Then
            retData = (LRB(1) = 1)
        End If
        DoSetStandard = retData
    End Function

    ''' <summary>
    ''' Builds a 46-byte payload: a 13-byte name, fifteen 16-bit values high byte first, then three
    ''' single bytes. Each value keeps only the bits that fit its field, so 70000 sent in a 16-bit
    ''' field arrives as 4464, and -1 arrives as 255 then 255. DoGetCustomParameters reads the same
    ''' layout back.
    ''' </summary>
    Public Function DoSetCustomParameters(ByVal name As String, ByVal max_graph_pa As Integer, ByVal min_graph_pa As Integer, _
                    ByVal max_graph_mbar As Integer, ByVal min_graph_mbar As Integer, _
                    ByVal max_graph_mmh2o As Integer, ByVal min_graph_mmh2o As Integer, _
                    ByVal max_graph_inh2o As Integer, ByVal min_graph_inh2o As Integer, _
                    ByVal limit As Integer, ByVal total_samples As Integer, ByVal fast_fill_pa As Integer, _
                    ByVal slow_fill_pa As Integer, ByVal stabilise_pa As Integer, _
                    ByVal test_pressure_pa As Integer, ByVal stabilise_time_seconds As Integer, _
                    ByVal stabilise_hysteresis_pa As Integer, ByVal stabilise_dwell_seconds As Integer, _
                    ByVal test_deflate_pause_seconds As Integer) As Boolean
        Dim LRB(1) As Byte
        Dim retData As Boolean = False
        Dim dataBytes(45) As Byte
        Dim loopCtr As Integer
        Dim writeIndex As Integer
        Dim loopMax As Integer

        writeIndex = 0
        loopMax = Math.Min(name.Length, 13)
        ' Get sensible string length
        For loopCtr = 0 To loopMax - 1
            dataBytes(writeIndex) = AscW(name(loopCtr))
            writeIndex += 1
        Next
        ' loopCtr continues from where the name loop stopped, so exactly 13 name bytes are
        ' written. A five-character name fills bytes 0 to 4 and zeros bytes 5 to 12, while a name
        ' of 13 or more characters is cut to 13 and has no zero byte after it.
        For loopCtr = loopCtr To 13 - 1
            dataBytes(writeIndex) = 0
            writeIndex += 1
        Next
        dataBytes(writeIndex) = (max_graph_pa >> 8) And &HFF
        writeIndex += 1
        dataBytes(writeIndex) = max_graph_pa And &HFF
        writeIndex += 1
        dataBytes(writeIndex) = (min_graph_pa >> 8) And &HFF
        writeIndex += 1
        dataBytes(writeIndex) = min_graph_pa And &HFF
        writeIndex += 1
        dataBytes(writeIndex) = (max_graph_mbar >> 8) And &HFF
        writeIndex += 1
        dataBytes(writeIndex) = max_graph_mbar And &HFF
        writeIndex += 1
        dataBytes(writeIndex) = (min_graph_mbar >> 8) And &HFF
        writeIndex += 1
        dataBytes(writeIndex) = min_graph_mbar And &HFF
        writeIndex += 1
        dataBytes(writeIndex) = (max_graph_mmh2o >> 8) And &HFF
        writeIndex += 1
        dataBytes(writeIndex) = max_graph_mmh2o And &HFF
        writeIndex += 1
        dataBytes(writeIndex) = (min_graph_mmh2o >> 8) And &HFF
        writeIndex += 1
        dataBytes(writeIndex) = min_graph_mmh2o And &HFF
        writeIndex += 1
        dataBytes(writeIndex) = (max_graph_inh2o >> 8) And &HFF
        writeIndex += 1
        dataBytes(writeIndex) = max_graph_inh2o And &HFF
        writeIndex += 1
        dataBytes(writeIndex) = (min_graph_inh2o >> 8) And &HFF
        writeIndex += 1
        dataBytes(writeIndex) = min_graph_inh2o And &HFF
        writeIndex += 1
        dataBytes(writeIndex) = (limit >> 8) And &HFF
        writeIndex += 1
        dataBytes(writeIndex) = limit And &HFF
        writeIndex += 1
        dataBytes(writeIndex) = (total_samples >> 8) And &HFF
        writeIndex += 1
        dataBytes(writeIndex) = total_samples And &HFF
        writeIndex += 1
        dataBytes(writeIndex) = (fast_fill_pa >> 8) And &HFF
        writeIndex += 1
        dataBytes(writeIndex) = fast_fill_pa And &HFF
        writeIndex += 1
        dataBytes(writeIndex) = (slow_fill_pa >> 8) And &HFF
        writeIndex += 1
        dataBytes(writeIndex) = slow_fill_pa And &HFF
        writeIndex += 1
        dataBytes(writeIndex) = (stabilise_pa >> 8) And &HFF
        writeIndex += 1
        dataBytes(writeIndex) = stabilise_pa And &HFF
        writeIndex += 1
        dataBytes(writeIndex) = (test_pressure_pa >> 8) And &HFF
        writeIndex += 1
        dataBytes(writeIndex) = test_pressure_pa And &HFF
        writeIndex += 1
        dataBytes(writeIndex) = (stabilise_time_seconds >> 8) And &HFF
        writeIndex += 1
        dataBytes(writeIndex) = stabilise_time_seconds And &HFF
        writeIndex += 1
        dataBytes(writeIndex) = stabilise_hysteresis_pa And &HFF
        writeIndex += 1
        dataBytes(writeIndex) = stabilise_dwell_seconds And &HFF
        writeIndex += 1
        dataBytes(writeIndex) = test_deflate_pause_seconds And &HFF
        writeIndex += 1

        ' The byte overload of GetData is used so the payload, including its zero bytes, is passed
        ' to WriteBytes unchanged. Success also requires the reply to echo the command byte, which
        ' the other setters here do not check.
        If (GetData(2, 2, COMMANDS.CMD_SET_CUSTOM_PARAMS, _
            LRB, dataBytes, 0) = True) Then
            retData = (LRB(0) = COMMANDS.CMD_SET_CUSTOM_PARAMS) AndAlso (LRB(1) = 1)
        End If
        DoSetCustomParameters = retData
    End Function
    ''' <summary>
    ''' Every output is set to zero, and name to empty, before the read, so a failed exchange
    ''' returns those defaults together with False. The 47-byte reply is the command echo followed
    ''' by the 46-byte layout that DoSetCustomParameters sends.
    ''' </summary>
    Public Function DoGetCustomParameters(<Out()> ByRef name As String, <Out()> ByRef max_graph_pa As Integer, <Out()> ByRef min_graph_pa As Integer, _
                    <Out()> ByRef max_graph_mbar As Integer, <Out()> ByRef min_graph_mbar As Integer, _
                    <Out()> ByRef max_graph_mmh2o As Integer, <Out()> ByRef min_graph_mmh2o As Integer, _
                    <Out()> ByRef max_graph_inh2o As Integer, <Out()> ByRef min_graph_inh2o As Integer, _
                    <Out()> ByRef limit As Integer, <Out()> ByRef total_samples As Integer, <Out()> ByRef fast_fill_pa As Integer, _
                    <Out()> ByRef slow_fill_pa As Integer, <Out()> ByRef stabilise_pa As Integer, _
                    <Out()> ByRef test_pressure_pa As Integer, <Out()> ByRef stabilise_time_seconds As Integer, _
                    <Out()> ByRef stabilise_hysteresis_pa As Integer, <Out()> ByRef stabilise_dwell_seconds As Integer, _
                    <Out()> ByRef test_deflate_pause_seconds As Integer) As Boolean
        Dim LRB(46) As Byte
        Dim retData As Boolean = False
        Dim dataString As String = ""
        Dim tempChar As Char
        Dim readIndex As Integer

        ' set default values in case there's an error.
        name = ""
        max_graph_pa = 0
        min_graph_pa = 0
        max_graph_mbar = 0
        min_graph_mbar = 0
        max_graph_mmh2o = 0
        min_graph_mmh2o = 0
        max_graph_inh2o = 0
        min_graph_inh2o = 0
        limit = 0
        total_samples = 0
        fast_fill_pa = 0
        slow_fill_pa = 0
        stabilise_pa = 0
        test_pressure_pa = 0
        stabilise_time_seconds = 0
        stabilise_hysteresis_pa = 0
        stabilise_dwell_seconds = 0
        test_deflate_pause_seconds = 0

        If (GetData(47, 47, COMMANDS.CMD_GET_CUSTOM_PARAMS, _
            LRB, dataString, 0) = True) Then
            retData = True
            readIndex = 1 ' Skip over the first command-echo byte.
            Dim nameEnded As Boolean = False
            name = ""
            ' All 13 name bytes are consumed whatever the name's length, so readIndex reaches 14,
            ' the first 16-bit field. Characters after the first zero byte are skipped.
            For loopCtr As Integer = 0 To 12
                tempChar = ChrW(LRB(readIndex))
                readIndex += 1
                If (nameEnded = False) Then
                    If (tempChar <> vbNullChar) Then
                        name += tempChar
                    Else
                        nameEnded = True
                    End If
                End If
            Next
            ' Each field is rebuilt high byte first and never sign-extended, so values read back
            ' in the range 0 to 65535; a -1 written earlier as 255, 255 reads back as 65535.
            max_graph_pa = ((CInt(LRB(readIndex)) << 8) + _
                LRB(readIndex + 1))
            readIndex += 2
            min_graph_pa = ((CInt(LRB(readIndex)) << 8) + _
                LRB(readIndex + 1))
            readIndex += 2
            max_graph_mbar = ((CInt(LRB(readIndex)) << 8) + _
                LRB(readIndex + 1))
            readIndex += 2
            min_graph_mbar = ((CInt(LRB(readIndex)) << 8) + _
                LRB(readIndex + 1))
            readIndex += 2
            max_graph_mmh2o = ((CInt(LRB(readIndex)) << 8) + _
                LRB(readIndex + 1))
            readIndex += 2
            min_graph_mmh2o = ((CInt(LRB(readIndex)) << 8) + _
                LRB(readIndex + 1))
            readIndex += 2
            max_graph_inh2o = ((CInt(LRB(readIndex)) << 8) + _
                LRB(readIndex + 1))
            readIndex += 2
            min_graph_inh2o = ((CInt(LRB(readIndex)) << 8) + _
                LRB(readIndex + 1))
            readIndex += 2
            limit = ((CInt(LRB(readIndex)) << 8) + _
                LRB(readIndex + 1))
            readIndex += 2
            total_samples = ((CInt(LRB(readIndex)) << 8) + _
                LRB(readIndex + 1))
            readIndex += 2
            fast_fill_pa = ((CInt(LRB(readIndex)) << 8) + _
                LRB(readIndex + 1))
            readIndex += 2
            slow_fill_pa = ((CInt(LRB(readIndex)) << 8) + _
                LRB(readIndex + 1))
            readIndex += 2
            stabilise_pa = ((CInt(LRB(readIndex)) << 8) + _
                LRB(readIndex + 1))
            readIndex += 2
            test_pressure_pa = ((CInt(LRB(readIndex)) << 8) + _
                LRB(readIndex + 1))
            readIndex += 2
            stabilise_time_seconds = ((CInt(LRB(readIndex)) << 8) + _
                LRB(readIndex + 1))
            readIndex += 2
            stabilise_hysteresis_pa = LRB(readIndex)
            readIndex += 1
            stabilise_dwell_seconds = LRB(readIndex)
            readIndex += 1
            test_deflate_pause_seconds = LRB(readIndex)
            readIndex += 1
        End If
        DoGetCustomParameters = retData
    End Function

    ''' <summary>
    ''' Sends one payload byte; as with DoSetStandard, the cached UnitsString is not refreshed here.
    ''' </summary>
    Public Function DoSetUnits(ByVal newUnits As Integer) As Boolean
        Dim LRB(1) As Byte
        Dim dataString As String = ""
        Dim retData As Boolean = False

        dataString += ChrW(newUnits)
        If (GetData(2, 2, COMMANDS.CMD_SET_UNITS, _
            LRB, dataString, 0) = True) Then
            retData = (LRB(1) = 1)
        End If
        DoSetUnits = retData
    End Function

    ''' <summary>
    ''' With startTester True, the start is only queued: a later tick aborts the channel and sends
    ''' the start, and DoStartTestChannel marks the channel under test once the tester acknowledges.
    ''' So True here means the request was accepted, not that a test began. With False, no command
    ''' is sent; the channel is marked under test at once, polling is turned on and the data-loss
    ''' clock is reset. Unlike DoAbort, a channel past the tester's count throws.
    ''' </summary>
    Public Function DoStartTest(ByVal channel As Integer, ByVal startTester As Boolean) As Boolean
        If ((channel = 0) Or (channel = 1)) Then
            If (channel < m_numChannels) Then
                If (startTester = True) Then
                    If (channel = 0) Then
                        m_startTimerA = True
                    Else
                        m_startTimerB = True
                    End If
                Else
                    Console.WriteLine("Test Started (" + System.DateTime.Now.ToString(STR_SHORT_TIME_FORMAT) + ")")
                    lastDataTime = DateTime.Now
                    SyncLock exchangeLock
                    m_timerActive = True
                    testChannel(channel) = True
                    End SyncLock
                End If
            Else
                Throw New System.Exception("Attempt to start test on invalid channel number")
            End If
        Else
            Throw New System.Exception("Attempt to start test on invalid channel number")
        End If
        DoStartTest = True
    End Function
    ''' <summary>
    ''' Reserves a channel for one caller; a second capture throws until DoReleaseChannel, or
    ''' GetMode seeing complete, clears the reservation. Capturing sends nothing to the tester and
    ''' does not depend on whether a test runs.
    ''' </summary>
    Public Sub DoCaptureChannel(ByVal channel As Integer)
        If (channel = 0) Or (channel = 1) Then
            If (channel < m_numChannels) Then
                If (started(channel) = False) Then
                    started(channel) = True
                Else
                    Throw New System.Exception("Channel already used")
                End If
            Else
                Throw New System.Exception("Attempt to capture an invalid channel number")
            End If
        Else
            Throw New System.Exception("Attempt to capture an invalid channel number")
        End If
    End Sub
    ''' <summary>
    ''' With no tester open, the channel count is zero, so releasing returns quietly instead of
    ''' throwing; releasing a channel that was never captured is allowed.
    ''' </summary>
    Public Sub DoReleaseChannel(ByVal channel As Integer)
        If (m_numChannels = 0) Then
            Exit Sub
        End If
        If (channel = 0) Or (channel = 1) Then
            If (channel < m_numChannels) Then
                started(channel) = False
            Else
                Throw New System.Exception("Attempt to release an invalid channel number")
            End If
        Else
            ' Return an invalid channel error.
            Throw New System.Exception("Attempt to release an invalid channel number")
        End If
    End Sub
    ''' <summary>
    ''' Out-of-range channels, including any channel while closed, return error instead of throwing.
    ''' retMode starts as error, so a failed read returns error and does not release the channel.
    ''' </summary>
    Public Function GetMode(ByVal channel As Integer, ByVal asynchronous As Boolean) As TEST_MODES
        If ((channel = 0) Or (channel = 1)) Then
            If (channel < m_numChannels) Then
                Dim LRB(1) As Byte
                Dim dataString As String = ""
                Dim retMode As TEST_MODES = TEST_MODES.error

                dataString += ChrW(channel)
                ' An asynchronous call while any channel is under test returns the cached mode
                ' without using the port and asks the timer to read it, so the caller sees each
                ' new mode one tick or more late. With no test running, it falls through to a
                ' synchronous read.
                If (asynchronous = True) Then
                    If ((testChannel(0) Or testChannel(1)) = True) Then
                        If (channel = 0) Then
                            m_modeReadPendingA = True
                            Return m_modeA
                        Else
                            m_modeReadPendingB = True
                            Return m_modeB
                        End If
                    End If
                End If
                    If (GetData(2, 2, COMMANDS.CMD_GET_MODE, _
                        LRB, dataString, 0) = True) Then
                        retMode = LRB(1)
                        If (channel = 0) Then
                            m_modeA = retMode
                        Else
                            m_modeB = retMode
                        End If
                    End If
                    ' On complete, the channel's reservation and under-test flag are cleared
                    ' together, so the channel becomes free for the next capture, and polling
                    ' stops once no channel in use is still under test.
                    If (retMode = Driver.TEST_MODES.complete) Then
                        ' Release the channel to allow next one to start.
                        SyncLock exchangeLock
                        started(channel) = False
                        testChannel(channel) = False
                        If (m_numChannels = 1) Then
                            If (testChannel(0) = False) Then
                                m_timerActive = False
                            End If
                        Else
                            If ((testChannel(0) = False) And (testChannel(1) = False)) Then
                                m_timerActive = False
                            End If
                        End If
                        End SyncLock
                End If
                Return retMode
            End If
        End If
        Return TEST_MODES.error
    End Function


#Region "Driver Functions"

    ' Functions for starting and finishing tests
    Private Function DoStartTestChannel(ByVal channel As Integer) As Boolean
        ' Called from the timer tick right after DoAbortTest for the same channel; the payload is
        ' the channel number as one character.
        Dim LRB(1) As Byte
        Dim dataString As String = ""
        Dim retData As Boolean = False

        dataString += ChrW(channel)
        If (GetData(2, 2, COMMANDS.CMD_START_TEST, _
            LRB, dataString, 0) = True) Then
            retData = (LRB(1) = 1)
        End If
        ' Only an acknowledged start marks the channel under test; after a refused start, the
        ' channel stays cleared by the abort just before, so polling may stay off. The data-loss
        ' clock is reset so that the 30 seconds count from the start.
        If (retData = True) Then
            ' Move onto next state when tester is happy.
            Console.WriteLine(STR_TEST_STARTED + " (" + System.DateTime.Now.ToString(STR_SHORT_TIME_FORMAT) + ")")
            lastDataTime = DateTime.Now
            SyncLock exchangeLock
            m_timerActive = True
            testChannel(channel) = True
            End SyncLock
        End If
        DoStartTestChannel = retData
    End Function

    ' Functions for starting and finishing tests
    Private Function DoAbortTest(ByVal channel As Integer) As Boolean
        Dim LRB(1) As Byte
        Dim dataString As String = ""
        Dim retData As Boolean = False

        dataString += ChrW(channel)
        If (GetData(2, 2, COMMANDS.CMD_ABORT, _
            LRB, dataString, 0) = True) Then
            retData = (LRB(1) = 1)
        End If
        Console.WriteLine(STR_TEST_ABORTED + channel.ToString)
        ' The under-test flag is cleared, and polling may stop, whatever the tester replied, so
        ' after an abort the driver no longer polls for that channel even if the tester did not
        ' acknowledge.
        SyncLock exchangeLock
        testChannel(channel) = False
        If (m_numChannels = 1) Then
            If (testChannel(0) = False) Then
                m_timerActive = False
            End If
        Else
            If ((testChannel(0) = False) And (testChannel(1) = False)) Then
                m_timerActive = False
            End If
        End If
        End SyncLock
        DoAbortTest = retData
    End Function

    ' Functions for starting and finishing tests
    Private Function IdleEvents() As Boolean
        Dim LRB(1) As Byte
        Dim dataString As String
        Dim loopCount As Integer
        Dim retData As Boolean = False

        ' Sends abort to channel 0, then to channel 1. The result is the first acknowledgement,
        ' combined with the second only when a second reply arrives; a failed first exchange makes
        ' the whole result False.
        loopCount = 0
        dataString = ""
        dataString += ChrW(loopCount)
        If (GetData(2, 2, COMMANDS.CMD_ABORT, _
            LRB, dataString, 0) = True) Then
            retData = (LRB(1) = 1)
        End If
        loopCount = 1
        dataString = ""
        dataString += ChrW(loopCount)
        If (GetData(2, 2, COMMANDS.CMD_ABORT, _
            LRB, dataString, 0) = True) Then
            retData = retData And (LRB(1) = 1)
        End If
        IdleEvents = retData
    End Function

    ' Functions that extract data from the Driver.
    Private Function GetDevice(ByVal devNum As UInt32) As String
        ' Same range check as Open; returns the serial number at devNum without opening it.
        If (devNum >= myDevices.Count) Then
            ' Return an invalid device error.
            ThrowInvalidDeviceException()
        End If
        ' Return the name of the device.
        GetDevice = CStr(myDevices.Item(devNum))
    End Function

    ' Functions for event handling.
    Private Sub ActivateDataAvailable(ByVal numBytes As UInt32)
        ' Throws before changing anything when no handler is attached to adviseDataAvailable, and
        ' a call while the watch is already active does nothing, even with a different size.
        ' Otherwise the buffer is reallocated only when its size changes, the fill count is reset,
        ' and the handler is attached before the read thread is started with numBytes.
        If (adviseDataAvailableEvent Is Nothing) Then
            ' If there is no handler, throw exception to advise user.
            Throw New System.Exception(EV_HNDL_NOT_DEFD)
        End If
        If (watchEventSet = False) Then
            watchEventSet = True
            If (byteData Is Nothing) OrElse _
                (byteData.Length <> numBytes) Then
                ReDim byteData(numBytes - 1)
            End If
            numDataAvailable = 0
            ' Create a watch event.
            AddHandler ftdiDriver.adviseBytesAvailable, AddressOf OnData_BytesAvailable
            ' Activate the watch event.
            ftdiDriver.SetReadThread(True, numBytes)
        End If
    End Sub
    Private Sub DeactivateDataAvailable()
        ' Stops the read thread before detaching the handler, the reverse of the order
        ' ActivateDataAvailable uses; when no watch is active, it does nothing.
        If (watchEventSet = True) Then
            ' Deactivate the watch event.
            ftdiDriver.SetReadThread(False, 0)
            ' Remove the handler reference to the watch event.
            RemoveHandler ftdiDriver.adviseBytesAvailable, AddressOf OnData_BytesAvailable
            watchEventSet = False
        End If
    End Sub
    ''' <summary>
    ''' Copies from the start of the buffer as many bytes as both the fill count and retArray allow,
    ''' then resets the count to zero whatever was copied. With 10 bytes held and a 4-byte array, 4
    ''' bytes are returned and the other 6 are dropped.
    ''' </summary>
    Private Function DataAvailable(ByRef retArray As Byte()) As UInt32
        ' Identify the number of bytes to transfer.
        Dim retVal As UInt32 = Math.Min(CUInt(retArray.Length), numDataAvailable)

        For loop1 As Integer = 0 To CInt(retVal) - 1
            retArray(loop1) = byteData(loop1)
        Next loop1
        ' Reset the numDataAvailable variable.
        numDataAvailable = 0
        ' Return the number of bytes transferred.
        DataAvailable = retVal
    End Function

    ''' <summary>
    ''' Reads the tester's fixed values in turn, each only if every earlier one gave a plausible
    ''' value, and returns False at the first that did not; the fields after it keep their previous
    ''' values.
    ''' </summary>
    Private Function CrossChannelParams() As Boolean

        Dim retVal As Boolean = True

        If (retVal = True) Then
            m_hwVersion = GetHwVer()
            retVal = retVal And (m_hwVersion > 0)
        End If
        If (retVal = True) Then
            m_swVersion = GetSwVer()
            retVal = retVal And (m_swVersion > 0)
        End If
        ' Decimal places are read before the three pressures because GetMaxPressure,
        ' GetMinPressure and GetLimPressure scale by m_decimalPlaces. Zero places is valid; only
        ' the -1 failure value is rejected.
        If (retVal = True) Then
            m_decimalPlaces = GetDecimalPlaces()
            retVal = retVal And (m_decimalPlaces > -1)
        End If
        If (retVal = True) Then
            m_numChannels = GetNumChannels()
            retVal = retVal And (m_numChannels > 0)
        End If
        If (retVal = True) Then
            m_serialNumber = GetSerialNumber()
            retVal = retVal And (m_serialNumber > 0)
        End If
        If (retVal = True) Then
            m_calDate = GetCalDate()
            retVal = retVal And (m_calDate <> DateTime.MinValue)
        End If
        If (retVal = True) Then
            m_standardName = GetStandard()
            retVal = retVal And (m_standardName <> "")
        End If
        If (retVal = True) Then
            m_unitsString = GetUnits()
            retVal = retVal And (m_unitsString <> "")
        End If
        If (retVal = True) Then
            m_maxPressure = GetMaxPressure()
            retVal = retVal And (m_maxPressure <> 0)
        End If
        If (retVal = True) Then
            m_minPressure = GetMinPressure()
            retVal = retVal And (m_minPressure <> 0)
        End If
        If (retVal = True) Then
            m_limPressure = GetLimPressure()
            retVal = retVal And (m_limPressure <> 0)
        End If
        If (retVal = True) Then
            m_maxSamples = GetMaxSamples()
            retVal = retVal And (m_maxSamples <> 0)
        End If
        If (retVal = True) Then
            m_maxStabiliseSeconds = GetMaxStabiliseSeconds()
            retVal = retVal And (m_maxStabiliseSeconds <> 0)
        End If
        ' A one-channel tester gets its second channel marked as reserved, so
        ' TestChannelAvailableB reports false.
        If ((retVal = True) And (m_numChannels = 1)) Then
            started(1) = True
        End If
        CrossChannelParams = retVal
    End Function

#End Region

#End Region

#Region "Private Suitcheck Functions"

    Private Sub ThrowInvalidDeviceException()
        Throw New System.Exception(CALL_NO_DEVICE_PRESENT)
    End Sub

    ''' <summary>
    ''' Adds to myDevices the serial number of each FTDI device whose description equals
    ''' FTDI_DESCRIPTION, skipping numbers already listed; devices whose queries fail are passed
    ''' over. It returns True even when enumeration fails, leaving the list unchanged. NumDevices
    ''' clears the list before calling it.
    ''' </summary>
    Private Function FindFtdiDevices() As Boolean
        Dim Status As FTDI232Driver.FT_STATUS = FTDI232Driver.FT_STATUS.FT_IO_ERROR
        ' Total number of devices connected.
        Dim DevInfoNumDevs As UInt32
        ' Store the number of devices.
        Status = FTDI232Driver.NumberOfDevices(DevInfoNumDevs)
        Dim DevInfoDescBuf As String
        If (Status = FTDI232Driver.FT_STATUS.FT_OK) Then
            If (DevInfoNumDevs > 0) Then
                ' Loop through each device, retrieving the data.
                For DevInfoIndex As Short = 0 To DevInfoNumDevs - 1
                    ' DeviceInfo returns the device description as a String.
                    Status = FTDI232Driver.DeviceInfo(DevInfoIndex, DevInfoDescBuf, _
                                        FTDI232Driver.DEVICE_INFO.DESCRIPTION)
                    If ((Status = FTDI232Driver.FT_STATUS.FT_OK) And _
                        (DevInfoDescBuf = FTDI_DESCRIPTION)) Then
                        Status = FTDI232Driver.DeviceInfo(DevInfoIndex, DevInfoDescBuf, _
                                            FTDI232Driver.DEVICE_INFO.SERIAL_NUMBER)
                        ' Scan the list
                        If ((Status = FTDI232Driver.FT_STATUS.FT_OK) And _
                            (Not (myDevices.Contains(DevInfoDescBuf)))) Then
                            ' If we have one that is not on the list add it.
                            myDevices.Add(DevInfoDescBuf)
                        End If
                    End If
                Next DevInfoIndex
            End If
        End If
        FindFtdiDevices = True
    End Function


    ' Functions that extract data from the Driver.
    Private Sub OnData_BytesAvailable(ByVal sender As Object, ByVal numBytes As UInt32)
        ' Ignore the incoming data if the array is full.
        If (numDataAvailable < byteData.Length) Then
            ' Appends no more than the space left. With a 10-byte buffer, a first notice of 6
            ' bytes fills indexes 0 to 5; a second notice of 6 reads only 4, filling 6 to 9, and
            ' the event is raised.
            Dim bytesLeft As UInt32 = byteData.Length - numDataAvailable
            bytesLeft = Math.Min(bytesLeft, numBytes)
            Dim tempByteArray(bytesLeft - 1) As Byte
            ftdiDriver.ReadBytes(tempByteArray)
            For loop1 As Int32 = 0 To (bytesLeft - 1)
                byteData.SetValue(tempByteArray(loop1), numDataAvailable + loop1)
            Next loop1
            numDataAvailable += bytesLeft
        End If
        ' Once the buffer is full, each later notification skips reading and raises the event
        ' again, until DataAvailable resets the count.
        If (numDataAvailable = byteData.Length) Then
            RaiseEvent adviseDataAvailable(Me, numDataAvailable)
        End If
    End Sub

    ''' <summary>
    ''' Sends cmd with its payload, waits for a reply of minBufSize to maxBufSize bytes and copies
    ''' it into returnData. Each try purges input, sends, waits INT_USB_DELAY plus delayTime
    ''' milliseconds, then waits up to INT_USB_DELAY more for minBufSize bytes; three tries make a
    ''' round, and rounds repeat until a reply is accepted or two seconds have passed. The calling
    ''' thread busy-waits throughout while holding exchangeLock. On failure, it raises
    ''' adviseDriverError when a handler is attached and returns False.
    ''' </summary>
    Private Function GetData(ByVal minBufSize As Integer, ByVal maxBufSize As Integer, _
                                    ByVal cmd As COMMANDS, _
                                    ByRef returnData As Byte(), _
                                    ByVal dataString As String, _
                                    ByVal delayTime As Integer) As Boolean
        Dim success As Boolean = False
        Dim retryCount As Integer
        Dim cmdStartTime As System.DateTime
        Dim serialTimeDiff As TimeSpan
        ' Holds at least INT_USB_DELAY bytes, so a reply longer than maxBufSize can still be read
        ' and searched for the command echo.
        Dim tempBuf(Math.Max(INT_USB_DELAY, maxBufSize) - 1) As Byte
        Dim bytesRead As UInt32 = 0
        Dim startTime As System.DateTime = DateTime.Now
        Dim dataLoop As Integer = 0

        SyncLock exchangeLock
        ' Polling is paused for the whole exchange, so a timer tick cannot purge or read the port
        ' while a reply is pending. The saved state is restored at the end, still under the lock,
        ' so an exchange waiting for the lock never saves the paused state of the one before it.
        Dim tmrActive As Boolean = m_timerActive
        m_timerActive = False
        While (success = False) AndAlso _
            (startTime.AddSeconds(2) > System.DateTime.Now)
            retryCount = INT_USB_RETRY
            While (success = False) AndAlso (retryCount > 0)
                serialTimeDiff = Date.Now - lastDataTime
                Console.WriteLine("Started sending command: " + serialTimeDiff.Milliseconds.ToString + " ms")
                ' Send the command out, but do not wait for the function
                ' to send the message.
                success = True
                retryCount = retryCount - 1
                ' Purging here causes problems. Sometimes read failures are caused by the
                ' fact that the receiver is getting data out of the Suitcheck.
                ftdiDriver.PurgeIO(FTDI232Driver.PURGE.PURGE_RX)
                SendCommand(cmd, dataString)

                ' The first wait is unconditional: with delayTime 500, as GetCalDate passes, at
                ' least 550 ms pass before the input count is checked.
                cmdStartTime = DateTime.Now
                ' Wait for (A) the transmission complete or timeout
                Do
                Loop While cmdStartTime.AddMilliseconds(INT_USB_DELAY + delayTime) > DateTime.Now

                cmdStartTime = DateTime.Now
                ' If minBufSize bytes do not arrive within another 50 ms, the try fails and the
                ' next try sends the command again. After the third failure, the round ends and
                ' the outer loop decides whether time is left.
                While (ftdiDriver.NumInBytes < minBufSize)
                    If (DateTime.Now > cmdStartTime.AddMilliseconds(INT_USB_DELAY)) Then
                        ' Exit the loop.
                        success = False
                        Console.WriteLine("Receive command failure. Retry: " + retryCount.ToString)
                        Exit While
                    End If
                End While
            End While
            If (success = True) Then
                ' Read data and check if the command returned correctly.
                Console.WriteLine("Number of characters in buffer after receive: " + ftdiDriver.NumInBytes.ToString)
                bytesRead = ftdiDriver.ReadBytes(tempBuf)
                ' Too few bytes fail this round, so the outer loop resends if the two seconds are
                ' not up.
                If (bytesRead < minBufSize) Then
                    ' This command was never sent - return a failure.
                    success = False
                Else
                    If bytesRead <= maxBufSize Then
                        dataLoop = 0
                    Else
                        dataLoop = 0
                        success = False
                        ' A reply longer than expected is searched for the first byte equal to the
                        ' command that has at least minBufSize bytes from it onward. For a
                        ' pressure read (min 3) that returns five bytes x, 4, h, l, y, with x not
                        ' 4, index 0 is skipped and the copy starts at index 1. With no such byte,
                        ' dataLoop becomes -1, which selects the not-processed message.
                        While (dataLoop + minBufSize) <= bytesRead
                            If ((tempBuf(dataLoop) <> cmd)) Then
                                dataLoop += 1
                            Else
                                ' Ok
                                success = True
                                Exit While
                            End If
                        End While
                        If (success = False) Then
                            ' This command was never sent - return a failure.
                            dataLoop = -1
                        End If
                    End If
                End If
            End If
        End While
        m_timerActive = tmrActive
        End SyncLock
        ' Raised after the lock is released, on the calling thread. COMMAND_NOT_PROCESSED is
        ' chosen when some round read extra bytes without finding the echo, and
        ' STR_FTDI_RECEIVE_RETRY otherwise.
        If ((success = False) AndAlso (adviseDriverErrorEvent IsNot Nothing)) Then
            If (dataLoop = -1) Then
                RaiseEvent adviseDriverError(Me, COMMAND_NOT_PROCESSED)
            Else
                RaiseEvent adviseDriverError(Me, STR_FTDI_RECEIVE_RETRY)
            End If
        ElseIf (success = True) AndAlso (minBufSize = maxBufSize) Then
            ' With a fixed reply size, exactly minBufSize bytes are copied from the echo onward,
            ' so returnData must hold at least that many.
            For loopCtr As Integer = 0 To minBufSize - 1
                returnData(loopCtr) = tempBuf(loopCtr + dataLoop)
            Next
        ElseIf (success = True) Then
            ' For variable-length replies, the count is capped at returnData's length, and the
            ' copy still starts at dataLoop; for example, GetStandard's 13-byte array takes at
            ' most 13 bytes.
            If (bytesRead > returnData.Length) Then
                bytesRead = returnData.Length
            End If
            For loopCtr As Integer = 0 To bytesRead - 1
                returnData(loopCtr) = tempBuf(loopCtr + dataLoop)
                Next
            End If
            GetData = success
    End Function

    ''' <summary>
    ''' Uses the same exchange, timing and error events as the string overload, with the payload
    ''' given as bytes and sent through the byte SendCommand.
    ''' </summary>
    Private Function GetData(ByVal minBufSize As Integer, ByVal maxBufSize As Integer, _
                                    ByVal cmd As COMMANDS, _
                                    ByRef returnData As Byte(), _
                                    ByVal dataString As Byte(), _
                                    ByVal delayTime As Integer) As Boolean
        Dim success As Boolean = False
        Dim retryCount As Integer
        Dim cmdStartTime As System.DateTime
        Dim serialTimeDiff As TimeSpan
        Dim tempBuf(Math.Max(INT_USB_DELAY, maxBufSize) - 1) As Byte
        Dim bytesRead As UInt32 = 0
        Dim startTime As System.DateTime = DateTime.Now
        Dim dataLoop As Integer = 0

        SyncLock exchangeLock
        ' Polling is paused and restored under the lock, as in the string overload.
        Dim tmrActive As Boolean = m_timerActive
        m_timerActive = False
        While (success = False) AndAlso _
            (startTime.AddSeconds(2) > System.DateTime.Now)
            retryCount = INT_USB_RETRY
            While (success = False) AndAlso (retryCount > 0)
                serialTimeDiff = Date.Now - lastDataTime
                Console.WriteLine("Started sending command: " + serialTimeDiff.Milliseconds.ToString + " ms")
                ' Send the command out, but do not wait for the function
                ' to send the message.
                success = True
                retryCount = retryCount - 1
                ' Purging here causes problems. Sometimes read failures are caused by the
                ' fact that the receiver is getting data out of the Suitcheck.
                ftdiDriver.PurgeIO(FTDI232Driver.PURGE.PURGE_RX)
                SendCommand(cmd, dataString)

                cmdStartTime = DateTime.Now
                ' Wait for (A) the transmission complete or timeout
                Do
                Loop While cmdStartTime.AddMilliseconds(INT_USB_DELAY + delayTime) > DateTime.Now

                cmdStartTime = DateTime.Now
                While (ftdiDriver.NumInBytes < minBufSize)
                    If (DateTime.Now > cmdStartTime.AddMilliseconds(INT_USB_DELAY)) Then
                        ' Exit the loop.
                        success = False
                        Console.WriteLine("Receive command failure. Retry: " + retryCount.ToString)
                        Exit While
                    End If
                End While
            End While
            If (success = True) Then
                ' Read data and check if the command returned correctly.
                Console.WriteLine("Number of characters in buffer after receive: " + ftdiDriver.NumInBytes.ToString)
                bytesRead = ftdiDriver.ReadBytes(tempBuf)
                If (bytesRead < minBufSize) Then
                    ' This command was never sent - return a failure.
                    success = False
                Else
                    If bytesRead <= maxBufSize Then
                        dataLoop = 0
                    Else
                        dataLoop = 0
                        success = False
                        While (dataLoop + minBufSize) <= bytesRead
                            If ((tempBuf(dataLoop) <> cmd)) Then
                                dataLoop += 1
                            Else
                                ' Ok
                                success = True
                                Exit While
                            End If
                        End While
                        If (success = False) Then
                            ' This command was never sent - return a failure.
                            dataLoop = -1
                        End If
                    End If
                End If
            End If
        End While
        m_timerActive = tmrActive
        End SyncLock
        If ((success = False) AndAlso (adviseDriverErrorEvent IsNot Nothing)) Then
            If (dataLoop = -1) Then
                RaiseEvent adviseDriverError(Me, COMMAND_NOT_PROCESSED)
            Else
                RaiseEvent adviseDriverError(Me, STR_FTDI_RECEIVE_RETRY)
            End If
        ElseIf (success = True) AndAlso (minBufSize = maxBufSize) Then
            For loopCtr As Integer = 0 To minBufSize - 1
                returnData(loopCtr) = tempBuf(loopCtr + dataLoop)
            Next
        ElseIf (success = True) Then
            For loopCtr As Integer = 0 To bytesRead - 1
                returnData(loopCtr) = tempBuf(loopCtr + dataLoop)
            Next
        End If
        GetData = success
    End Function

    ''' <summary>
    ''' Prefixes the command code as one character and hands the text to WriteString; with the port
    ''' closed, nothing is written and False is returned. GetData ignores the result and relies on
    ''' the missing reply instead.
    ''' </summary>
    Private Function SendCommand(ByVal cmd As COMMANDS, ByVal dataString As String) As Boolean
        If (ftdiDriver.IsOpen()) Then
            Dim realDataString As String = ""
            realDataString += ChrW(cmd)
            realDataString += dataString
            Console.WriteLine("Number of chars in output buffer before command " + ftdiDriver.NumInBytes.ToString + _
                ": " + System.Enum.GetName(GetType(COMMANDS), cmd))
            SendCommand = ftdiDriver.WriteString(realDataString, False)
        Else
            SendCommand = False
        End If
    End Function

    ''' <summary>
    ''' realData is one byte longer than data, with the command code at index 0 and the payload
    ''' shifted up by one, so the 46-byte custom parameter block goes out as 47 bytes.
    ''' </summary>
    Private Function SendCommand(ByVal cmd As COMMANDS, ByVal data As Byte()) As Boolean
        If (ftdiDriver.IsOpen()) Then
            Dim realData(data.Length) As Byte
            realData(0) = cmd
            For loopCtr As Integer = 0 To (data.Length - 1)
                realData(loopCtr + 1) = data(loopCtr)
            Next
            Console.WriteLine("Number of chars in output buffer before command " + ftdiDriver.NumInBytes.ToString + _
                ": " + System.Enum.GetName(GetType(COMMANDS), cmd))
            SendCommand = ftdiDriver.WriteBytes(realData, realData.Length)
        Else
            SendCommand = False
        End If
    End Function

    Private Function IsOpen() As Boolean
        If (ftdiDriver.IsOpen()) Then
            IsOpen = True
        Else
            IsOpen = False
        End If
    End Function

    ' Functions that extract Driver information.
    ' Configures the core module.
    ' Initialise the values on the core module here.


    Private Function GetSerialNumber() As Integer
        ' Returns -1 on failure. CrossChannelParams needs a value above zero, so both a failed
        ' read and a serial number of zero stop Open.
        Dim LRB(2) As Byte
        Dim retData As Integer = -1

        If (GetData(3, 3, COMMANDS.CMD_GET_SERIAL_NUM, _
            LRB, "", INT_USB_DELAY) = True) Then
            retData = (CInt(LRB(1)) << 8) + LRB(2)
        End If
        GetSerialNumber = retData
    End Function

    ''' <summary>
    ''' Returns 0 on failure, which CrossChannelParams rejects. The count also bounds every public
    ''' channel check, since channel numbers must be below it.
    ''' </summary>
    Private Function GetNumChannels() As Integer
        Dim LRB(1) As Byte
        Dim retData As Integer = 0

        If (GetData(2, 2, COMMANDS.CMD_NUM_CHANNELS, _
            LRB, "", INT_USB_DELAY) = True) Then
            retData = LRB(1)
        End If
        GetNumChannels = retData
    End Function

    Private Function GetCalDate() As DateTime
        ' Get the cal date from the driver
        Dim myCulture As CultureInfo = New CultureInfo(STR_CONVERSION_CULTUREINFO, True)
        Dim LRB(7) As Byte
        Dim dateString As String = ""
        Dim dateVal As Date = DateTime.MinValue

        ' The reply is the command echo plus seven date characters, the form DoSetCalDate sends,
        ' read with 500 ms of extra wait. Text that Date.Parse cannot read throws, and nothing
        ' here catches it.
        If (GetData(8, 8, COMMANDS.CMD_GET_CAL_DATE, _
            LRB, "", 500) = True) Then
            For loopCtr2 As Integer = 1 To LRB.Length - 1
                dateString += ChrW(LRB(loopCtr2))
            Next
            dateVal = Date.Parse(dateString, myCulture)
        End If
        GetCalDate = dateVal
    End Function

    Private Function GetStandard() As String
        ' MAX STRING LENGTH IS 13 INCLUDING COMMAND BYTE
        Dim LRB(12) As Byte
        Dim retData As String = ""
        Dim stringLength As Integer

        ' Byte 1 is taken as the length and capped at 11, so the loop never passes the array's
        ' last index, 12. A length of 5 gives the characters at indexes 2 to 6; zero gives an
        ' empty string, which CrossChannelParams rejects.
        If (GetData(3, 13, COMMANDS.CMD_STD_STRING, _
            LRB, "", 500) = True) Then
            ' It is expected that the second byte of the LRB is the string length
            ' Reconstruct the string.
            stringLength = LRB(1)
            If (stringLength > 11) Then
                stringLength = 11
            End If
            For loopCtr2 As Integer = (1 + 1) To (1 + 1 + stringLength - 1)
                retData += ChrW(LRB(loopCtr2))
            Next
        End If
        GetStandard = retData
    End Function

    Private Function GetUnits() As String
        ' MAX STRING LENGTH IS 10 INCLUDING COMMAND BYTE
        Dim LRB(9) As Byte
        Dim retData As String = ""

        ' The loop runs from index 2 up to the value of byte 1, so a length byte of n gives n
        ' minus 1 characters: 4 gives indexes 2 to 4, three characters, and 0 or 1 gives an empty
        ' string, which CrossChannelParams rejects.
        If (GetData(2, 10, COMMANDS.CMD_UNITS_STRING, _
            LRB, "", 500) = True) Then
            ' It is expected that the second byte of the LRB is the string length
            ' Reconstruct the string.
            For loopCtr As Integer = (1 + 1) To (1 + 1 + LRB(1) - 2)
                retData += ChrW(LRB(loopCtr))
            Next
        End If
        GetUnits = retData
    End Function

    ''' <summary>
    ''' Returns -1 on failure, so that zero decimal places stays a valid answer.
    ''' </summary>
    Private Function GetDecimalPlaces() As Integer
        Dim LRB(1) As Byte
        Dim retData As Integer = -1

        If (GetData(2, 2, COMMANDS.CMD_DECIMAL_PLACES, _
            LRB, "", INT_USB_DELAY) = True) Then
            retData = LRB(1)
        End If
        GetDecimalPlaces = retData
    End Function

    ''' <summary>
    ''' Uses the same decimal scaling as ReadPressure, with m_decimalPlaces as it stands, so that
    ''' value must already be read. A failed read leaves 0, which scales to 0 and which
    ''' CrossChannelParams rejects. GetMinPressure and GetLimPressure work the same way.
    ''' </summary>
    Private Function GetMaxPressure() As Single
        Dim LRB(2) As Byte
        Dim retVal As Integer = 0
        Dim retData As Single
        Dim shift As Integer = 1
        Dim fraction As Integer = 0

        If (GetData(3, 3, COMMANDS.CMD_MAX_PRESSURE, _
            LRB, "", INT_USB_DELAY) = True) Then
            retVal = (CInt(LRB(1)) << 8) + LRB(2)
        End If
        For loop1 As Integer = 0 To m_decimalPlaces - 1
            fraction += shift * (retVal Mod 10)
            retVal \= 10
            shift *= 10
        Next loop1
        retData = retVal + CSng(fraction) / CSng(shift)
        GetMaxPressure = retData
    End Function

    Private Function GetMinPressure() As Single
        Dim LRB(2) As Byte
        Dim retVal As Integer = 0
        Dim retData As Single
        Dim shift As Integer = 1
        Dim fraction As Integer = 0

        If (GetData(3, 3, COMMANDS.CMD_MIN_PRESSURE, _
            LRB, "", INT_USB_DELAY) = True) Then
            retVal = (CInt(LRB(1)) << 8) + LRB(2)
        End If
        For loop1 As Integer = 0 To m_decimalPlaces - 1
            fraction += shift * (retVal Mod 10)
            retVal \= 10
            shift *= 10
        Next loop1
        retData = retVal + CSng(fraction) / CSng(shift)
        GetMinPressure = retData
    End Function

    Private Function GetLimPressure() As Single
        Dim LRB(2) As Byte
        Dim retVal As Integer = 0
        Dim retData As Single
        Dim shift As Integer = 1
        Dim fraction As Integer = 0

        If (GetData(3, 3, COMMANDS.CMD_LIM_PRESSURE, _
            LRB, "", INT_USB_DELAY) = True) Then
            retVal = (CInt(LRB(1)) << 8) + LRB(2)
        End If
        For loop1 As Integer = 0 To m_decimalPlaces - 1
            fraction += shift * (retVal Mod 10)
            retVal \= 10
            shift *= 10
        Next loop1
        retData = retVal + CSng(fraction) / CSng(shift)
        GetLimPressure = retData
    End Function

    ''' <summary>
    ''' Two bytes, high byte first. A failed read returns 0, which CrossChannelParams rejects, as it
    ''' does for GetSwVer, GetMaxSamples and GetMaxStabiliseSeconds.
    ''' </summary>
    Private Function GetHwVer() As Integer
        Dim LRB(2) As Byte
        Dim retData As Integer = 0

        If (GetData(3, 3, COMMANDS.CMD_HW_VER, _
            LRB, "", INT_USB_DELAY)) Then
            retData = (CInt(LRB(1)) << 8) + LRB(2)
        End If
        GetHwVer = retData
    End Function

    Private Function GetSwVer() As Integer
        Dim LRB(2) As Byte
        Dim retData As Integer = 0

        If (GetData(3, 3, COMMANDS.CMD_SW_VER, _
            LRB, "", INT_USB_DELAY)) Then
            retData = (CInt(LRB(1)) << 8) + LRB(2)
        End If
        GetSwVer = retData
    End Function

    Private Function GetMaxSamples() As Integer
        Dim LRB(2) As Byte
        Dim retData As Integer = 0

        If (GetData(3, 3, COMMANDS.CMD_MAX_SAMPLES, _
            LRB, "", INT_USB_DELAY)) Then
            retData = (CInt(LRB(1)) << 8) + LRB(2)
        End If
        GetMaxSamples = retData
    End Function

    Private Function GetMaxStabiliseSeconds() As Integer
        Dim LRB(2) As Byte
        Dim retData As Integer = 0

        If (GetData(3, 3, COMMANDS.CMD_GET_MAX_STAB_SECS, _
            LRB, "", INT_USB_DELAY)) Then
            retData = (CInt(LRB(1)) << 8) + LRB(2)
        End If
        GetMaxStabiliseSeconds = retData
    End Function

    ''' <summary>
    ''' Starts only the timer. Polling stays off until a test starts, so until then ticks can raise
    ''' seconds ticks and run deferred requests but do not check input.
    ''' </summary>
    Private Function ChannelParams() As Boolean
        dataTimer.Enabled = True
        ChannelParams = True
    End Function

#End Region

#Region "Public Properties"

    ''' <summary>
    ''' True while channel A is not reserved through DoCaptureChannel; it says nothing about whether
    ''' a test is running.
    ''' </summary>
    Public ReadOnly Property TestChannelAvailableA() As Boolean
        Get
            If (started(0) = False) Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property
    ''' <summary>
    ''' For a one-channel tester, this stays false from Open onward, since CrossChannelParams
    ''' reserves channel B.
    ''' </summary>
    Public ReadOnly Property TestChannelAvailableB() As Boolean
        Get
            If (started(1) = False) Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property
    ''' <summary>
    ''' Each read clears and rebuilds the list that Open indexes, so positions can change between
    ''' reads when testers are plugged in or out. Any exception during the scan returns 0 and leaves
    ''' the list cleared or partly filled.
    ''' </summary>
    Public ReadOnly Property NumDevices() As UInt32
        Get
            Try
                myDevices.Clear()
                ' Returns the total number of Suitcheck devices present prior to opening them.
                FindFtdiDevices()
                Return CUInt(myDevices.Count)
            Catch
                ' Error reading the number and type of devices connected to the machine.
                Return 0
            End Try
        End Get
    End Property
    ''' <summary>
    ''' Zero before Open and after Close, which makes the channel checks in the public methods
    ''' reject or ignore every channel.
    ''' </summary>
    Public ReadOnly Property NumChannels() As Integer
        Get
            Return m_numChannels
        End Get
    End Property
    Public ReadOnly Property SerialNumber() As Integer
        Get
            Return m_serialNumber
        End Get
    End Property
    ''' <summary>
    ''' DateTime.MinValue until Open reads the date, and again after Close.
    ''' </summary>
    Public ReadOnly Property CalDate() As DateTime
        Get
            Return m_calDate
        End Get
    End Property
    Public ReadOnly Property StandardName() As String
        Get
            Return m_standardName
        End Get
    End Property
    Public ReadOnly Property UnitsString() As String
        Get
            Return m_unitsString
        End Get
    End Property
    Public ReadOnly Property MaxPressure() As Single
        Get
            Return m_maxPressure
        End Get
    End Property
    Public ReadOnly Property MinPressure() As Single
        Get
            Return m_minPressure
        End Get
    End Property
    Public ReadOnly Property LimPressure() As Single
        Get
            Return m_limPressure
        End Get
    End Property
    Public ReadOnly Property HWVersion() As Integer
        Get
            Return m_hwVersion
        End Get
    End Property
    Public ReadOnly Property FWVersion() As Integer
        Get
            Return m_swVersion
        End Get
    End Property
    Public ReadOnly Property DecimalPlaces() As Integer
        Get
            Return m_decimalPlaces
        End Get
    End Property
    Public ReadOnly Property MaxSamples() As Integer
        Get
            Return m_maxSamples
        End Get
    End Property
    Public ReadOnly Property MaxStabiliseSeconds() As Integer
        Get
            Return m_maxStabiliseSeconds
        End Get
    End Property
    ' Get the current timer state.
    Public ReadOnly Property TimerEnabled() As Boolean
        Get
            ' True from a successful Open to Close; it shows whether the timer fires, not whether
            ' input is being polled.
            Return dataTimer.Enabled
        End Get
    End Property

#End Region
End Class
