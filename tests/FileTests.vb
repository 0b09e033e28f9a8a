Imports System.IO

''' <summary>
''' Jobs 7 and 8: saved test files and legacy text files opened in a DisplayForm.
''' </summary>
Public Class FileTests

    ''' <summary>
    ''' Folder of legacy sample files next to the test assembly; the legacy-file tests open files
    ''' from it by name.
    ''' </summary>
    Private Shared ReadOnly Data As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data")

    ''' <summary>
    ''' Writes a test file with the headers, parameter and readings that DisplayForm.SaveFile writes.
    ''' </summary>
    Friend Shared Function SaveTestFile(ByVal version As Integer, ByVal suitNumber As String, ByVal values As Single(), ByVal notes As String()) As String
        ' A GUID name in the temp folder keeps repeated or parallel runs from sharing a file; the
        ' calling test deletes it when it is done.
        Dim saved As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".sct")
        Dim manager As New FileManager(MY_DATA_FORMAT)
        manager.DataFormat = FileManager.DataFormats.Binary
        ' A fixed creation time makes the "Created:" status text and the printed footer
        ' predictable for the assertions that read them back.
        manager.CreationDate = New DateTime(2026, 3, 4, 10, 20, 30)
        manager.AddCustomFileString(HEADER_FILE_RESULT, "True")
        ' The count header must match the user-line headers written below, which are numbered from
        ' zero after the prefix; with an empty notes array the count is "0" and the loop writes
        ' none.
        manager.AddCustomFileString(HEADER_FILE_NUMLINES, notes.Length.ToString)
        manager.AddCustomFileString(HEADER_FILE_SUITNUMBER, suitNumber)
        manager.AddCustomFileString(HEADER_FILE_NUMSAMPLES, "360")
        manager.AddCustomFileString(HEADER_FILE_CALIBRATION, "1001")
        manager.AddCustomFileString(HEADER_FILE_CALDATE, "01 Jan 2026")
        manager.AddCustomFileString(HEADER_FILE_CALFWVERS, "515")
        manager.AddCustomFileString(HEADER_FILE_CALHWVERS, "258")
        manager.AddCustomFileString(HEADER_FILE_STANDARD, "ISO17491-M2")
        For i As Integer = 0 To notes.Length - 1
            manager.AddCustomFileString(HEADER_FILE_USERLINEPREFIX & i.ToString, notes(i))
        Next

        ' One Parameter object is added to both the set and the store, and its Value is
        ' overwritten before each row is filled.
        Dim pressure As New Parameter(SUIT_GRAPH_TITLE_PRESSURE, Parameter.DataTypes.Single)
        pressure.Units = "Pa"
        pressure.MaxValue = 1800.0F
        pressure.MinValue = 1200.0F
        pressure.AlarmLow = 1350.0F
        Dim parameters As New ParameterSet(SUIT_PARAMETER_SET)
        parameters.AddParameter(pressure)
        Dim store As New DataStore(SUIT_DATASTORE)
        store.AddParameter(pressure)
        ' Each reading becomes one row: set the value, open a row, copy the value in, then commit,
        ' because only committed rows count as readings.
        For Each value As Single In values
            pressure.Value = value
            store.CreateNewRow()
            store.SetValue(pressure)
            store.CommitDataRow()
        Next
        manager.ParameterSet = parameters
        manager.DataStore = store
        ' The version argument lets tests write older formats; a version 2 file makes the opening
        ' window ask for the standard, as AFileOfVersionTwoAsksTheStandardAndShowsTheChoice
        ' checks.
        manager.WriteXML(saved, version)
        Return saved
    End Function

    Friend Shared Function OpenInWindow(ByVal main As MainForm, ByVal file As String) As DisplayForm
        ' OpenTestFile is private, so it is reached by reflection; DoEvents then lets the new
        ' child window finish showing before it is looked up.
        CallPrivate(main, "OpenTestFile", file)
        Application.DoEvents()
        ' LastOrDefault takes the window added last and gives Nothing when no DisplayForm is open.
        Return main.MdiChildren.OfType(Of DisplayForm).LastOrDefault()
    End Function

    Private Shared Function Notes(ByVal display As DisplayForm) As String
        ' notesForm is private, so reflection reads it; its Notes hold the saved user lines
        ' followed by lines the window builds itself.
        Return CType(GetPrivate(display, "notesForm"), NotesBox).Notes
    End Function

    <Fact>
    Public Sub ASavedTestOpensFromTheCommandLineWithItsReadingsNotesAndResult()
        UseTester(testers:=0)
        ' The empty suit number is shown as "no suit number" in the status panel.
        Dim saved As String = SaveTestFile(3, "", {1650.0F, 1641.5F, 1630.0F}, {"Seam checked"})
        ' ModalAnswers answers any message box with OK, so a dialog raised while the command-line
        ' file opens cannot block the test.
        Using answers As New ModalAnswers(DialogResult.OK), main As New MainForm({saved})
            main.Show()
            main.CheckDevices()
            Dim display As DisplayForm = main.MdiChildren.OfType(Of DisplayForm).Single()
            Assert.Equal({1650.0F, 1641.5F, 1630.0F}, Drawn(display))
            ' The saved note comes first, then lines built from the last reading (1630 with unit
            ' Pa), the calibration date header with its spaces removed, and the calibration header
            ' as the serial number.
            Assert.Equal("Seam checked" & vbCrLf & "Final pressure: 1630Pa" & vbCrLf & _
                         "Suit Tester Calibrated: 01Jan2026" & vbCrLf & "Suit Tester Serial No.: 1001", Notes(display))
            Assert.Equal("Suit: no suit number (Passed)", PanelText(display, "statusPanelStatus"))
            Assert.Equal("Created: 04 Mar 2026 10:20", PanelText(display, "statusPanelDate"))
            Assert.Equal("ISO17491-M2", GetPrivate(GetPrivate(display, "graph"), "_standardName"))
            Assert.True(display.CanPrint())
        End Using
        File.Delete(saved)
    End Sub

    ''' <summary>
    ''' Reads a file back with the same data format marker and binary format used to write it, and
    ''' fails the test when ReadData returns False.
    ''' </summary>
    Friend Shared Function Reread(ByVal saved As String) As FileManager
        Dim manager As New FileManager(MY_DATA_FORMAT)
        manager.DataFormat = FileManager.DataFormats.Binary
        Assert.True(manager.ReadData(saved))
        Return manager
    End Function

    <Fact>
    Public Sub AFileOfEachParameterTypeOrOfHeadersAloneReopensAsWritten()
        Dim saved As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".sct")
        Dim manager As New FileManager(MY_DATA_FORMAT)
        manager.DataFormat = FileManager.DataFormats.Binary
        manager.AddCustomFileString(HEADER_FILE_SUITNUMBER, "S-7")
        Using answers As New ModalAnswers(DialogResult.OK)
            ' No parameter set and no data store yet.
            Assert.True(manager.WriteXML(saved, 3))
            Assert.Equal("S-7", Reread(saved).GetCustomFileString(HEADER_FILE_SUITNUMBER))

            ' One parameter of each data type; the Int64 value 7000000000 lies outside the Int32
            ' range, so it only survives if the 64-bit width is kept.
            Dim types As Parameter.DataTypes() = {Parameter.DataTypes.Single, Parameter.DataTypes.Int32, Parameter.DataTypes.Int64, Parameter.DataTypes.String}
            Dim rows As Object()() = {New Object() {1650.0F, 42, 7000000000L, "seam"}, New Object() {1640.5F, -3, 1L, "left sleeve"}}
            Dim parameters As New ParameterSet(SUIT_PARAMETER_SET)
            Dim store As New DataStore(SUIT_DATASTORE)
            For Each type As Parameter.DataTypes In types
                Dim added As New Parameter(type.ToString, type)
                parameters.AddParameter(added)
                store.AddParameter(added)
            Next
            For Each row As Object() In rows
                store.CreateNewRow()
                For i As Integer = 0 To types.Length - 1
                    ' Parameters are found by position, so column i of each row belongs to the
                    ' parameter added i-th.
                    parameters.GetParameter(i).Value = row(i)
                    store.SetValue(parameters.GetParameter(i))
                Next
                store.CommitDataRow()
            Next
            manager.ParameterSet = parameters
            manager.DataStore = store
            Assert.True(manager.WriteXML(saved, 3))

            Dim reopened As FileManager = Reread(saved)
            For r As Integer = 0 To rows.Length - 1
                For i As Integer = 0 To types.Length - 1
                    ' Assert.Equal compares the boxed values, so each reread value must come back
                    ' with the type it was written with, not only the same number.
                    Assert.Equal(rows(r)(i), reopened.DataStore.GetValue(reopened.ParameterSet.GetParameter(i), r))
                Next
            Next
            ' Neither the write nor the read may raise a message box.
            Assert.Empty(answers.Seen)
        End Using
        File.Delete(saved)
    End Sub

    <Fact>
    Public Sub AFileThatCannotBeWrittenIsReported()
        Dim manager As New FileManager(MY_DATA_FORMAT)
        Using answers As New ModalAnswers(DialogResult.OK)
            ' The GUID folder does not exist, so the write fails; WriteXML reports this in exactly
            ' one message and returns False.
            Assert.False(manager.WriteXML(Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"), "S-8.sct"), 3))
            Assert.Single(answers.Seen)
        End Using
    End Sub

    <Fact>
    Public Sub AFileAlteredAfterSavingIsRefusedAndItsWindowCloses()
        UseTester(testers:=0)
        Dim saved As String = SaveTestFile(3, "S-1", {1650.0F, 1641.5F, 1630.0F}, {})
        ' The last reading is the last four bytes of the file.
        Dim bytes As Byte() = File.ReadAllBytes(saved)
        ' Overwriting those four bytes with 1700 changes a reading but leaves every header alone,
        ' so the change must be detected from the content.
        BitConverter.GetBytes(1700.0F).CopyTo(bytes, bytes.Length - 4)
        File.WriteAllBytes(saved, bytes)

        Using main As New MainForm({}), answers As New ModalAnswers(DialogResult.OK)
            main.Show()
            OpenInWindow(main, saved)
            ' The refused window closes through the message loop, so messages are pumped for up to
            ' five seconds until no child is left.
            Assert.True(PumpUntil(Function() main.MdiChildren.Length = 0, 5))
            Assert.Contains(answers.Seen, Function(text) text.Contains("The file has been modified"))
        End Using
        File.Delete(saved)
    End Sub

    <Fact>
    Public Sub AFileOfVersionTwoAsksTheStandardAndShowsTheChoice()
        UseTester(testers:=0)
        Dim saved As String = SaveTestFile(2, "S-2", {1650.0F, 1640.0F}, {})
        ' The dialog callback checks the rbHEADS button before OK is given, so the graph must show
        ' the standard chosen there.
        Using main As New MainForm({}), answers As New ModalAnswers(DialogResult.OK, Sub(form) CType(GetPrivate(form, "rbHEADS"), RadioButton).Checked = True)
            main.Show()
            Dim display As DisplayForm = OpenInWindow(main, saved)
            Assert.Single(answers.Seen)
            Assert.Equal(STANDARD_HEADS, GetPrivate(GetPrivate(display, "graph"), "_standardName"))
        End Using
        File.Delete(saved)
    End Sub

    <Fact>
    Public Sub ALegacyTextFileOpensWithTheLimitsOfItsSuitAndUnits()
        UseTester(testers:=0)
        Using main As New MainForm({})
            main.Show()
            Dim display As DisplayForm = OpenInWindow(main, Path.Combine(Data, "legacy.mon"))
            Assert.Equal({1650.0F, 1646.0F, 1641.0F, 1637.0F, 1632.0F, 1628.0F}, Drawn(display))
            Dim pressure As Parameter = CType(GetPrivate(display, "ps"), ParameterSet).GetParameter(0)
            ' The limits (1800, 1250 and alarm 1350) and the kPa unit come from the suit and units
            ' named in the legacy file, not from the tester.
            Assert.Equal({1800.0F, 1250.0F, 1350.0F}, {CSng(pressure.MaxValue), CSng(pressure.MinValue), CSng(pressure.AlarmLow)})
            Assert.Equal("kPa", pressure.Units)
            ' Legacy notes keep a line break after their last line, unlike notes built for a saved
            ' file.
            Assert.Equal("Seam check after repair" & vbCrLf & "Left sleeve patched" & vbCrLf, Notes(display))
            Assert.Equal("Suit: A123 (Passed)", PanelText(display, "statusPanelStatus"))
        End Using
    End Sub

    ''' <summary>
    ''' The suit number and unit name of a legacy file are cut out of their line by these.
    ''' </summary>
    <Fact>
    Public Sub ALegacyNameWithoutItsSeparatorIsKeptWhole()
        ' When the separator is absent, each helper returns its input unchanged.
        Assert.Equal("A123", StringHelperClass.TrimStartOfStr("A123", PREFIX_SUIT_TEST_DESCRIP, True))
        Assert.Equal("Suitcheck 2", StringHelperClass.TrimEndOfStr("Suitcheck 2", ")", True))
    End Sub

    ''' <summary>
    ''' One file lacks the divider after its suit line, the other ends in its notes.
    ''' </summary>
    <Theory>
    <InlineData("malformed.mon")>
    <InlineData("unfinished.mon")>
    Public Sub AMalformedLegacyFileGivesAMessageAndItsWindowCloses(ByVal name As String)
        UseTester(testers:=0)
        Using main As New MainForm({}), answers As New ModalAnswers(DialogResult.OK)
            main.Show()
            OpenInWindow(main, Path.Combine(Data, name))
            Assert.True(PumpUntil(Function() main.MdiChildren.Length = 0, 5))
            ' Both files give this one message, leading space included, and no other.
            Assert.Equal({" The file could not be read (the divider line is missing)"}, answers.Seen)
        End Using
    End Sub

End Class
