''' <summary>
''' The main window behind the expiry check, Start, and squitters from each decoder.
''' </summary>
Public Class ListenerTests

    <Fact>
    Public Sub MainWindowLoadsOneRowPerStation()
        OnWindowThread(Sub()
                           Dim Window = LoadMainWindow()
                           ' Rows come in load order, not sorted by name.
                           Assert.Equal({"Shannon", "Reykjavik", "Riverhead"}, Window.ActiveFrequencyDataGrid.Rows.Cast(Of DataGridViewRow).Select(Function(Row) CStr(Row.Cells("DisplayGroundStationName").Value)))
                           Assert.Equal("Gnd Station", Window.ActiveFrequencyDataGrid.Columns("DisplayGroundStationName").HeaderText)
                           ' The SORTReceivedSQAt column exists only for sorting and is kept
                           ' hidden.
                           Assert.False(Window.ActiveFrequencyDataGrid.Columns("SORTReceivedSQAt").Visible)
                           ' Start is enabled before listening begins.
                           Assert.True(Window.StartToolStripMenuItem.Enabled)
                       End Sub)
    End Sub

    <Fact>
    Public Sub StartCreatesDatabaseDeletesOpenRecordsAndListens()
        OnWindowThread(Sub()
                           Dim Window = LoadMainWindow()
                           ' The database is placed in the log folder next to this test's logs.
                           HFDLActiveFrequenciesDatabaseFilename = Path.Combine(LogFolder, "HFDLActiveFrequencies.sqb")
                           Dim Database As New SQLiteDBHFDLActiveFrequenciesClass
                           Database.SetHFDLActiveDatabaseFilename(HFDLActiveFrequenciesDatabaseFilename)
                           Database.CreateHFDLActiveFrequenciesDB()
                           ' One record with no deactivation, for Shannon 8942, stands for an open
                           ' record left from an earlier run.
                           Database.InsertActivatedData({New ActiveFrequencyDataStructure With {.GroundStationName = "Shannon", .Frequency = "8942", .ActivatedAt = Now, .ActivatedBy = "Shannon"}})
                           Assert.Equal(1, DatabaseRecords("Shannon", "8942").Rows.Count)

                           StartListening(Window)
                           StopListening(Window)
                           ' After Start, that open record is gone.
                           Assert.Equal(0, DatabaseRecords("Shannon", "8942").Rows.Count)
                           ' After the stop, the status still reads running and Start stays
                           ' disabled.
                           Assert.Equal(ApplicationStatusEnum.APPLICATIONSTATUSRUNNING, ApplicationStatus)
                           Assert.False(Window.StartToolStripMenuItem.Enabled)
                       End Sub)
    End Sub

    <Fact>
    Public Sub AutostartInTheIniFileStartsListeningAtLoad()
        ' The ini file with AUTOSTART=True must exist before load. The outer Finally deletes it so
        ' that later tests load without it.
        File.WriteAllText(IniFile, "[USERSETTINGS]" & vbCrLf & "AUTOSTART=True" & vbCrLf)
        Try
            OnWindowThread(Sub()
                               Dim Window = LoadMainWindow()
                               Try
                                   ' A busy worker and a created database show that listening
                                   ' began during load without Start being clicked.
                                   Assert.True(ReadHFDLActiveFrequenciesDataBackgroundWorker.IsBusy)
                                   Assert.True(File.Exists(Path.Combine(LogFolder, "HFDLActiveFrequencies.sqb")))
                               Finally
                                   ' Stopping in Finally means a failed assert cannot leave the
                                   ' worker running into the next test.
                                   StopListening(Window)
                               End Try
                           End Sub)
        Finally
            File.Delete(IniFile)
        End Try
    End Sub

    <Fact>
    Public Sub DumphfdlSquitterReachesGridLogsAndDatabase()
        WhileListening(Sub(Window)
                           Send(DumphfdlSquitter())
                           ' Row 0 is Shannon, the sender, and its status becomes Squitter.
                           Assert.True(WaitFor(Function() Window.ActiveFrequencyDataGrid.Rows(0).Cells("Status").Value.ToString = "Squitter"))
                           ' Shannon's frequencies land in Frequency1 and Frequency2 as 11384 and
                           ' then 8942.
                           Assert.Equal({11384, 8942}, {StationRow("Shannon")("Frequency1"), StationRow("Shannon")("Frequency2")})
                           Assert.Equal(5720, StationRow("Reykjavik")("Frequency1"))
                           ' Reykjavik, which is listed in Shannon's squitter, gets its frequency
                           ' but no status. Only the sending station is marked.
                           Assert.Equal("", StationRow("Reykjavik")("Status"))
                           Assert.Equal(3, LogFile("HFDLReceivedFrequencies").Split({vbCrLf}, StringSplitOptions.RemoveEmptyEntries).Length)
                           ' Activation lines read "sender Activated,station,frequency,".
                           Assert.Contains("Shannon Activated,Reykjavik,5720,", LogFile("HFDLActiveFrequencies"))
                           Dim Records = DatabaseRecords("Shannon", "11384")
                           Assert.Equal("Shannon", Records.Rows(0)("ActivatedBy"))
                           ' The new record has no DeActivatedAt, so it is still open.
                           Assert.True(IsDBNull(Records.Rows(0)("DeActivatedAt")))
                       End Sub)
    End Sub

    <Fact>
    Public Sub PCHFDLSquitterReachesGridLogsAndDatabase()
        WhileListening(Sub(Window)
                           ' A PC-HFDL time has no date. Sent two minutes ago, the squitter keeps the date of then, the
                           ' day before when .ci/run runs this test again just after UTC midnight.
                           Dim SentAt = Now.ToUniversalTime().AddMinutes(-2)
                           Send(PCHFDLSquitter(MinutesAgo:=2))
                           Assert.True(WaitFor(Function() StationRow("Riverhead")("Frequency1") IsNot DBNull.Value))
                           Assert.Equal(8843, StationRow("Riverhead")("Frequency1"))
                           Assert.Equal("Squitter", StationRow("Shannon")("Status"))
                           ' The received log line carries the sending date in the form yyyyMMdd,
                           ' followed by a space.
                           Assert.Contains("Shannon," & Format(SentAt, "yyyyMMdd "), LogFile("HFDLReceivedFrequencies"))
                           Assert.Contains(",Riverhead,8843", LogFile("HFDLReceivedFrequencies"))
                           Assert.Contains("Shannon Activated,Riverhead,8843,", LogFile("HFDLActiveFrequencies"))
                           ' Exactly one record is written for the frequency the PC-HFDL message
                           ' reported.
                           Assert.Equal(1, DatabaseRecords("Riverhead", "8843").Rows.Count)
                       End Sub)
    End Sub

    <Fact>
    Public Sub MultiPSKSquitterReachesGridLogsAndDatabase()
        WhileListening(Sub(Window)
                           Send(MultiPSKSquitter())
                           Assert.True(WaitFor(Function() StationRow("Reykjavik")("Frequency1") IsNot DBNull.Value))
                           ' The message lists 5720 then 8977, but the grid holds them as 8977
                           ' then 5720.
                           Assert.Equal({8977, 5720}, {StationRow("Reykjavik")("Frequency1"), StationRow("Reykjavik")("Frequency2")})
                           Assert.Equal("Squitter", StationRow("Reykjavik")("Status"))
                           Assert.Contains("Reykjavik Activated,Reykjavik,8977,", LogFile("HFDLActiveFrequencies"))
                           Assert.Equal(1, DatabaseRecords("Reykjavik", "5720").Rows.Count)
                       End Sub)
    End Sub

    <Fact>
    Public Sub DroppedFrequencyIsDeactivated()
        WhileListening(Sub(Window)
                           Send(DumphfdlSquitter())
                           Assert.True(WaitFor(Function() StationRow("Shannon")("Frequency2") IsNot DBNull.Value))
                           ' The second squitter lists only 8942, so 11384 is dropped. Frequency2
                           ' empties and 8942 moves into Frequency1. The 11384 record is closed
                           ' with Shannon as the deactivator, while the 8942 record stays open.
                           Send(DumphfdlSquitter(ShannonFrequencies:="8942.0"))
                           Assert.True(WaitFor(Function() StationRow("Shannon")("Frequency2") Is DBNull.Value))
                           Assert.Equal(8942, StationRow("Shannon")("Frequency1"))
                           Assert.Contains("Shannon DeActivated,Shannon,11384,", LogFile("HFDLActiveFrequencies"))
                           Dim Records = DatabaseRecords("Shannon", "11384")
                           Assert.False(IsDBNull(Records.Rows(0)("DeActivatedAt")))
                           Assert.Equal("Shannon", Records.Rows(0)("DeActivatedBy"))
                           Assert.True(IsDBNull(DatabaseRecords("Shannon", "8942").Rows(0)("DeActivatedAt")))
                       End Sub)
    End Sub

    <Fact>
    Public Sub UnknownStationGoesToBadDataAndTheMessageIsDropped()
        WhileListening(Sub(Window)
                           ' Gander is not a known station, so the whole message is dropped.
                           ' Nothing reaches the received log, and Reykjavik, also listed in it,
                           ' stays empty.
                           Send(DumphfdlSquitter(Station:="Gander"))
                           Assert.True(WaitFor(Function() LogFile("HFDLActiveFrequencies_BadData").Contains("Ground Station name Gander not found")))
                           Assert.Equal("", LogFile("HFDLReceivedFrequencies"))
                           Assert.True(IsDBNull(StationRow("Reykjavik")("Frequency1")))
                       End Sub)
    End Sub

    <Fact>
    Public Sub SquittersThatGiveNoFrequencyAreDroppedAndListeningGoesOn()
        WhileListening(Sub(Window)
                           ' Each of the first three messages loses what gives it frequencies: the
                           ' dumphfdl freqs line goes, the PC-HFDL lines are joined into one, and
                           ' the MultiPSK frequency list is cut. The fourth message is whole, and
                           ' the received log must hold no blank line left by the others.
                           Send(DumphfdlSquitter(ReykjavikFrequencies:="").Replace("   freqs line" & vbLf, ""))
                           Send(PCHFDLSquitter().Replace(vbCrLf, " "))
                           Send(MultiPSKSquitter().Replace(" 5720.0 kHz 8977.0 kHz", ""))
                           Send(DumphfdlSquitter())
                           Assert.True(WaitFor(Function() StationRow("Shannon")("Frequency1") IsNot DBNull.Value))
                           Assert.DoesNotContain(vbCrLf & vbCrLf, LogFile("HFDLReceivedFrequencies"))
                       End Sub)
    End Sub

    <Fact>
    Public Sub FrequenciesAndVersionsTheTableDoesNotHoldAreRejected()
        ' The ini file turns on dumphfdl bad-data logging before load, and the Finally removes it
        ' afterwards.
        File.WriteAllText(IniFile, "[LOGBADDATASETTINGS]" & vbCrLf & "LOGBADDATADUMPHFDL=True" & vbCrLf)
        Try
            WhileListening(Sub(Window)
                               ' A frequency that the table does not hold for the station drops the message.
                               Send(DumphfdlSquitter(ShannonFrequencies:="8942.0, 8977.0"))
                               ' 8977 is not held for Shannon, so the message is rejected and the
                               ' reason is logged.
                               Assert.True(WaitFor(Function() LogFile("HFDLActiveFrequencies_BadData").Contains("Incorrect frequency 8977 assigned to Shannon")))
                               ' So does one that is not of 4 or 5 digits.
                               Send(DumphfdlSquitter(ShannonFrequencies:="8942.0, 123.0"))
                               Assert.True(WaitFor(Function() LogFile("HFDLActiveFrequencies_BadData").Contains("Invalid frequency 123 in Shannon")))
                               ' Neither rejected message wrote to the received log.
                               Assert.Equal("", LogFile("HFDLReceivedFrequencies"))
                               ' Another table version is logged, and the message is still taken.
                               Send(DumphfdlSquitter(Version:=50))
                               Assert.True(WaitFor(Function() StationRow("Shannon")("Frequency1") IsNot DBNull.Value))
                               ' Version 50 against the table's 51 is only logged. The message is
                               ' still stored, and no alert opens.
                               Assert.Contains("version 50 is not the same as your defined System Table version 51", LogFile("HFDLActiveFrequencies_BadData"))
                               Assert.Empty(Application.OpenForms.Cast(Of Form).Where(Function(Open) Open.Text = "System Table Alert"))
                           End Sub)
        Finally
            File.Delete(IniFile)
        End Try
    End Sub

    <Fact>
    Public Sub NextTableVersionOpensTheAlertWithItsThreeFields()
        WhileListening(Sub(Window)
                           ' A squitter from one station only: the alert names it while its line is parsed.
                           Dim Message = DumphfdlSquitter(Version:=52, Station:="Riverhead", ShannonFrequencies:="8843.0", ReykjavikFrequencies:="")
                           Send(Message)
                           Assert.True(WaitFor(Function() Application.OpenForms.Cast(Of Form).Any(Function(Open) Open.Text = "System Table Alert")))
                           Dim Alert = HFDLActiveFrequencies.My.MyProject.Forms.AlertForm
                           Assert.Equal("*** POSSIBLE NEW SYSTEM TABLE 52 Also check 'BadData' file ***", Alert.AlertLabel.Text)
                           ' The rich text box's line ends are normalised to LF before comparing.
                           ' The text is a "Received from" line, a blank line, and then the whole
                           ' message.
                           Assert.Equal("Received from Riverhead using dumphfdl" & vbLf & vbLf & Message, Alert.AlertRichTextBox.Text.Replace(vbCrLf, vbLf))
                           Alert.Close()
                       End Sub)
    End Sub

    <Fact>
    Public Sub PCHFDLReadsAThreeDigitTableVersion()
        WhileListening(Sub(Window)
                           ' The table is rewritten at version 167 and loaded again, so the alert
                           ' opens only if DB = 168 is read with all three digits.
                           File.WriteAllText(Settings.HFDLSystemTableFilename, DUMPHFDLSYSTEMTABLE.Replace("version = 51", "version = 167"))
                           LoadHFDLSystemTable(Settings.HFDLSystemTableFilename)
                           Send(PCHFDLSquitter().Replace("DB = 51", "DB = 168"))
                           Assert.True(WaitFor(Function() Application.OpenForms.Cast(Of Form).Any(Function(Open) Open.Text = "System Table Alert")))
                           Assert.StartsWith("Received from Shannon using PC-HFDL", HFDLActiveFrequencies.My.MyProject.Forms.AlertForm.AlertRichTextBox.Text)
                           HFDLActiveFrequencies.My.MyProject.Forms.AlertForm.Close()
                       End Sub)
    End Sub

    <Fact>
    Public Sub PCHFDLDatagramWithoutAFinalLineBreakIsTaken()
        WhileListening(Sub(Window)
                           ' TrimEnd removes the final line break, and the message must still be
                           ' taken.
                           Send(PCHFDLSquitter().TrimEnd())
                           Assert.True(WaitFor(Function() StationRow("Riverhead")("Frequency1") IsNot DBNull.Value))
                       End Sub)
    End Sub

    <Fact>
    Public Sub AMessageWithALaterLineThatGivesNoStationIsDroppedWhole()
        WhileListening(Sub(Window)
                           ' Each message has an extra line appended after a valid squitter. The
                           ' whole message must be dropped, leaving Reykjavik and Riverhead empty
                           ' with no log line, no "Error 7" and no record.
                           Send(MultiPSKSquitter() & Format(Now.ToUniversalTime(), "HH:mm:ss") & " UTC Gander (Canada) 10027.0 kHz" & vbCrLf)
                           Send(PCHFDLSquitter() & "-Active freqs (Hz) 5720 KHz  [ 1]" & vbCrLf)
                           Send(PCHFDLSquitter() & "Reykjavik Active freqs (Hz) 5720 KHz  [ 1]" & vbCrLf)
                           ' Messages are taken in turn, so once the next one is in the grid the others are done with.
                           Send(DumphfdlSquitter(ReykjavikFrequencies:=""))
                           Assert.True(WaitFor(Function() StationRow("Shannon")("Frequency1") IsNot DBNull.Value))
                           Assert.True(IsDBNull(StationRow("Reykjavik")("Frequency1")))
                           Assert.True(IsDBNull(StationRow("Riverhead")("Frequency1")))
                           Assert.DoesNotContain("Reykjavik", LogFile("HFDLActiveFrequencies"))
                           Assert.DoesNotContain("Error 7", LogFile("HFDLActiveFrequencies_BadData"))
                           Assert.Equal(0, DatabaseRecords("Reykjavik", "5720").Rows.Count)
                       End Sub)
    End Sub

    <Fact>
    Public Sub AFrequencyAnotherStationNewlyReportsIsStored()
        WhileListening(Sub(Window)
                           Send(DumphfdlSquitter())
                           Assert.True(WaitFor(Function() StationRow("Reykjavik")("Frequency1") IsNot DBNull.Value))
                           ' Shannon now also lists 8977 for Reykjavik. The new frequency is
                           ' stored with Shannon, the sender, as the activator.
                           Send(DumphfdlSquitter(ReykjavikFrequencies:="5720.0, 8977.0"))
                           Assert.True(WaitFor(Function() StationRow("Reykjavik")("Frequency2") IsNot DBNull.Value))
                           Assert.Contains("Shannon Activated,Reykjavik,8977,", LogFile("HFDLActiveFrequencies"))
                           Assert.Equal("Shannon", DatabaseRecords("Reykjavik", "8977").Rows(0)("ActivatedBy"))
                       End Sub)
    End Sub

    <Fact>
    Public Sub AStationListedWithoutFrequenciesLeavesTheOthersStored()
        WhileListening(Sub(Window)
                           ' Reykjavik's ID line stays but its freqs line is removed. Shannon's
                           ' frequencies must still be stored, with no "Error 7".
                           Send(DumphfdlSquitter().Replace("ID: Reykjavik" & vbLf & "   freqs line" & vbLf, "ID: Reykjavik" & vbLf))
                           Assert.True(WaitFor(Function() StationRow("Shannon")("Frequency1") IsNot DBNull.Value))
                           Assert.Equal(1, DatabaseRecords("Shannon", "8942").Rows.Count)
                           Assert.DoesNotContain("Error 7", LogFile("HFDLActiveFrequencies_BadData"))
                       End Sub)
    End Sub

    <Fact>
    Public Sub DisplayByFrequencyHasOneRowPerStationAndFrequency()
        ' Runs with DISPLAYDATAGRIDFORMATBYFREQUENCYTEXT passed to WhileListening.
        WhileListening(Sub(Window)
                           Send(DumphfdlSquitter())
                           ' The by-frequency table holds one frequency per row, so a filter on
                           ' Frequency1 finds Shannon's 11384 row.
                           Assert.True(WaitFor(Function() DisplayDataTableByFrequency.Select("Frequency1 = 11384").Length = 1))
                           Dim Rows = DisplayDataTableByFrequency.Select("", "GroundStationName, Frequency1").Select(Function(Row) Row("GroundStationName") & " " & Row("Frequency1").ToString & " " & Row("Status").ToString)
                           ' There is one row per station and frequency: Shannon has two rows, and
                           ' Riverhead, with none, keeps one blank row. Only the sender's rows
                           ' show Squitter.
                           Assert.Equal({"Reykjavik 5720 ", "Riverhead  ", "Shannon 8942 Squitter", "Shannon 11384 Squitter"}, Rows)
                           ' Each row holds a single frequency, so the Frequency2 column is
                           ' hidden.
                           Assert.False(Window.ActiveFrequencyDataGrid.Columns("Frequency2").Visible)
                       End Sub, DISPLAYDATAGRIDFORMATBYFREQUENCYTEXT)
    End Sub

End Class
