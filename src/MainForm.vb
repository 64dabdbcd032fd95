' Sets up the main window at start-up. It restores the saved size and position, then checks that
' the SQLite assembly, the input port, the log folder and the system table file are all
' configured. Only when every check passes does it load the system table, build the grid and, when
' auto-start is requested, begin processing. LoadMainForm builds two DataTables with the same
' columns from ActiveFrequencyArray, copies the one picked by the DisplayDataGridFormat setting
' into DisplayDataTable, binds it to the grid through a BindingSource and does the first refresh
' under DatatableDataLock. InitialiseSettings fills blank or zero user settings with defaults
' before anything reads them.
Imports System.ComponentModel
Imports System.Data.SQLite
Imports System.IO
Imports System.Runtime.InteropServices.ComTypes
Imports System.Threading

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' These defaults are used when no saved position exists, giving a window 535 wide by 347 high.
    ''' </summary>
    Private Const DEFAULTFORMHEIGHT As Integer = 347
    Private Const DEFAULTFORMWIDTH As Integer = 535
    ''' <summary>
    ''' This assembly must sit in the executable's folder; MainForm_Load checks for it before any
    ''' database work and ends the program if it is absent.
    ''' </summary>
    Private Const REQUIREDSQLITEDLL As String = "System.Data.SQLite.dll"

    Public ReadHFDLDataBackgroundWorker As New BackgroundWorker()

    ''' <summary>
    ''' Holds one entry: the SQLite assembly file name.
    ''' </summary>
    ReadOnly RequiredReferenceFiles() As String = {REQUIREDSQLITEDLL}
    ReadOnly ValidINISettings() As String = {"DEBUGSETTINGS", "USERSETTINGS", "LOGBADDATASETTINGS", "RESETSETTINGS", "STUARTSSETTINGS"}

    Private Const INISETTINGSRESETALLSETTINGS As String = "RESETALLSETTINGS"

    'Log Bad Data Settings
    Private Const INISETTINGSLOGBADDATADUMPHFDL As String = "LOGBADDATADUMPHFDL"
    Private Const INISETTINGSLOGBADDATAPCHFDL As String = "LOGBADDATAPCHFDL"
    Private Const INISETTINGSLOGBADDATAMULTIPSK As String = "LOGBADDATAMULTIPSK"

    'Debug Settings
    Private Const INISETTINGSDEBUGREFRESHACTIVEFREQUENCYDISPLAY As String = "DEBUGREFRESHACTIVEFREQUENCYDISPLAY"
    Private Const INISETTINGSFEEDDEBUGPROCESSTIME As String = "DEBUGFEEDPROCESSTIME"
    Private Const INISETTINGSOTHEREVENTSDEBUGPROCESSTIME As String = "DEBUGOTHEREVENTSPROCESSTIME"
    Private Const INISETTINGSDEBUGSQLITEERRORS As String = "DEBUGSQLITEERRORS"
    Private Const INISETTINGSDEBUGSYSTEMTABLE As String = "DEBUGSYSTEMTABLE"
    Private Const INISETTINGSDEBUGDUMPHFDL As String = "DEBUGDUMPHFDL"
    Private Const INISETTINGSDEBUGPCHFDL As String = "DEBUGPCHFDL"
    Private Const INISETTINGSDEBUGMULTIPSK As String = "DEBUGMULTIPSK"

    'User Settings
    Private Const INISETTINGSAUTOSTART As String = "AUTOSTART"
    Private Const INISETTINGSDISPLAYALLCOLUMNS As String = "DISPLAYALLCOLUMNS"
    Private Const INISETTINGSDISPLAYGROUNDSTATIONLOCALTIMES As String = "DISPLAYGROUNDSTATIONLOCALTIMES"

    Private Const INISETTINGSTESTSOMETHING1 As String = "TESTSOMETHING1"
    Private Const INISETTINGSTESTSOMETHING2 As String = "TESTSOMETHING2"

    Private SQLiteDBHFDLActiveFrequencies As New SQLiteDBHFDLActiveFrequenciesClass
    ''' <summary>
    ''' Set True by any failed start-up check in MainForm_Load. When it is set, the form stays in
    ''' initialisation status with Start disabled, and the system table and grid are never loaded.
    ''' </summary>
    Private SettingsChanged As Boolean = False
    Private MissingSetting As Boolean = False

    Private SelectedForm As DisplayFormEnum
    ''' <summary>
    ''' LoadMainForm replaces this with a new BindingSource each time it runs.
    ''' </summary>
    Private ActiveFrequencyBindingSource As New BindingSource
    ''' <summary>
    ''' Cleared at the start of LoadMainForm.
    ''' </summary>
    Private ActiveFrequencyDataGridLoaded As Boolean = False

    ''' <summary>
    ''' The starting sort is ascending on HFDLGndStnId at column index 2, with
    ''' DisplayGroundStationName at index 3 as the previous sort. Each name and index pair must
    ''' refer to the same grid column.
    ''' </summary>
    Private CurrentSortedDirection As ListSortDirection = ListSortDirection.Ascending
    Private CurrentSortedColumnName As String = "HFDLGndStnId"
    Private CurrentSortedColumnIndex As Integer = 2
    Private PreviousSortedDirection As ListSortDirection = ListSortDirection.Ascending
    Private PreviousSortedColumnName As String = "DisplayGroundStationName"
    Private PreviousSortedColumnIndex As Integer = 3

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Each configuration check below disables Start and sets MissingSetting rather than stopping.
    ''' This lets one start-up report every missing item in turn before the user goes to the Options
    ''' menu.
    ''' </summary>
    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Dim ApplicationExpiry = New ApplicationExpiryClass

        Dim FormSettings As New FormSettingsModule.FormSettingsStructure

        StatusToolStripLabel.Text = ""
        ErrorToolStripLabel.Text = ""
        Me.Text = APPLICATIONNAMEANDVERSION & " " & ChrW(&HA9) & " dradatro " & "2025"

        '================================================================================
        'Load Main Form and dataTable Settings with values saved last time program closed
        FormSettings = FormSettingsModule.GetFormSettings(My.Settings.MainFormSettings)
        ' A saved FormX of 0 is treated as "no saved settings". A window last closed exactly at
        ' the left screen edge therefore reopens at the default size and default position.
        If (FormSettings.FormX = 0) Then
            Me.Height = DEFAULTFORMHEIGHT
            Me.Width = DEFAULTFORMWIDTH
        Else
            ' Manual start position is required, otherwise the Left and Top values set next are
            ' not honoured when the form is shown.
            Me.StartPosition = FormStartPosition.Manual
            Me.Left = FormSettings.FormX
            Me.Top = FormSettings.FormY
            Me.Height = FormSettings.FormHeight
            Me.Width = FormSettings.FormWidth
        End If

        ErrorDisplay.SetApplicationNameAndVersion(APPLICATIONNAMEANDVERSION)

        ' End stops the process at once, so no form closing events run when the assembly is
        ' missing.
        If Not File.Exists(My.Application.Info.DirectoryPath & Path.DirectorySeparatorChar & REQUIREDSQLITEDLL) Then
            MsgBox("'System.Data.SQLite.dll' does not exist in the same folder as this executable", vbCritical, APPLICATIONNAMEANDVERSION)
            End
        End If

        ' Defaults are written here so the later checks and LoadMainForm never see blank colours,
        ' a blank format or zero timeouts.
        InitialiseSettings()
        ' All flags are reset to False before the command line and configuration file assign them.
        InitialiseHFDLActiveFrequenciesConfigurationSettings()

        AutoStart = CommandLineAutoStartModule.GetCommandLineAutoStartValue()
        ReadHFDLActiveFrequenciesConfigurationFile()

        ' A port number of 0 counts as undefined.
        If My.Settings.InputPortNumber = 0 Then
            StartToolStripMenuItem.Enabled = False
            UserMessageToolStripLabel.Text = ""
            MsgBox("You must define the input port where the HFDL messages will arrive." & vbCrLf _
                 & "Use Options > Miscellaneous Settings to define the port number. " _
                 & "Then Exit and restart application.", MsgBoxStyle.Exclamation, APPLICATIONNAMEANDVERSION)
            MissingSetting = True

        End If

        If Len(My.Settings.WriteToLogOutputFolderName) = 0 Then
            StartToolStripMenuItem.Enabled = False
            UserMessageToolStripLabel.Text = ""
            MsgBox("You must define a Folder for holding log files." & vbCrLf _
                 & "Use Options > Log Files - to set folder. " & vbCrLf _
                 & "Then Exit and restart application.", MsgBoxStyle.Exclamation, APPLICATIONNAMEANDVERSION)
            MissingSetting = True
        Else
            ' The folder's existence is tested only when a name is set, so an empty name gets the
            ' "must define" message instead.
            If Not Directory.Exists(My.Settings.WriteToLogOutputFolderName) Then
                StartToolStripMenuItem.Enabled = False
                UserMessageToolStripLabel.Text = ""
                MsgBox("Existing log folder '" & My.Settings.WriteToLogOutputFolderName & " does not exist." & vbCrLf _
                     & "Use Options > Log Files - To Set log folder. " & vbCrLf _
                     & "Then Exit And restart application.", MsgBoxStyle.Exclamation, APPLICATIONNAMEANDVERSION)
                MissingSetting = True
            End If
        End If

        If Len(My.Settings.HFDLSystemTableFilename) = 0 Then
            StartToolStripMenuItem.Enabled = False
            UserMessageToolStripLabel.Text = ""
            MsgBox("You must define the location of the HFDL System Table." & vbCrLf _
                 & "Use Options > Files And Folders > Others - To Set System Table filename. " & vbCrLf _
                 & "Then Exit And restart application.", MsgBoxStyle.Exclamation, APPLICATIONNAMEANDVERSION)
            MissingSetting = True
        Else
            If Not File.Exists(My.Settings.HFDLSystemTableFilename) Then
                StartToolStripMenuItem.Enabled = False
                UserMessageToolStripLabel.Text = ""
                MsgBox("Existing HFDLSystem Table '" & My.Settings.HFDLSystemTableFilename & "' does not exist." & vbCrLf _
                     & "Use Options > Files and Folders > Others - to set System Table filename. " & vbCrLf _
                     & "Then Exit and restart application.", MsgBoxStyle.Exclamation, APPLICATIONNAMEANDVERSION)
                MissingSetting = True
            End If
        End If

        ' Local times are loaded only when the flag is on and the time zone file is in the
        ' executable's folder. A missing file is skipped with no message.
        If DisplayGroundStationLocalTimes = True Then
            Dim ExeFolderPath As String = My.Application.Info.DirectoryPath & Path.DirectorySeparatorChar
            If File.Exists(ExeFolderPath & HFDLGROUNDSTATIONSTIMEZONEFILENAMETEXT) Then
                LoadGroundStationTimeZones(ExeFolderPath & HFDLGROUNDSTATIONSTIMEZONEFILENAMETEXT)
                CalculateGroundStationsLocalTimes()
            End If
        End If

        If MissingSetting Then
            ApplicationStatus = ApplicationStatusEnum.APPLICATIONSTATUSINITIALISATION
            StartToolStripMenuItem.Enabled = False
        Else
            CheckMidnightRollover()

            '======================================================
            'Load HFDL System table
            LoadHFDLSystemTable(My.Settings.HFDLSystemTableFilename)

            ' InitialiseActiveFrequencyDataTable loops from 0 to NUMBEROFCOLUMNS - 1 over
            ' ActiveFrequencyArray. With 24 that covers indices 0 to 23, so the array must hold at
            ' least 24 entries before LoadMainForm runs.
            NUMBEROFCOLUMNS = 24
            LoadMainForm()

            If AutoStart Then
                StartToolStripMenuItem.Enabled = False
                UserMessageToolStripLabel.Text = "Auto Restart - Ground Stations loaded. Waiting for a Squitter message ..."
                ' DoEvents lets the new status text repaint before StartApplication runs on the UI
                ' thread.
                Application.DoEvents()
                StartApplication()
            Else
                UserMessageToolStripLabel.Text = "Ground Stations loaded - Press Start"
                Application.DoEvents()
            End If
        End If

    End Sub

    Sub LoadMainForm()

        ActiveFrequencyDataGridLoaded = False
        SortedColumnToolStripLabel.Visible = False

        '=============================================================================
        'Populate Active Frequency Table
        'Create the datatables to be used for displaying active frequencies
        InitialiseActiveFrequencyDataTableArray()

        InitialiseActiveFrequencyDataTable()

        Me.ActiveFrequencyDataGrid.DoubleBuffered(True)

        ' The grid's scrollbars are found among its child controls. FirstOrDefault returns Nothing
        ' when there are none, hence the checks before adding the scroll handlers.
        Dim DataGridHScrollbar As HScrollBar = ActiveFrequencyDataGrid.Controls.OfType(Of HScrollBar)().FirstOrDefault

        Dim DataGridVScrollbar As VScrollBar = ActiveFrequencyDataGrid.Controls.OfType(Of VScrollBar)().FirstOrDefault

        If DataGridHScrollbar IsNot Nothing Then
            AddHandler DataGridHScrollbar.Scroll, AddressOf OnDataGridViewScroll
        End If

        If DataGridVScrollbar IsNot Nothing Then
            AddHandler DataGridVScrollbar.Scroll, AddressOf OnDataGridViewScroll
        End If

        Try
            InitialiseActiveFrequencyDataGrid()

            ' DisplayDataTable is replaced only when the setting matches one of the two format
            ' texts; any other value leaves it as it was. Clearing first means Copy yields the
            ' schema with no rows. The grid is bound to that copy, not to either source table.
            If My.Settings.DisplayDataGridFormat = DISPLAYDATAGRIDFORMATBYGROUNDSTATIONTEXT Then
                DisplayDataTableByGroundStation.Clear()
                DisplayDataTable = DisplayDataTableByGroundStation.Copy
            ElseIf My.Settings.DisplayDataGridFormat = DISPLAYDATAGRIDFORMATBYFREQUENCYTEXT Then
                DisplayDataTableByFrequency.Clear()
                DisplayDataTable = DisplayDataTableByFrequency.Copy
            End If
            ActiveFrequencyBindingSource = New BindingSource
            ActiveFrequencyBindingSource.DataSource = DisplayDataTable
            ActiveFrequencyDataGrid.DataSource = ActiveFrequencyBindingSource
            ' With list-changed events off, row changes made to DisplayDataTable do not notify the
            ' grid one by one; updating the view is left to the display refresh code.
            ActiveFrequencyBindingSource.RaiseListChangedEvents = False

            DisplayToolStripProgressBar.Visible = False

            LoadActiveFrequencyDataGridSettings()

            ' Both source tables receive the station names, so either display format can be copied
            ' from later.
            PopulateGroundStationNamesIntoActiveFrequencyDataTable(DisplayDataTableByGroundStation)
            PopulateGroundStationNamesIntoActiveFrequencyDataTable(DisplayDataTableByFrequency)

            'This should be the first call to the Active Frequency table
            SyncLock SyncLocks.DatatableDataLock
                ' Holding DatatableDataLock keeps any other holder of that lock away from the
                ' tables during this first refresh.
                RefreshActiveFrequencyDisplay()
            End SyncLock

        Catch ex As Exception
            ' Any failure while building or binding the grid is reported through ErrorDisplay,
            ' with empty values and "LoadMainForm" as the origin.
            Dim TempString As String = ""
            ErrorDisplay.SetErrorMessage(ex.Message)
            ErrorDisplay.SetErrorValues(TempString)
            ErrorDisplay.SetOriginatingCode("LoadMainForm")
            ErrorDisplay.ProcessErrorMessage(True, "", True)
        End Try
    End Sub

    ''' <summary>
    ''' An unset background colour is taken as a first run, so all colours and the font are set
    ''' together and saved. The next two checks cover settings that have a background colour but
    ''' lack the home squitter or timeout colour. The save after them runs on every call.
    ''' </summary>
    Private Sub InitialiseSettings()

        If My.Settings.ColourBackgroundColour = Nothing Then

            My.Settings.ColourBackgroundColour = DefaultDataGridBackgroundColour
            My.Settings.ColourLineColour = DefaultDataGridLineColour
            My.Settings.ColourSelectedColour = DefaultDataGridSelectedColour
            My.Settings.ColourTextColour = DefaultDataGridTextColour
            My.Settings.ColourHomeSquitterColour = DefaultDataGridHomeSquitterColour
            My.Settings.ColourGroundStationTimeoutColour = DefaultDataGridGroundStationTimeOutColour
            My.Settings.DataGridFont = DefaultDataGridFont

            My.Settings.Save()
        End If

        If My.Settings.ColourHomeSquitterColour = Nothing Then
            My.Settings.ColourHomeSquitterColour = DefaultDataGridHomeSquitterColour
        End If

        If My.Settings.ColourGroundStationTimeoutColour = Nothing Then
            My.Settings.ColourGroundStationTimeoutColour = DefaultDataGridGroundStationTimeOutColour
        End If

        My.Settings.Save()

        If Len(My.Settings.DisplayDataGridFormat) = 0 Then
            My.Settings.DisplayDataGridFormat = DISPLAYDATAGRIDFORMATBYGROUNDSTATIONTEXT
            My.Settings.Save()
        End If

        ' At least one of the three time display formats must be on; if all three are off, date
        ' and time is chosen.
        If Not My.Settings.DataGridDisplayDateAndTime And Not My.Settings.DataGridDisplayDayAndTime And Not My.Settings.DataGridDisplayTime Then
            My.Settings.DataGridDisplayDateAndTime = True
            My.Settings.Save()
        End If

        ' A zero timeout is never kept; it is replaced by the default and saved. The same applies
        ' to the ground station timeout below.
        If My.Settings.HomeSquitterTimeout = 0 Then
            My.Settings.HomeSquitterTimeout = DEFAULTHOMESQUITTERTIMEOUT
            My.Settings.Save()
        End If

        If My.Settings.GroundStationTimeout = 0 Then
            My.Settings.GroundStationTimeout = DEFAULTGROUNDSTATIONTIMEOUT
            My.Settings.Save()
        End If

    End Sub

    ''' <summary>
    ''' Resets every debug, user and test flag to False. The Try guards only these assignments and
    ''' reports any exception in a message box naming this method.
    ''' </summary>
    Private Sub InitialiseHFDLActiveFrequenciesConfigurationSettings()
        Try
            DebugRefreshActiveFrequencyDisplay = False
            DebugFeedProcessTime = False
            DebugOtherEventsProcessTime = False
            DebugSQLiteErrors = False
            DebugDumpHFDL = False
            DebugPCHFDL = False
            DebugMultiPSK = False

            AutoStart = False
            DisplayAllColumns = False
            DisplayGroundStationLocalTimes = False

            TestSomething1 = False
            TestSomething2 = False

        Catch ex As Exception
            MsgBox("InitialiseHFDLActiveFrequenciesConfigurationSettings" & vbCrLf & ex.Message)

        End Try

    End Sub

    ''' <summary>
    ''' Builds two DataTables with identical schemas from the first NUMBEROFCOLUMNS entries of
    ''' ActiveFrequencyArray. Each ColumnType is matched without regard to case. For example,
    ''' "Integer" gives Int32 and "long" gives Int64, while an unknown or empty type falls through
    ''' to String. Boolean columns default to False; all others default to DBNull.
    ''' </summary>
    Private Sub InitialiseActiveFrequencyDataTable()


        Try

            ' A new table replaces any earlier one, so previous rows and columns are discarded on
            ' each call.
            DisplayDataTableByGroundStation = New DataTable
            Dim column As DataColumn

            For i = 0 To NUMBEROFCOLUMNS - 1

                column = New DataColumn

                If UCase(ActiveFrequencyArray(i).ColumnType) = "IMAGE" Then
                    column.DataType = Type.GetType("System.Byte[]")
                    column.DefaultValue = DBNull.Value
                ElseIf UCase(ActiveFrequencyArray(i).ColumnType) = "BOOLEAN" Then
                    column.DataType = Type.GetType("System.Boolean")
                    column.DefaultValue = False
                ElseIf UCase(ActiveFrequencyArray(i).ColumnType) = "DATETIME" Then
                    column.DataType = Type.GetType("System.DateTime")
                    column.DefaultValue = DBNull.Value
                ElseIf UCase(ActiveFrequencyArray(i).ColumnType) = "INTEGER" Then
                    column.DataType = Type.GetType("System.Int32")
                    column.DefaultValue = DBNull.Value
                ElseIf UCase(ActiveFrequencyArray(i).ColumnType) = "DOUBLE" Then
                    column.DataType = Type.GetType("System.Double")
                    column.DefaultValue = DBNull.Value
                ElseIf UCase(ActiveFrequencyArray(i).ColumnType) = "LONG" Then
                    column.DataType = Type.GetType("System.Int64")
                    column.DefaultValue = DBNull.Value
                Else
                    column.DataType = Type.GetType("System.String")
                    column.DefaultValue = DBNull.Value
                End If
                ' ColumnName is the key used for binding and lookups, and Caption holds the header
                ' text. A duplicate ColumnName makes Columns.Add throw DuplicateNameException,
                ' which is reported by the Catch below.
                column.ColumnName = ActiveFrequencyArray(i).ColumnName
                column.Caption = ActiveFrequencyArray(i).ColumnText

                DisplayDataTableByGroundStation.Columns.Add(column)
            Next

            ' The second table needs its own DataColumn objects, because a DataColumn can belong
            ' to only one DataTable.
            DisplayDataTableByFrequency = New DataTable
            For i = 0 To NUMBEROFCOLUMNS - 1

                column = New DataColumn

                If UCase(ActiveFrequencyArray(i).ColumnType) = "IMAGE" Then
                    column.DataType = Type.GetType("System.Byte[]")
                    column.DefaultValue = DBNull.Value
                ElseIf UCase(ActiveFrequencyArray(i).ColumnType) = "BOOLEAN" Then
                    column.DataType = Type.GetType("System.Boolean")
                    column.DefaultValue = False
                ElseIf UCase(ActiveFrequencyArray(i).ColumnType) = "DATETIME" Then
                    column.DataType = Type.GetType("System.DateTime")
                    column.DefaultValue = DBNull.Value
                ElseIf UCase(ActiveFrequencyArray(i).ColumnType) = "INTEGER" Then
                    column.DataType = Type.GetType("System.Int32")
                    column.DefaultValue = DBNull.Value
                ElseIf UCase(ActiveFrequencyArray(i).ColumnType) = "DOUBLE" Then
                    column.DataType = Type.GetType("System.Double")
                    column.DefaultValue = DBNull.Value
                ElseIf UCase(ActiveFrequencyArray(i).ColumnType) = "LONG" Then
                    column.DataType = Type.GetType("System.Int64")
                    column.DefaultValue = DBNull.Value
                Else
                    column.DataType = Type.GetType("System.String")
                    column.DefaultValue = DBNull.Value
                End If
                column.ColumnName = ActiveFrequencyArray(i).ColumnName
                column.Caption = ActiveFrequencyArray(i).ColumnText

                DisplayDataTableByFrequency.Columns.Add(column)
            Next

            ' Leaves before the Catch block once both tables are built.
            Exit Sub

        Catch ex As Exception
            Dim TempString As String = ""
            ErrorDisplay.SetErrorMessage(ex.Message)
            ErrorDisplay.SetErrorValues(TempString)
            ErrorDisplay.SetOriginatingCode("InitialiseActiveFrequencyDataTable")
            ErrorDisplay.ProcessErrorMessage(True, "", True)

        End Try

    End Sub

End Class
