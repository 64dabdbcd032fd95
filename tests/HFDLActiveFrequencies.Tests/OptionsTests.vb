''' <summary>
''' The option dialogs, opened from the Options menu of the main window, the ini file and the
''' ground station local times.
''' </summary>
Public Class OptionsTests

    ''' <summary>
    ''' Returns the project's My.Forms collection, so each Forms.X below is the same default
    ''' instance that the menu click opened and that the dialog's own code works on.
    ''' </summary>
    Private Shared ReadOnly Property Forms As HFDLActiveFrequencies.My.MyProject.MyForms
        Get
            Return HFDLActiveFrequencies.My.MyProject.Forms
        End Get
    End Property

    <Fact>
    Public Sub ColoursAndFontResetToDefaultAreSavedAndTheGridRedrawn()
        OnWindowThread(Sub()
                           Dim Window = LoadMainWindow()
                           ' The colours and font are first set away from their defaults, so the
                           ' asserts after the reset can only pass if the reset and the save
                           ' really wrote white, black and the standard 8.25-point font back.
                           Settings.ColourBackgroundColour = Color.Yellow
                           Settings.ColourLineColour = Color.Red
                           Settings.DataGridFont = New Font(FontFamily.GenericMonospace, 12)
                           Window.OptionsColoursAndFontsToolStripMenuItem.PerformClick()
                           ' While the colours and fonts dialog is open, the main window stays
                           ' disabled; the assert after the save shows that saving enables it
                           ' again.
                           Assert.False(Window.Enabled)
                           Forms.OptionsColoursFontsForm.ResetToDefaultButton.PerformClick()
                           Forms.OptionsColoursFontsForm.ColoursSaveButton.PerformClick()
                           Assert.True(Window.Enabled)
                           Assert.Equal(Color.White, Settings.ColourBackgroundColour)
                           Assert.Equal(Color.Black, Settings.ColourLineColour)
                           ' 8.25 is the size of the standard Windows Forms default font, which is
                           ' what the reset button puts back.
                           Assert.Equal(8.25F, Settings.DataGridFont.Size)
                           ' The grid's background and line colours must follow the saved settings
                           ' straight away, without reloading the window.
                           Assert.Equal(Color.White, Window.ActiveFrequencyDataGrid.BackgroundColor)
                           Assert.Equal(Color.Black, Window.ActiveFrequencyDataGrid.GridColor)
                           ' A font chosen as the Font button leaves it in the sample reaches the cells and the headers.
                           Window.OptionsColoursAndFontsToolStripMenuItem.PerformClick()
                           ' The reset comes first, so the only change this time is the 12-point
                           ' font that the next line puts in the sample.
                           Forms.OptionsColoursFontsForm.ResetToDefaultButton.PerformClick()
                           Forms.OptionsColoursFontsForm.TextColourTextBox.Font = New Font(FontFamily.GenericMonospace, 12)
                           Forms.OptionsColoursFontsForm.ColoursSaveButton.PerformClick()
                           ' One array comparison checks both the cell style and the column header
                           ' style, because the save has to apply the font to each of them.
                           Assert.Equal({12.0F, 12.0F}, {Window.ActiveFrequencyDataGrid.DefaultCellStyle.Font.Size, Window.ActiveFrequencyDataGrid.ColumnHeadersDefaultCellStyle.Font.Size})
                           ' The header row grows with the larger font, so its captions still show.
                           Assert.InRange(Window.ActiveFrequencyDataGrid.ColumnHeadersHeight, Window.ActiveFrequencyDataGrid.Rows(0).Height, Integer.MaxValue)
                       End Sub)
    End Sub

    <Fact>
    Public Sub ANewSystemTableIsSavedAndTheGridReloaded()
        OnWindowThread(Sub()
                           Dim Window = LoadMainWindow()
                           ' The version number in the file's name and in its Version line is 52,
                           ' which the assert on SystemTableVersionNumber looks for.
                           Dim NewTable = Path.Combine(LogFolder, "SystemTable 52.txt")
                           ' The text uses the line-per-field layout: an upper-case "NAME -
                           ' COUNTRY" line, latitude and longitude with hemisphere letters, and
                           ' each frequency in Hz.
                           File.WriteAllText(NewTable, "Version 52" & vbCrLf & "Ground Station ID 7" & vbCrLf & "GANDER - CANADA" & vbCrLf & "Latitude 48.9 N" & vbCrLf &
                                                       "Longitude 54.5 W" & vbCrLf & "Slots 13" & vbCrLf & "Status active" & vbCrLf & "Frequency 10027000 Hz" & vbCrLf)
                           Window.OptionsFilesAndFoldersOthersToolStripMenuItem.PerformClick()
                           ' What the browse button leaves in the label once a file passes as a system table.
                           Forms.OptionsFilesAndFoldersOthersForm.HFDLSystemTableFilenameLabel.Text = NewTable
                           Forms.OptionsFilesAndFoldersOthersForm.FilesAndFoldersOthersSaveButton.PerformClick()
                           ' Saving stores the new path and also loads the table from it.
                           Assert.Equal(NewTable, Settings.HFDLSystemTableFilename)
                           Assert.Equal(52, SystemTableVersionNumber)
                           ' After the reload the grid holds a single row, so the stations of the
                           ' earlier table are gone; "GANDER - CANADA" shows as the title-cased
                           ' name "Gander".
                           Assert.Equal({"Gander"}, Window.ActiveFrequencyDataGrid.Rows.Cast(Of DataGridViewRow).Select(Function(Row) CStr(Row.Cells("GroundStationName").Value)))
                       End Sub)
    End Sub

    <Fact>
    Public Sub OnlyFilesOfEitherTableLayoutPassAsSystemTables()
        OnWindowThread(Sub()
                           Dim Window = LoadMainWindow()
                           ' Reading the default instance creates the dialog without showing it,
                           ' so its validation method can be called directly.
                           Dim Dialog = Forms.OptionsFilesAndFoldersOthersForm
                           Dim NotATable = Path.Combine(LogFolder, "notes.txt")
                           File.WriteAllText(NotATable, "Latitude" & vbCrLf & "lat=52" & vbCrLf)
                           Dim PCHFDLTable = Path.Combine(LogFolder, "pchfdl.txt")
                           File.WriteAllText(PCHFDLTable, "Ground Station ID 1" & vbCrLf & "Latitude 52.7 N" & vbCrLf)
                           ' ValidSystemTableSelected is reached by name through the Invoke
                           ' helper; the table that is already configured must pass.
                           Assert.True(CBool(Invoke(Dialog, "ValidSystemTableSelected", Settings.HFDLSystemTableFilename)))
                           ' A "Ground Station ID" line followed by "Latitude 52.7 N" is enough to
                           ' pass, even though the file lists no frequencies.
                           Assert.True(CBool(Invoke(Dialog, "ValidSystemTableSelected", PCHFDLTable)))
                           ' A bare "Latitude" line and a "lat=52" line match neither layout, so
                           ' the file is refused.
                           Assert.False(CBool(Invoke(Dialog, "ValidSystemTableSelected", NotATable)))
                           ' A file that another program holds locked is refused, not a crash of the dialog.
                           Using Locked As New FileStream(PCHFDLTable, FileMode.Open, FileAccess.ReadWrite, FileShare.None)
                               Assert.False(CBool(Invoke(Dialog, "ValidSystemTableSelected", PCHFDLTable)))
                           End Using
                           ' The dialog was never closed by a save, so it is disposed here; the
                           ' next read of the default instance then builds a fresh one.
                           Dialog.Dispose()
                       End Sub)
    End Sub

    <Fact>
    Public Sub ALogFolderIsSaved()
        OnWindowThread(Sub()
                           Dim Window = LoadMainWindow()
                           ' FullName gives the absolute path, which must match the saved setting
                           ' exactly.
                           Dim NewFolder = Directory.CreateDirectory(Path.Combine(LogFolder, "logs")).FullName
                           Window.OptionsLogFilesToolStripMenuItem.PerformClick()
                           ' What the folder button leaves in the label once a folder is chosen.
                           Forms.OptionsLogFilesForm.LogFileFolderLabel.Text = NewFolder
                           Forms.OptionsLogFilesForm.OptionsLogsSaveButton.PerformClick()
                           Assert.Equal(NewFolder, Settings.WriteToLogOutputFolderName)
                           ' As with the other dialogs, the main window is enabled again once the
                           ' save closes this one.
                           Assert.True(Window.Enabled)
                       End Sub)
    End Sub

    <Fact>
    Public Sub MiscellaneousSettingsAreSavedAndTheGridChangedToMatch()
        OnWindowThread(Sub()
                           Dim Window = LoadMainWindow()
                           Window.OptionsMiscellaneousSettingsToolStripMenuItem.PerformClick()
                           With Forms.OptionsMiscellaneousSettingsForm
                               .InputPortNumberTextBox.Text = "6000"
                               .HomeSquitterTimeoutNumericUpDown.Value = 7
                               .GroundStationTimeoutNumericUpDown.Value = 15
                               .DisplayByFrequencyRadioButton.Checked = True
                               ' This radio button is looked up by name through all nested
                               ' containers; indexing the first match throws if no control has
                               ' that name.
                               CType(.Controls.Find("DisplayTimeRadioButton", True)(0), RadioButton).Checked = True
                               .DisplayFullGroundStationNameCheckBox.Checked = True
                               .DisplayDateColumnsCheckBox.Checked = True
                               .PromptOnExitCheckBox.Checked = True
                               .MiscellaneousSettingsSaveButton.PerformClick()
                           End With
                           ' The port text "6000" must be stored as the integer 6000, next to the
                           ' two timeout values taken from the up-down controls.
                           Assert.Equal({6000, 7, 15}, {Settings.InputPortNumber, Settings.HomeSquitterTimeout, Settings.GroundStationTimeout})
                           Assert.Equal(DISPLAYDATAGRIDFORMATBYFREQUENCYTEXT, Settings.DisplayDataGridFormat)
                           ' Picking the time-only radio button must clear the date-and-time flag,
                           ' and the prompt-on-exit box must set its flag.
                           Assert.True(Settings.DataGridDisplayTime And Not Settings.DataGridDisplayDateAndTime And Settings.PromptOnExit)
                           Dim Grid = Window.ActiveFrequencyDataGrid
                           ' With the full-name box checked, the display column shows "Shannon,
                           ' Ireland" rather than the short name.
                           Assert.Equal("Shannon, Ireland", Grid.Rows(0).Cells("DisplayGroundStationName").Value)
                           ' In the by-frequency layout only the first received-at column and the
                           ' first frequency column stay visible.
                           Assert.Equal({True, False, True, False}, {Grid.Columns("ReceivedAt1").Visible, Grid.Columns("ReceivedAt2").Visible, Grid.Columns("Frequency1").Visible, Grid.Columns("Frequency2").Visible})
                       End Sub)
    End Sub

    <Fact>
    Public Sub TheNameAndDateColumnCheckBoxesCountAsChanges()
        OnWindowThread(Sub()
                           Dim Window = LoadMainWindow()
                           ' Each box is tested in its own pass, so one box's change flag cannot
                           ' hide a missing flag on the other.
                           For Each Name In {"DisplayFullGroundStationNameCheckBox", "DisplayDateColumnsCheckBox"}
                               Window.OptionsMiscellaneousSettingsToolStripMenuItem.PerformClick()
                               Dim Dialog = Forms.OptionsMiscellaneousSettingsForm
                               Dim Box = CType(Dialog.Controls.Find(Name, True)(0), CheckBox)
                               ' Inverting the box guarantees a change, whatever state the saved
                               ' settings left it in.
                               Box.Checked = Not Box.Checked
                               ' GetField reads the dialog's private change flag; it must be set
                               ' by the checkbox change alone, before anything is saved.
                               Assert.True(CBool(GetField(Dialog, "OptionsMiscellaneousSettingsChangeMade")))
                               ' The save closes the dialog, so the next pass can open it again
                               ' from the menu.
                               Dialog.MiscellaneousSettingsSaveButton.PerformClick()
                           Next
                       End Sub)
    End Sub

    <Fact>
    Public Sub ANewDateFormatIsWrittenBackIntoTheGridTables()
        WhileListening(Sub(Window)
                           Send(DumphfdlSquitter())
                           ' The squitter is handled after it arrives, so the test waits until the
                           ' station's sort column has been filled before reading it.
                           Assert.True(WaitFor(Function() StationRow("Shannon")("SORTReceivedSQAt") IsNot DBNull.Value))
                           Dim Received = CDate(StationRow("Shannon")("SORTReceivedSQAt"))
                           ' Before any option changes, the display column holds the full
                           ' "yyyyMMdd HH:mm:ss" form of the sortable value.
                           Assert.Equal(Format(Received, "yyyyMMdd HH:mm:ss"), StationRow("Shannon")("ReceivedSQAt"))
                           ' Both short formats are applied in turn; for a squitter received on
                           ' day 7 at 09:30:15, they give "09:30" and then "07/09:30".
                           For Each DateFormat In {"HH:mm", "dd/HH:mm"}
                               Window.OptionsMiscellaneousSettingsToolStripMenuItem.PerformClick()
                               With Forms.OptionsMiscellaneousSettingsForm
                                   ' Both radio buttons are set on every pass, so exactly one of
                                   ' them is checked when the save runs.
                                   CType(.Controls.Find("DisplayTimeRadioButton", True)(0), RadioButton).Checked = (DateFormat = "HH:mm")
                                   .DisplayDayAndTimeRadioButton.Checked = (DateFormat = "dd/HH:mm")
                                   .MiscellaneousSettingsSaveButton.PerformClick()
                               End With
                               ' Both display columns are rebuilt from the stored sortable time,
                               ' so switching formats loses no precision.
                               Assert.Equal(Format(Received, DateFormat), StationRow("Shannon")("ReceivedSQAt"))
                               Assert.Equal(Format(Received, DateFormat), StationRow("Shannon")("ReceivedAt2"))
                           Next
                       End Sub)
    End Sub

    <Fact>
    Public Sub TheIniFileSetsTheFlagsOfEachSection()
        ' The ini text mixes upper- and lower-case keys and values and begins with a ";" line;
        ' each flag must still be read from its own section.
        File.WriteAllText(IniFile, String.Join(vbCrLf, "; HFDL Active Frequencies", "[DEBUGSETTINGS]", "DEBUGSQLITEERRORS=True", "debugpchfdl=true",
                                               "[USERSETTINGS]", "AUTOSTART=False", "[LOGBADDATASETTINGS]", "LOGBADDATAMULTIPSK=TRUE",
                                               "[RESETSETTINGS]", "RESETALLSETTINGS=False", "[STUARTSSETTINGS]", "DISPLAYALLCOLUMNS=True", "TESTSOMETHING1=False"))
        Try
            OnWindowThread(Sub()
                               Dim Window = LoadMainWindow()
                               ' Each flag that the ini sets to True reads True, and the two set
                               ' to False read False.
                               Assert.Equal({True, True, True, True, False, False}, {DebugSQLiteErrors, DebugPCHFDL, LogBadDataMultiPSK, DisplayAllColumns, AutoStart, TestSomething1})
                               ' DISPLAYALLCOLUMNS makes columns visible that are otherwise
                               ' hidden, such as the sortable received time.
                               Assert.True(Window.ActiveFrequencyDataGrid.Columns("SORTReceivedSQAt").Visible)
                           End Sub)
        Finally
            ' The ini is deleted even when an assert fails, so later tests start without it.
            File.Delete(IniFile)
        End Try
    End Sub

    <Fact>
    Public Sub StatisticsShowEachStationsLocalTime()
        ' The ini and the time zone file are written next to the application, where the main
        ' window reads them.
        Dim Folder = HFDLActiveFrequencies.My.MyProject.Application.Info.DirectoryPath
        File.WriteAllText(IniFile, "[STUARTSSETTINGS]" & vbCrLf & "DISPLAYGROUNDSTATIONLOCALTIMES=True" & vbCrLf)
        ' After the ";" header line, the single entry maps station 1 to the Asia/Karachi zone,
        ' which has no daylight saving and so is always UTC+5.
        File.WriteAllText(Path.Combine(Folder, HFDLGROUNDSTATIONSTIMEZONEFILENAMETEXT), "; id,name,country,time zone" & vbCrLf & "1,Karachi,Pakistan,Asia/Karachi" & vbCrLf)
        Try
            OnWindowThread(Sub()
                               Dim Window = LoadMainWindow()
                               Window.StatisticsToolStripMenuItem.PerformClick()
                               Dim Statistics = Forms.StatisticsForm
                               ' The expected local time is built from UTC plus five hours,
                               ' independent of the machine's own zone.
                               Dim Karachi = Now.ToUniversalTime().AddHours(5)
                               ' The label line pads the name and country to 30 characters before
                               ' "Local time = ", then gives the weekday, the month and the day
                               ' number; the check stops at the day number.
                               Assert.True(WaitFor(Function() Statistics.LocalTimeLabel.Text.Contains("Karachi, Pakistan".PadRight(30) & "Local time = " & Format(Karachi, "ddd MMM ") & Karachi.Day)))
                               Assert.StartsWith("Time now = " & Format(Now.ToUniversalTime(), "ddd MMM "), Statistics.LocalTimeLabel.Text)
                               Statistics.Close()
                           End Sub)
        Finally
            File.Delete(IniFile)
            File.Delete(Path.Combine(Folder, HFDLGROUNDSTATIONSTIMEZONEFILENAMETEXT))
            ' The flag was read from the ini when the window loaded and stays set after the file
            ' is deleted, so it is cleared directly.
            DisplayGroundStationLocalTimes = False
        End Try
    End Sub

    <Fact>
    Public Sub DaysTakeTheirOrdinalSuffix()
        ' getNumberWithSuffix is a non-public shared method, so it is found by reflection and
        ' invoked with Nothing as its target.
        Dim Suffix = GetType(HFDLSystemTableModule).GetMethod("getNumberWithSuffix", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static)
        ' 11, 12 and 13 take "th", while 21, 22, 23 and 31 take "st", "nd" and "rd", so the suffix
        ' depends on the last two digits rather than only on the last one.
        Assert.Equal({"1st", "2nd", "3rd", "4th", "11th", "12th", "13th", "21st", "22nd", "23rd", "31st"},
                     {1, 2, 3, 4, 11, 12, 13, 21, 22, 23, 31}.Select(Function(Day) CStr(Suffix.Invoke(Nothing, {Day}))))
    End Sub

End Class
