' Sets up the active-frequency grid, handles the Start, Exit and Statistics menu items, starts
' monitoring, and loads on/off switches from an INI file kept beside the executable. A Start click
' sets the status, then calls StartApplication. StartApplication checks three settings, prepares
' the SQLite active-frequencies database, starts the background worker and enables the refresh
' timer last. The click handler treats a still-disabled refresh timer as a failed start. The INI
' reader fills shared flags such as AutoStart, which StartApplication reads to decide whether to
' disable Start and show the waiting message.
Imports System.Configuration
Imports System.IO
Imports System.Math
Imports System.Threading
Imports System.Windows.Forms.ListView
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports Microsoft.Win32

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Makes the grid a display-only table: no row adds, deletes, column reordering, row resizing
    ''' or row headers, but column widths stay user-resizable. DoubleBuffered here is the form's own
    ''' property, not the grid's.
    ''' </summary>
    Private Sub InitialiseActiveFrequencyDataGrid()
        Try
            ActiveFrequencyDataGrid.AllowUserToAddRows = False
            ActiveFrequencyDataGrid.AllowUserToDeleteRows = False
            ActiveFrequencyDataGrid.AllowUserToOrderColumns = False
            ActiveFrequencyDataGrid.AllowUserToResizeColumns = True
            ActiveFrequencyDataGrid.AllowUserToResizeRows = False
            ActiveFrequencyDataGrid.ReadOnly = True
            ActiveFrequencyDataGrid.RowHeadersVisible = False
            ' AutoResizeColumnHeadersHeight is only called once columns exist, so the call is
            ' skipped on a grid with no columns yet.
            If ActiveFrequencyDataGrid.ColumnCount > 0 Then ActiveFrequencyDataGrid.AutoResizeColumnHeadersHeight()
            DoubleBuffered = True
            ActiveFrequencyDataGrid.BringToFront()
        Catch ex As Exception
            Dim Source As String = ""

            ' Any exception is handed to ErrorDisplay with its message, an empty values string and
            ' a label naming where it came from.
            ErrorDisplay.SetErrorMessage(ex.Message)
            ErrorDisplay.SetErrorValues(Source)
            ErrorDisplay.SetOriginatingCode("InitialiseActiveFrequenciesDataGrid")
            ErrorDisplay.ProcessErrorMessage(True, "", True)

        End Try

    End Sub

    Private Sub StartToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles StartToolStripMenuItem.Click
        ' Start is disabled first so a second click cannot begin another start while this one
        ' runs.
        StartToolStripMenuItem.Enabled = False

        ' The status is set to running before StartApplication is called and is put back to
        ' nothing below if the start fails.
        ApplicationStatus = ApplicationStatusEnum.APPLICATIONSTATUSRUNNING
        UserMessageToolStripLabel.Text = ""
        ' DoEvents lets the cleared status label repaint before StartApplication does its slower
        ' work.
        Application.DoEvents()
        StartApplication()
        ' A failed check in StartApplication starts nothing, so Start and the settings it asks
        ' for are offered again.
        If Not RefreshActiveFrequencyDisplayTimer.Enabled Then
            StartToolStripMenuItem.Enabled = True
            ApplicationStatus = ApplicationStatusEnum.APPLICATIONSTATUSNOTHING
        End If
    End Sub

    Private Sub ExitToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ExitToolStripMenuItem.Click
        Close()
    End Sub

    ''' <summary>
    ''' Keeps a single statistics window. While StatisticsFormDisplayed is True, a click restores
    ''' the window if it is minimised and brings it forward instead of showing it again.
    ''' </summary>
    Private Sub StatisticsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles StatisticsToolStripMenuItem.Click

        If StatisticsFormDisplayed = True Then

            If StatisticsForm.WindowState = FormWindowState.Minimized Then
                StatisticsForm.WindowState = FormWindowState.Normal
            End If

            StatisticsForm.Activate()
            Exit Sub
        End If

        ' Setting the flag before Show is what sends later clicks down the restore-and-activate
        ' path above.
        StatisticsFormDisplayed = True
        StatisticsForm.Show()

    End Sub


    ''' <summary>
    ''' Runs the three checks in order and returns at the first failure after a critical message. An
    ''' early return leaves RefreshActiveFrequencyDisplayTimer disabled, which is the signal
    ''' StartToolStripMenuItem_Click uses to re-enable Start. After the checks it arms the midnight
    ''' timer, opens or creates the database, clears incomplete rows, starts the background worker
    ''' and finally enables the refresh timer.
    ''' </summary>
    Private Sub StartApplication()

        ' Do initial sanity checks

        If My.Settings.InputPortNumber <= 0 Then
            ' A port number of zero or less counts as unset.
            MsgBox("You must set an input port in Options > Miscellaneous Settings", MsgBoxStyle.Critical, APPLICATIONNAMEANDVERSION)
            Exit Sub
        End If

        ' The log folder must already exist, because the database file path is built inside it
        ' further down.
        If Directory.Exists(My.Settings.WriteToLogOutputFolderName) = False Then
            MsgBox("You must set a directory/folder for output logs in Options > Log Files", MsgBoxStyle.Critical, APPLICATIONNAMEANDVERSION)
            Exit Sub
        End If

        ' Only the existence of the system table file is checked here, not its contents.
        If File.Exists(My.Settings.HFDLSystemTableFilename) = False Then
            MsgBox("You must define the location Of your HFDL System Table in Options > Files and Folders > Others", MsgBoxStyle.Critical, APPLICATIONNAMEANDVERSION)
            Exit Sub
        End If


        CheckMidnightRollover()

        ' Only when AutoStart is False does this disable Start and show the waiting message. With
        ' AutoStart True the status label is left as it was. DoEvents makes the message paint at
        ' once.
        If AutoStart = False Then
            StartToolStripMenuItem.Enabled = False
            UserMessageToolStripLabel.Text = "Waiting for a Squitter message ..."
            Application.DoEvents()
        End If

        ' The midnight rollover timer fires every 100 ms once enabled.
        MidnightRolloverTimer.Interval = 100
        MidnightRolloverTimer.Enabled = True

        ' Built with a literal backslash, so a log folder of C:\Logs gives C:\Logs\ followed by
        ' the name text and suffix constants. The path is passed to the database helper before any
        ' create or delete call uses it.
        HFDLActiveFrequenciesDatabaseFilename = My.Settings.WriteToLogOutputFolderName & "\" & HFDLACTIVEFREQUENCIESDATABASEFILENAMETEXT & HFDLACTIVEFREQUENCIESDATABASEFILENAMESUFFIX
        SQLiteDBHFDLActiveFrequencies.SetHFDLActiveDatabaseFilename(HFDLActiveFrequenciesDatabaseFilename)

        ' The database is only created when the file is missing, so rows from earlier runs are
        ' kept.
        If File.Exists(HFDLActiveFrequenciesDatabaseFilename) = False Then
            ' File Not found
            SQLiteDBHFDLActiveFrequencies.CreateHFDLActiveFrequenciesDB()
        End If

        ' Incomplete active-frequency rows are deleted on every start, whether the database was
        ' just created or already existed.
        SQLiteDBHFDLActiveFrequencies.DeleteIncompleteActiveFrequencies()

        ApplicationStatus = ApplicationStatusEnum.APPLICATIONSTATUSRUNNING


        ' Start the background worker
        StartMonitorReadHFDLActiveFrequenciesDataBackgroundWorker()


        ' Start the Refresh Active Frequency Display Timer
        RefreshActiveFrequencyDisplayTimer.Interval = 1000
        ' At a 1000 ms interval the display refreshes once a second. Enabling this timer last
        ' means it is on only when every earlier step ran without returning early.
        RefreshActiveFrequencyDisplayTimer.Enabled = True

    End Sub


    ''' <summary>Reads the configuration file.</summary>
    Private Sub ReadHFDLActiveFrequenciesConfigurationFile()
        ' Source holds the full path of the INI file in the executable's directory. If that file
        ' does not exist, nothing is read and every flag keeps its current value.
        Dim Source As String = ""
        Dim ConfigurationFile As New ConfigurationFileClass

        Dim ConfigurationData() As String = {}

        Source = My.Application.Info.DirectoryPath & Path.DirectorySeparatorChar & HFDLACTIVEFREQUENCIESINI

        Try
            ' Get the configuration file.

            If File.Exists(Source) = True Then

                ' The file is present, read it in.

                ' Validate the section headers from the configuration file
                Try
                    Dim AllConfigurationData() As String

                    ' The whole file is read into memory once. Each later section lookup works
                    ' from that array through ReadSectionFromArray.
                    ConfigurationFile.SetConfigurationFilename(Source)

                    ConfigurationFile.ReadWholeConfigurationFile()

                    AllConfigurationData = ConfigurationFile.GetAllConfigurationData()

                    Dim FoundIt As Boolean = False

                    ' First pass: any line whose first character is "[" and that contains "]" is
                    ' treated as a section header and checked against ValidINISettings. Lines with
                    ' leading spaces before "[" are not treated as headers.
                    For Index = 0 To AllConfigurationData.Length - 1

                        FoundIt = False

                        If Microsoft.VisualBasic.Left(AllConfigurationData(Index), 1) = "[" And InStr(AllConfigurationData(Index), "]") > 0 Then
                            Dim CharPos As Integer = InStr(AllConfigurationData(Index), "]")
                            ' For "[DEBUGSETTINGS]" the "]" is at position 15, so Mid takes 13
                            ' characters from position 2, giving DEBUGSETTINGS. The comparison
                            ' with ValidINISettings is case-sensitive.
                            Dim SectionHeader As String = Microsoft.VisualBasic.Mid(AllConfigurationData(Index), 2, CharPos - 2)

                            ' This is a section header
                            ' Check it's valid

                            For i = 0 To ValidINISettings.Length - 1
                                If ValidINISettings(i) = SectionHeader Then
                                    FoundIt = True
                                    Exit For
                                End If
                            Next

                            If FoundIt = False Then
                                ' End terminates the application immediately, so one unknown
                                ' section header stops the program before any section is loaded.
                                MsgBox("Section " & AllConfigurationData(Index) & " In ReadHFDLActiveFrequenciesConfigurationFile.ini configuration file is not valid.", MsgBoxStyle.Exclamation, APPLICATIONNAMEANDVERSION)
                                End
                            End If
                        End If
                    Next

                Catch ex As Exception
                    Dim ErrorValues As String = ""

                    ' A failure during header validation is reported, and loading still continues
                    ' with the sections below because they sit in their own Try.
                    ErrorDisplay.SetErrorMessage(ex.Message)
                    ErrorDisplay.SetErrorValues(ErrorValues)
                    ErrorDisplay.SetOriginatingCode("ReadHFDLActiveFrequenciesConfigurationFile - Validate Section Headers")
                    ErrorDisplay.ProcessErrorMessage(True, "", True)

                End Try


                ' Each section follows the same pattern: set the header, read it from the array,
                ' and skip the section entirely if GetSectionHeaderFound is False.
                Try
                    ConfigurationFile.SetSectionHeader("USERSETTINGS")
                    ConfigurationFile.ReadSectionFromArray()

                    If ConfigurationFile.GetSectionHeaderFound() = True Then
                        ' The Section USERSETTINGS was found in the Configuration File

                        ConfigurationData = ConfigurationFile.GetConfigurationData()

                        ' First pass over the section checks every value before any flag is
                        ' assigned. A bad value therefore ends the program with none of this
                        ' section's flags changed. The check is case-insensitive, so
                        ' "AUTOSTART=true" passes and CBool then gives True.
                        For Index = 0 To ConfigurationData.Length - 1

                            Dim CFData() As String = {}

                            ' Split on "=" with no "=" in the line gives a one-element array, so
                            ' CFData(1) throws. That exception is caught by the Catch at the end
                            ' of the section loading, and no later section is read.
                            CFData = Split(ConfigurationData(Index), "=")
                            If Not (UCase(CFData(1)) = "TRUE" Or UCase(CFData(1)) = "FALSE") Then
                                MsgBox("Setting " & ConfigurationData(Index) & " should be True Or False", MsgBoxStyle.Exclamation, APPLICATIONNAMEANDVERSION)
                                End
                            End If
                        Next

                        For Index = 0 To ConfigurationData.Length - 1

                            Dim CFData() As String = {}

                            CFData = Split(ConfigurationData(Index), "=")

                            ' Keys are upper-cased before matching. Any key not in the list shows
                            ' a message and ends the program, so a misspelt setting cannot be
                            ' silently ignored.
                            Select Case UCase(CFData(0))
                                Case INISETTINGSAUTOSTART
                                    AutoStart = CBool(CFData(1))
                                Case Else
                                    MsgBox("Unknown setting '" & CFData(0) & "' in section [USERSETTINGS]", MsgBoxStyle.Exclamation, APPLICATIONNAMEANDVERSION)
                                    End
                            End Select

                        Next

                    End If

                    ConfigurationFile.SetSectionHeader("LOGBADDATASETTINGS")
                    ConfigurationFile.ReadSectionFromArray()

                    If ConfigurationFile.GetSectionHeaderFound() = True Then
                        ' The Section LOGBADDATASETTINGS was found in the Configuration File

                        ConfigurationData = ConfigurationFile.GetConfigurationData()

                        For Index = 0 To ConfigurationData.Length - 1

                            Dim CFData() As String = {}

                            CFData = Split(ConfigurationData(Index), "=")
                            If Not (UCase(CFData(1)) = "TRUE" Or UCase(CFData(1)) = "FALSE") Then
                                MsgBox("Setting " & ConfigurationData(Index) & " should be TRUE or FALSE", MsgBoxStyle.Exclamation, APPLICATIONNAMEANDVERSION)
                                End
                            End If
                        Next

                        For Index = 0 To ConfigurationData.Length - 1

                            Dim CFData() As String = {}

                            CFData = Split(ConfigurationData(Index), "=")

                            Select Case UCase(CFData(0))
                                ' The three bad-data logging flags are assigned in whatever order
                                ' they appear. A key repeated in the section takes its last value.
                                Case INISETTINGSLOGBADDATADUMPHFDL
                                    LogBadDataDumpHFDL = CBool(CFData(1))
                                Case INISETTINGSLOGBADDATAPCHFDL
                                    LogBadDataPCHFDL = CBool(CFData(1))
                                Case INISETTINGSLOGBADDATAMULTIPSK
                                    LogBadDataMultiPSK = CBool(CFData(1))
                                Case Else
                                    MsgBox("Unknown setting '" & CFData(0) & "' in section [LOGBADDATASETTINGS]", MsgBoxStyle.Exclamation, APPLICATIONNAMEANDVERSION)
                                    End
                            End Select

                        Next

                    End If

                    ConfigurationFile.SetSectionHeader("DEBUGSETTINGS")
                    ConfigurationFile.ReadSectionFromArray()

                    If ConfigurationFile.GetSectionHeaderFound() = True Then
                        ' The Section DEBUGSETTINGS was found in the Configuration File

                        ConfigurationData = ConfigurationFile.GetConfigurationData()

                        For Index = 0 To ConfigurationData.Length - 1

                            Dim CFData() As String = {}

                            CFData = Split(ConfigurationData(Index), "=")
                            If Not (UCase(CFData(1)) = "TRUE" Or UCase(CFData(1)) = "FALSE") Then
                                MsgBox("Setting " & ConfigurationData(Index) & " should be TRUE or FALSE", MsgBoxStyle.Exclamation, APPLICATIONNAMEANDVERSION)
                                End
                            End If
                        Next

                        For Index = 0 To ConfigurationData.Length - 1

                            Dim CFData() As String = {}

                            CFData = Split(ConfigurationData(Index), "=")

                            ' Each recognised debug key sets its own flag directly, including to
                            ' False.
                            Select Case UCase(CFData(0))
                                Case INISETTINGSDEBUGREFRESHACTIVEFREQUENCYDISPLAY
                                    DebugRefreshActiveFrequencyDisplay = CBool(CFData(1))
                                Case INISETTINGSFEEDDEBUGPROCESSTIME
                                    DebugFeedProcessTime = CBool(CFData(1))
                                Case INISETTINGSOTHEREVENTSDEBUGPROCESSTIME
                                    DebugOtherEventsProcessTime = CBool(CFData(1))
                                Case INISETTINGSDEBUGSQLITEERRORS
                                    DebugSQLiteErrors = CBool(CFData(1))
                                Case INISETTINGSDEBUGSYSTEMTABLE
                                    DebugSystemTable = CBool(CFData(1))
                                Case INISETTINGSDEBUGDUMPHFDL
                                    DebugDumpHFDL = CBool(CFData(1))
                                Case INISETTINGSDEBUGPCHFDL
                                    DebugPCHFDL = CBool(CFData(1))
                                Case INISETTINGSDEBUGMULTIPSK
                                    DebugMultiPSK = CBool(CFData(1))
                                Case Else
                                    MsgBox("Unknown setting '" & CFData(0) & "' in section [DEBUGSETTINGS]", MsgBoxStyle.Exclamation, APPLICATIONNAMEANDVERSION)
                                    End
                            End Select

                        Next

                    End If

                    ConfigurationFile.SetSectionHeader("RESETSETTINGS")
                    ConfigurationFile.ReadSectionFromArray()

                    If ConfigurationFile.GetSectionHeaderFound() = True Then
                        ' The Section RESETSETTINGS was found in the Configuration File

                        ConfigurationData = ConfigurationFile.GetConfigurationData()

                        For Index = 0 To ConfigurationData.Length - 1

                            Dim CFData() As String = {}

                            CFData = Split(ConfigurationData(Index), "=")

                            ' Unlike the other sections, the key here is not upper-cased, so it
                            ' must match INISETTINGSRESETALLSETTINGS exactly. The value is
                            ' validated per entry rather than in a separate pass.
                            Select Case CFData(0)
                                Case INISETTINGSRESETALLSETTINGS
                                    If Not (UCase(CFData(1)) = "TRUE" Or UCase(CFData(1)) = "FALSE") Then
                                        MsgBox("Setting " & ConfigurationData(Index) & " should be TRUE or FALSE", MsgBoxStyle.Exclamation, APPLICATIONNAMEANDVERSION)
                                        End
                                    Else
                                        ' A True value asks for confirmation. Answering No leaves
                                        ' the settings untouched and reading carries on with the
                                        ' next sections.
                                        If CBool(CFData(1)) = True Then
                                            Dim Result As MsgBoxResult
                                            Result = MsgBox("Are you sure you want to reset all your settings?", MsgBoxStyle.YesNo, APPLICATIONNAMEANDVERSION)
                                            If Result = MsgBoxResult.Yes Then
                                                ' Reset restores defaults and Save writes them. The
                                                ' program then ends so it does not run again until
                                                ' the user turns the reset flag off.
                                                My.Settings.Reset()
                                                My.Settings.Save()
                                                MsgBox("All settings Reset." & vbCrLf & "Disable the RESETALLSETTINGS from your HFDLActiveFrequencies.ini file.", MsgBoxStyle.Exclamation, APPLICATIONNAMEANDVERSION)
                                                End
                                            End If
                                        End If
                                    End If
                                Case Else
                                    MsgBox("Unknown setting '" & CFData(0) & "' in section [RESETSETTINGS]", MsgBoxStyle.Exclamation, APPLICATIONNAMEANDVERSION)
                                    End
                            End Select

                        Next

                    End If

                    ConfigurationFile.SetSectionHeader("STUARTSSETTINGS")
                    ConfigurationFile.ReadSectionFromArray()

                    If ConfigurationFile.GetSectionHeaderFound() = True Then
                        ' The Section STUARTSSETTINGS was found in the Configuration File

                        ConfigurationData = ConfigurationFile.GetConfigurationData()

                        For Index = 0 To ConfigurationData.Length - 1

                            Dim CFData() As String = {}

                            CFData = Split(ConfigurationData(Index), "=")
                            If Not (UCase(CFData(1)) = "TRUE" Or UCase(CFData(1)) = "FALSE") Then
                                MsgBox("Setting " & ConfigurationData(Index) & " should be TRUE or FALSE", MsgBoxStyle.Exclamation, APPLICATIONNAMEANDVERSION)
                                End
                            End If
                        Next

                        ' In this section a flag is only assigned when its value is True. A False
                        ' value leaves the variable at whatever value it already had rather than
                        ' clearing it.
                        For Index = 0 To ConfigurationData.Length - 1

                            Dim CFData() As String = {}

                            CFData = Split(ConfigurationData(Index), "=")

                            Select Case UCase(CFData(0))
                                Case INISETTINGSDISPLAYALLCOLUMNS
                                    If CBool(CFData(1)) = True Then
                                        DisplayAllColumns = CBool(CFData(1))
                                    End If
                                Case INISETTINGSDISPLAYGROUNDSTATIONLOCALTIMES
                                    If CBool(CFData(1)) = True Then
                                        ' The ground-station local times option needs the
                                        ' time-zone file in the executable's directory. If the
                                        ' file is absent, the program shows a message and ends
                                        ' instead of running without it.
                                        If File.Exists(My.Application.Info.DirectoryPath & Path.DirectorySeparatorChar & HFDLGROUNDSTATIONSTIMEZONEFILENAMETEXT) = True Then
                                            MainModule.DisplayGroundStationLocalTimes = CBool(CFData(1))
                                        Else
                                            MsgBox("To use the 'DISPLAYGROUNDSTATIONLOCALTIMES' setting you must a file named 'HFDL_Ground_Station_TimeZones.txt' in the same directory as the HFDLActiveFrequencies executable.", MsgBoxStyle.Exclamation, APPLICATIONNAMEANDVERSION)
                                            End
                                        End If
                                    End If
                                Case INISETTINGSTESTSOMETHING1
                                    If CBool(CFData(1)) = True Then
                                        TestSomething1 = CBool(CFData(1))
                                    End If
                                Case INISETTINGSTESTSOMETHING2
                                    If CBool(CFData(1)) = True Then
                                        TestSomething2 = CBool(CFData(1))
                                    End If
                                Case Else
                                    MsgBox("Unknown setting '" & CFData(0) & "' in section [STUARTSSETTINGS]", MsgBoxStyle.Exclamation, APPLICATIONNAMEANDVERSION)
                                    End
                            End Select

                        Next

                    End If

                Catch ex As Exception
                    Dim ErrorValues As String = ""

                    ' Reports any failure while loading sections, such as a line without "=".
                    ' Sections after the failing one are not read, and their flags keep their
                    ' earlier values.
                    ErrorDisplay.SetErrorMessage(ex.Message)
                    ErrorDisplay.SetErrorValues(ErrorValues)
                    ErrorDisplay.SetOriginatingCode("ReadHFDLActiveFrequenciesConfigurationFile - Load ini settings")
                    ErrorDisplay.ProcessErrorMessage(True, "", True)

                End Try

            End If

        Catch ex As Exception

            Dim ErrorValues As String = ""

            ' Catches anything raised outside the two inner Try blocks, such as an error while
            ' checking whether the file exists.
            ErrorDisplay.SetErrorMessage(ex.Message)
            ErrorDisplay.SetErrorValues(ErrorValues)
            ErrorDisplay.SetOriginatingCode("ReadHFDLActiveFrequenciesConfigurationFile")
            ErrorDisplay.ProcessErrorMessage(True, "", True)

        End Try

    End Sub

End Class
