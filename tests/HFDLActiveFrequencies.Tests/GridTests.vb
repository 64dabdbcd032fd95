Imports System.ComponentModel

''' <summary>
''' Timeouts, sorting, selecting, Save Data Grid, Statistics, roll-over and Exit.
''' </summary>
Public Class GridTests

    ''' <summary>
    ''' Raises the click through the grid's protected OnColumnHeaderMouseClick with a row index of
    ''' -1, which is the header row, so the form's sort handler runs just as it would for a left
    ''' click on that header.
    ''' </summary>
    Private Shared Sub ClickHeader(Window As MainForm, ColumnName As String)
        Dim Column = Window.ActiveFrequencyDataGrid.Columns(ColumnName).Index
        Invoke(Window.ActiveFrequencyDataGrid, "OnColumnHeaderMouseClick", New DataGridViewCellMouseEventArgs(Column, -1, 0, 0, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0)))
    End Sub

    ''' <summary>
    ''' Reads GroundStationName from each row in display order, so a test can check the order a sort
    ''' leaves.
    ''' </summary>
    Private Shared Function GridStations(Window As MainForm) As String()
        Return Window.ActiveFrequencyDataGrid.Rows.Cast(Of DataGridViewRow).Select(Function(Row) CStr(Row.Cells("GroundStationName").Value)).ToArray
    End Function

    <Fact>
    Public Sub OldSquittersTimeOutWithTheirColour()
        ' A squitter stamped 20 minutes old is past the ground station limit. The first row must
        ' turn to Timeout, lose its home squitter flag and take the timeout colour, while row 2,
        ' which no squitter named, keeps an empty status.
        WhileListening(Sub(Window)
                           Send(DumphfdlSquitter(MinutesAgo:=20))
                           ' WaitFor polls because the squitter comes in through the listener, so
                           ' asserting at once would race it.
                           Assert.True(WaitFor(Function() Window.ActiveFrequencyDataGrid.Rows(0).Cells("Status").Value.ToString = "Timeout"))
                           Assert.False(CBool(StationRow("Shannon")("HomeSquitter")))
                           Assert.Equal(Settings.ColourGroundStationTimeoutColour, Window.ActiveFrequencyDataGrid.Rows(0).DefaultCellStyle.BackColor)
                           Assert.Equal("", Window.ActiveFrequencyDataGrid.Rows(2).Cells("Status").Value.ToString)
                       End Sub)
    End Sub

    <Fact>
    Public Sub TimeoutsOnEachSideOfTheirLimits()
        OnWindowThread(Sub()
                           Dim Window = LoadMainWindow()
                           ' UTC is taken once so every offset below counts from the same instant.
                           Dim UTC = Now.ToUniversalTime()
                           ' Home squitters time out after HomeSquitterTimeout (5) minutes.
                           For Each Station In {"Shannon", "Reykjavik"}
                               StationRow(Station)("HomeSquitter") = True
                           Next
                           ' Four minutes is one under the 5-minute home limit and six is one
                           ' over, so Shannon keeps its flag and Reykjavik loses it.
                           StationRow("Shannon")("SORTReceivedSQAt") = UTC.AddMinutes(-4)
                           StationRow("Reykjavik")("SORTReceivedSQAt") = UTC.AddMinutes(-6)
                           Invoke(Window, "CheckHomeSquitters")
                           Assert.True(CBool(StationRow("Shannon")("HomeSquitter")))
                           Assert.False(CBool(StationRow("Reykjavik")("HomeSquitter")))

                           ' Other stations time out after GroundStationTimeout (10) minutes; a home station never.
                           StationRow("Shannon")("SORTReceivedSQAt") = UTC.AddMinutes(-30)
                           ' Riverhead at 11 minutes is one past the 10-minute limit. Shannon at
                           ' 30 minutes stays blank because its HomeSquitter flag is still True
                           ' from above. Reykjavik at 6 minutes is under the limit.
                           StationRow("Riverhead")("SORTReceivedSQAt") = UTC.AddMinutes(-11)
                           Invoke(Window, "CheckGroundStationTimeOut", False)
                           Assert.Equal({"", "", "Timeout"}, {"Shannon", "Reykjavik", "Riverhead"}.Select(Function(Station) StationRow(Station)("Status").ToString))

                           ' By frequency, a home frequency times out too.
                           DisplayDataTableByFrequency.Rows(0)("HomeSquitter") = True
                           ' Row 0 is flagged as home, yet at 11 minutes it still times out,
                           ' unlike in the by-station check. Row 1 at 9 minutes is under the
                           ' 10-minute limit.
                           DisplayDataTableByFrequency.Rows(0)("SORTReceivedSQAt") = UTC.AddMinutes(-11)
                           DisplayDataTableByFrequency.Rows(1)("SORTReceivedSQAt") = UTC.AddMinutes(-9)
                           Invoke(Window, "CheckFrequencyTimeOut", False)
                           ' Both flags are compared as one array, so a failure shows both values.
                           Assert.Equal({True, False}, {CBool(DisplayDataTableByFrequency.Rows(0)("TimeOut")), CBool(DisplayDataTableByFrequency.Rows(1)("TimeOut"))})
                       End Sub)
    End Sub

    <Fact>
    Public Sub HeaderClickSortsAndASecondClickReverses()
        OnWindowThread(Sub()
                           Dim Window = LoadMainWindow()
                           ' The first click sorts by name ascending and sets the glyph on that
                           ' column only. HFDLGndStnId, which the grid is sorted by at load, loses
                           ' its glyph.
                           ClickHeader(Window, "DisplayGroundStationName")
                           Assert.Equal({"Reykjavik", "Riverhead", "Shannon"}, GridStations(Window))
                           Assert.Equal(SortOrder.Ascending, Window.ActiveFrequencyDataGrid.Columns("DisplayGroundStationName").HeaderCell.SortGlyphDirection)
                           Assert.Equal(SortOrder.None, Window.ActiveFrequencyDataGrid.Columns("HFDLGndStnId").HeaderCell.SortGlyphDirection)
                           ' A second click on the same column reverses the order and the glyph.
                           ClickHeader(Window, "DisplayGroundStationName")
                           Assert.Equal({"Shannon", "Riverhead", "Reykjavik"}, GridStations(Window))
                           Assert.Equal(SortOrder.Descending, Window.ActiveFrequencyDataGrid.Columns("DisplayGroundStationName").HeaderCell.SortGlyphDirection)
                       End Sub)
    End Sub

    <Fact>
    Public Sub SortUsesTheSortCompanionThenThePreviousColumn()
        OnWindowThread(Sub()
                           Dim Window = LoadMainWindow()
                           Dim Binding = CType(GetField(Window, "ActiveFrequencyBindingSource"), BindingSource)
                           ' At load the binding source sorts by station id and then by name, both
                           ' ascending.
                           Assert.Equal("HFDLGndStnId ASC, DisplayGroundStationName ASC", Binding.Sort)
                           ClickHeader(Window, "DisplayGroundStationName")
                           ClickHeader(Window, "DisplayGroundStationName")
                           ' After two clicks on name (descending), clicking ReceivedSQAt sorts by
                           ' its hidden SORTReceivedSQAt companion. The previous column is kept
                           ' with its direction as the tie-breaker.
                           ClickHeader(Window, "ReceivedSQAt")
                           Assert.Equal("SORTReceivedSQAt ASC, DisplayGroundStationName DESC", Binding.Sort)
                           Assert.Equal(SortOrder.Ascending, Window.ActiveFrequencyDataGrid.Columns("ReceivedSQAt").HeaderCell.SortGlyphDirection)
                       End Sub)
    End Sub

    <Fact>
    Public Sub ClickingARowGivesItTheSelectedColour()
        OnWindowThread(Sub()
                           Dim Window = LoadMainWindow()
                           ' Row 1 is Reykjavik in load order (Shannon, Reykjavik, Riverhead). The
                           ' click lands 2 pixels inside the name cell so that hit-testing finds
                           ' that cell.
                           Dim Cell = Window.ActiveFrequencyDataGrid.GetCellDisplayRectangle(Window.ActiveFrequencyDataGrid.Columns("DisplayGroundStationName").Index, 1, False)
                           Dim Click As New MouseEventArgs(MouseButtons.Left, 1, Cell.X + 2, Cell.Y + 2, 0)
                           ' Down and up are both raised, as a real click would send them.
                           Invoke(Window.ActiveFrequencyDataGrid, "OnMouseDown", Click)
                           Invoke(Window.ActiveFrequencyDataGrid, "OnMouseUp", Click)
                           Assert.True(CBool(StationRow("Reykjavik")("Selected")))
                           Assert.Equal(Settings.ColourSelectedColour, Window.ActiveFrequencyDataGrid.Rows(1).DefaultCellStyle.BackColor)
                           ' Row 0 keeps the background colour, so the selected colour goes only
                           ' to the clicked row.
                           Assert.Equal(Settings.ColourBackgroundColour, Window.ActiveFrequencyDataGrid.Rows(0).DefaultCellStyle.BackColor)
                       End Sub)
    End Sub

    <Fact>
    Public Sub SaveDataGridWritesTheCsvAndTheBoxedReport()
        WhileListening(Sub(Window)
                           Send(PCHFDLSquitter())
                           ' Waits until row 2 (Riverhead) holds the PC-HFDL frequency, so the
                           ' saved grid has data in it.
                           Assert.True(WaitFor(Function() Window.ActiveFrequencyDataGrid.Rows(2).Cells("Frequency1").Value IsNot DBNull.Value))
                           ' The grid is already sorted by HFDLGndStnId ascending at load, so one
                           ' click makes it descending, which the report caption then names.
                           ClickHeader(Window, "HFDLGndStnId")
                           Window.SaveDataGridToolStripMenuItem.PerformClick()
                           ' Single fails if more than one file matches, so exactly one save must
                           ' exist.
                           Dim Csv = File.ReadAllLines(Directory.GetFiles(LogFolder, "HFDLActiveFrequencies_SavedDataGrid_*.csv").Single)
                           ' The "sep=" line tells spreadsheet programs that the delimiter is a
                           ' tab.
                           Assert.Equal("sep=" & vbTab, Csv(0))
                           Assert.Equal(String.Join(vbTab, "Received Sqtr", "HFDL Id", "Gnd Station", "Freq", "Freq", "Freq", "Freq", "Status"), Csv(1))
                           ' Five lines in all: the separator line, the header, and one line for
                           ' each of the three stations.
                           Assert.Equal(5, Csv.Length)
                           Dim Report = File.ReadAllLines(Directory.GetFiles(LogFolder, "HFDLActiveFrequencies_SavedDataGrid_*.log").Single)
                           Assert.Equal("|Received Sqtr    |HFDL Id|Gnd Station|Freq |Freq|Freq|Freq|Status  |", Report(3))
                           ' Substring(18) skips the leading bar and the 17-character time cell.
                           ' What is left is id 3, left-aligned in 7 places, then the name, then
                           ' 8843 right-aligned in the 5-wide Freq cell.
                           Assert.Equal("|3      |Riverhead  | 8843|    |    |    |        |", Report(4).Substring(18))
                           Assert.Equal("| Sorted Column = 'HFDL Id' Descending", Report(1).TrimEnd("|"c, " "c))
                           ' The top border is dashes as wide as the header line without its two
                           ' outer bars.
                           Assert.Equal(New String("-"c, Report(3).Length - 2), Report(0).Trim("|"c))
                           Assert.Equal("Data Grid saved", Window.StatusToolStripLabel.Text)
                           ' With one narrow column shown, the sort caption is longer than the border and is written whole.
                           For Each Saved In Directory.GetFiles(LogFolder, "HFDLActiveFrequencies_SavedDataGrid_*")
                               File.Delete(Saved)
                           Next
                           For Each Column As DataGridViewColumn In Window.ActiveFrequencyDataGrid.Columns
                               ' Only Frequency1 stays visible, so the table is one cell, "|Freq
                               ' |", with a 5-dash border.
                               Column.Visible = Column.Name = "Frequency1"
                           Next
                           Window.SaveDataGridToolStripMenuItem.PerformClick()
                           Report = File.ReadAllLines(Directory.GetFiles(LogFolder, "HFDLActiveFrequencies_SavedDataGrid_*.log").Single)
                           ' The 38-character caption is longer than the 7-character border line
                           ' and must still appear whole.
                           Assert.Equal({"|-----|", "| Sorted Column = 'HFDL Id' Descending|", "|-----|", "|Freq |"}, Report.Take(4))
                       End Sub)
    End Sub

    <Fact>
    Public Sub StatisticsCountsMessagesAndASecondRequestBringsItForward()
        WhileListening(Sub(Window)
                           ' The counter is read before sending, so the check holds whatever
                           ' earlier tests have counted.
                           Dim Before = dumphfdlCounter
                           Send(DumphfdlSquitter())
                           Assert.True(WaitFor(Function() dumphfdlCounter = Before + 1))
                           Window.StatisticsToolStripMenuItem.PerformClick()
                           ' The default form instance is read, which is the one the menu shows.
                           Dim Statistics = HFDLActiveFrequencies.My.MyProject.Forms.StatisticsForm
                           Assert.True(WaitFor(Function() Statistics.dumphfdlMessageLabel.Text = "dumphfdl Squitter Messages = " & (Before + 1)))
                           Assert.Equal("PC-HFDL Squitter Messages = " & PCHFDLCounter, Statistics.PCHFDLMessageLabel.Text)
                           ' The form is minimised and then asked for again. It must come back to
                           ' Normal, and Assert.Single checks that no second Statistics form was
                           ' opened.
                           Statistics.WindowState = FormWindowState.Minimized
                           Window.StatisticsToolStripMenuItem.PerformClick()
                           Assert.Equal(FormWindowState.Normal, Statistics.WindowState)
                           Assert.Single(Application.OpenForms.Cast(Of Form).Where(Function(Open) TypeOf Open Is StatisticsForm))
                           Statistics.Close()
                           ' Closing the form clears the StatisticsFormDisplayed flag.
                           Assert.False(StatisticsFormDisplayed)
                       End Sub)
    End Sub

    <Fact>
    Public Sub LogFilesRollOverAtUTCMidnight()
        OnWindowThread(Sub()
                           Dim Window = LoadMainWindow()
                           ' This is today's UTC date in the yyyyMMdd form the log names use.
                           Dim Today = Format(Now.ToUniversalTime(), "yyyyMMdd")
                           ' Setting the log day to yesterday makes the tick see a day change.
                           CurrentLogFileDay = Now.ToUniversalTime().AddDays(-1).Day
                           HFDLActiveFrequenciesDebugFilename = Path.Combine(LogFolder, "HFDLActiveFrequencies_Debug_yesterday.txt")
                           ' The received-frequencies name is blanked, so the assertion below
                           ' shows the tick sets it again.
                           HFDLReceivedFrequenciesLogFilename = ""
                           ' The Tick handler is called directly with the timer as sender, so the
                           ' test does not wait for the timer.
                           Invoke(Window, "MidnightRolloverTimer_Tick", Window.MidnightRolloverTimer, EventArgs.Empty)
                           Assert.Equal(Now.ToUniversalTime().Day, CurrentLogFileDay)
                           Assert.Equal(LogFolder & "\HFDLReceivedFrequencies_" & Today & ".txt", HFDLReceivedFrequenciesLogFilename)
                           Assert.Equal(LogFolder & "\HFDLActiveFrequencies_" & Today & ".txt", HFDLActiveFrequenciesLogFilename)
                           Assert.Equal(LogFolder & "\HFDLActiveFrequencies_BadData_" & Today & ".txt", HFDLActiveFrequenciesBadDataFilename)
                           ' The last line of the debug log must name today's date after "Created
                           ' at".
                           Assert.Contains("Created at " & Today, LogFile("HFDLActiveFrequencies_Debug").Split({vbLf}, StringSplitOptions.RemoveEmptyEntries).Last)
                       End Sub)
    End Sub

    <Fact>
    Public Sub ColumnWidthsAreSavedAndRestoredAtTheNextLoad()
        OnWindowThread(Sub()
                           Dim Window = LoadMainWindow()
                           ' DisplayGroundStationName is entry 3 of the comma list in
                           ' DataGridColumnWidths. Changing the width updates the setting straight
                           ' away.
                           Window.ActiveFrequencyDataGrid.Columns("DisplayGroundStationName").Width = 150
                           Assert.Equal("150", Settings.DataGridColumnWidths.Split(","c)(3))
                           ' Loading the form again reads the stored widths back onto the columns.
                           Window.LoadMainForm()
                           Assert.Equal(150, Window.ActiveFrequencyDataGrid.Columns("DisplayGroundStationName").Width)
                       End Sub)
    End Sub

    <Fact>
    Public Sub WindowBoundsReadBackAsSaved()
        ' The values 10, 20, 300, 400 go in as X, Y, height, width, and the string SetFormSettings
        ' returns must read back as the same structure.
        Assert.Equal(New FormSettingsModule.FormSettingsStructure With {.FormX = 10, .FormY = 20, .FormHeight = 300, .FormWidth = 400}, GetFormSettings(SetFormSettings(10, 20, 300, 400)))
        ' An empty string reads back as the structure's default value.
        Assert.Equal(New FormSettingsModule.FormSettingsStructure, GetFormSettings(""))
    End Sub

End Class
