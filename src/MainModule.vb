' Holds the application-wide state for the active-frequency display: constants for file names,
' date formats and status texts, shared flags and counters, the grid's column layout, and helpers
' that append text to files. InitialiseActiveFrequencyDataTableArray builds ActiveFrequencyArray
' as a column catalogue, and PopulateGroundStationNamesIntoActiveFrequencyDataTable then adds one
' row per SystemTable entry to a DataTable whose columns carry those names. The writers open,
' append and close their file on every call. WriteToHFDLLogFile sends its own failures to the
' debug file under SyncLocks.WriteToDebugDataFileDatalock, while other handlers report to
' ErrorDisplay. NUMBEROFCOLUMNS and SystemTable must be set before the two table routines run.
Imports System.IO
Imports System.Data.OleDb
Imports System.Data
Imports System.Threading

Public Module MainModule

    Public Structure ActiveFrequencyDataStructure
        Dim GroundStationName As String
        Dim Frequency As String
        Dim Active As Boolean
        Dim ActivatedAt As DateTime
        Dim ActivatedBy As String
        Dim DeActivatedAt As DateTime
        Dim DeActivatedBy As String
    End Structure

    ''' <summary>
    ''' Shared lock objects, one per shared resource. Mutual exclusion holds only when every writer
    ''' to a resource wraps its call in SyncLock on the same object, as WriteToHFDLLogFile does for
    ''' the debug file.
    ''' </summary>
    Public Class SyncLocks

        Public Shared WriteToBadDataFileDatalock As New Object
        Public Shared WriteToDebugDataFileDatalock As New Object
        Public Shared WriteToHFDLLogFilesDatalock As New Object
        Public Shared DatatableDataLock As New Object

    End Class

    Public Const APPLICATIONNAMEANDVERSION As String = "HFDL Active Frequencies v2.0.14"

    ''' <summary>
    ''' Equals the 12 ActiveFrequencyArray entries that InitialiseActiveFrequencyDataTableArray
    ''' fills outside its per-frequency loop. With 3 entries per frequency and
    ''' MAXNUMBEROFFREQUENCIES = 4, the full layout takes 12 + 3 × 4 = 24 columns.
    ''' </summary>
    Public Const NUMBEROFSYSTEMCOLUMNS As Short = 12

    Public Const MAXNUMBEROFFREQUENCIES As Integer = 4       ' normally the max number is 3, this just leaves a bit of room

    ''' <summary>
    ''' Both start at 0 and must be assigned before use. InitialiseActiveFrequencyDataTableArray
    ''' sizes its array from NUMBEROFCOLUMNS, and any value below 24 makes one of its index
    ''' assignments fail into its Catch.
    ''' </summary>
    Public NUMBEROFGROUNDSTATIONS As Short = 0
    Public NUMBEROFCOLUMNS As Short = 0

    Public Const NOTASSIGNED As String = "<<Not Assigned>>"

    Public Const HFDLACTIVEFREQUENCIESDATABASEFILENAMETEXT As String = "HFDLActiveFrequencies"
    Public Const HFDLACTIVEFREQUENCIESDATABASEFILENAMESUFFIX As String = ".sqb"
    Public Const DISPLAYDATAGRIDFORMATBYGROUNDSTATIONTEXT As String = "DISPLAYDATAGRIDBYGROUNDSTATION"
    Public Const DISPLAYDATAGRIDFORMATBYFREQUENCYTEXT As String = "DISPLAYDATAGRIDBYFREQUENCY"
    ''' <summary>
    ''' Written as the first line of a delimited file, a sep= line tells spreadsheet programs which
    ''' delimiter to use, here a tab.
    ''' </summary>
    Public Const EXCELSEPARATOR As String = "sep=" & vbTab
    Public Const SQLITEDLL As String = "System.Data.SQLite.dll"

    Public Const SQLITERETRYCTR As Integer = 30
    ''' <summary>
    ''' Prefix for a hidden companion column, typed DATETIME or INTEGER, paired with a display
    ''' column that has ContainsSortColumn set; for example, SORTReceivedAt1 sits beside
    ''' ReceivedAt1.
    ''' </summary>
    Public Const SORTCOLUMNNAMEPREFIX As String = "SORT"

    Public Const HFDLACTIVEFREQUENCIESINI As String = "HFDLActiveFrequencies.ini"
    Public Const DEBUGPADDINGLENGTH As Integer = 50
    Public Const DEBUGTIMEFORMAT As String = "#####0.00"

    ''' <summary>
    ''' These formats differ only in separators. APPDATEANDTIMEFORMAT runs the date straight into
    ''' the hour, the WITHSPACE form puts a space there, and NOCOLON drops the colons, leaving only
    ''' digits.
    ''' </summary>
    Public Const APPDATEANDTIMEFORMAT As String = "yyyyMMddHH:mm:ss"
    Public Const APPDATEANDTIMEFORMATWITHSPACE As String = "yyyyMMdd HH:mm:ss"
    Public Const APPDATEANDTIMEFORMATNOCOLON As String = "yyyyMMddHHmmss"
    Public Const APPDATEFORMAT As String = "yyyyMMdd"
    Public Const APPTIMEFORMAT As String = "HH:mm:ss"
    Public Const TIMEFORMATWITHSPACE As String = " HH:mm:ss"
    Public Const TIMEFORMATHOURSMINS As String = "HH:mm"
    Public Const FULLDATETIMESTAMP As String = "yyyyMMdd HH:mm:ss.fff"
    Public Const FULLDATETIMESTAMPWITHLEADINGSPACE As String = " yyyyMMdd HH:mm:ss.fff"

    Public Const DUMPHFDLTEXT As String = "dumphfdl"
    Public Const PCHFDLTEXT As String = "PC-HFDL"
    Public Const MULTIPSKTEXT As String = "MultiPSK"

    Public Const LOGFILETEXTEXTENSION As String = ".log"
    Public Const LOGFILEEXCELEXTENSION As String = ".csv"
    Public Const HFDLACTIVEFREQUENCIESBADDATAFILENAMETEXT As String = "HFDLActiveFrequencies_BadData"
    Public Const HFDLACTIVEFREQUENCIESDEBUGFILENAMETEXT As String = "HFDLActiveFrequencies_Debug"
    Public Const HFDLACTIVEFREQUENCIESLOGFILENAMETEXT As String = "HFDLActiveFrequencies"
    Public Const HFDLRECEIVEDFREQUENCIESLOGFILENAMETEXT As String = "HFDLReceivedFrequencies"
    Public Const HFDLACTIVEFREQUENCIESLOGSAVEDDATAGRIDFILENAMETEXT As String = "HFDLActiveFrequencies_SavedDataGrid"
    Public Const HFDLGROUNDSTATIONSTIMEZONEFILENAMETEXT As String = "HFDL_Ground_Station_TimeZones.txt"

    Public Const GROUNDSTATIONSTATUSSQUITTERTEXT As String = "Squitter"
    Public Const GROUNDSTATIONSTATUSBLANKTEXT As String = ""
    Public Const GROUNDSTATIONSTATUSTIMEOUTTEXT As String = "Timeout"

    Public Const MULTIPSKLANGUAGEENGLISHTEXT As String = "English"
    Public Const MULTIPSKLANGUAGEFRENCHTEXT As String = "French"
    Public Const MULTIPSKLANGUAGESPANISHTEXT As String = "Spanish"
    Public Const MULTIPSKSQUITTERMESSAGETEXT As String = "Squitter Protocol Data Unit"
    Public Const AUTOSTARTTEXT As String = "AUTOSTART"

    Public Const SYSTEMTABLEPCHFDLVERSIONTEXT As String = "Version "
    Public Const SYSTEMTABLEDUMPHFDLVERSIONTEXT As String = "version = "
    Public Const SYSTEMTABLEPCHFDLLATITUDETEXT As String = "Latitude "
    Public Const SYSTEMTABLEDUMPHFDLLATITUDETEXT As String = "lat = "

    Public Const DEFAULTHOMESQUITTERTIMEOUT As Integer = 5


    Public Const DEFAULTGROUNDSTATIONTIMEOUT As Integer = 10
    Public Const ALERTTEXT1 = "*** POSSIBLE NEW SYSTEM TABLE "
    Public Const ALERTTEXT2 = " Also check 'BadData' file ***"

    ''' <summary>
    ''' Declared without bounds, so it is Nothing until assigned.
    ''' PopulateGroundStationNamesIntoActiveFrequencyDataTable reads each entry as a comma-separated
    ''' line whose first field is a numeric id.
    ''' </summary>
    Public SystemTable() As String
    Public HFDLGroundStationTimeZones() As String
    Public HFDLGroundStationTimeZone
    ''' <summary>
    ''' An upper bound of -1 gives an empty array of length 0 rather than Nothing, so loops over its
    ''' Length run zero times until it is resized.
    ''' </summary>
    Public GroundStationArray(-1) As GroundStationDataStructure
    Public GroundStationLocalTimes As String = ""

    ''' <summary>
    ''' Also starts empty; InitialiseActiveFrequencyDataTableArray resizes it to NUMBEROFCOLUMNS
    ''' entries and fills it.
    ''' </summary>
    Public ActiveFrequencyArray(-1) As GridColumnsStructure
    Public DisplayDataTableByGroundStation As New DataTable
    Public DisplayDataTableByFrequency As New DataTable
    ''' <summary>
    ''' Starts as its own empty table, not as a reference to either of the two tables above.
    ''' </summary>
    Public DisplayDataTable As New DataTable
    Public DataGridDataError As Boolean = False

    ''' <summary>
    ''' Blocks the calling thread; on the UI thread the form also stops repainting for the whole
    ''' delay.
    ''' </summary>
    Public Sub Sleep(ByVal dwMilliseconds As Integer)
        Thread.Sleep(dwMilliseconds)
    End Sub

    Public DefaultDataGridLineColour As Color = Color.Black
    Public DefaultDataGridBackgroundColour As Color = Color.White
    Public DefaultDataGridTextColour As Color = Color.Black
    Public DefaultDataGridSelectedColour As Color = Color.Pink
    Public DefaultDataGridFont As New Font("Microsoft San Serif", 8.25)
    Public DefaultDataGridHomeSquitterColour As Color = Color.LightGreen
    Public DefaultDataGridGroundStationTimeOutColour As Color = Color.Orange

    ''' <summary>
    ''' Describes one grid column. ColumnType is set only for DATETIME, INTEGER and BOOLEAN entries
    ''' and stays Nothing elsewhere.
    ''' </summary>
    Public Structure GridColumnsStructure
        Dim ColumnName As String
        Dim ColumnText As String
        Dim DefaultWidth As Integer
        Dim ContainsSortColumn As Boolean
        Dim Visible As Boolean
        Dim ColumnType As String
    End Structure

    ''' <summary>
    ''' The order fixes each status at an index: 0 for Squitter, 1 for the empty status, 2 for
    ''' Timeout.
    ''' </summary>
    Public GroundStationStatusArray() As String = {GROUNDSTATIONSTATUSSQUITTERTEXT, GROUNDSTATIONSTATUSBLANKTEXT, GROUNDSTATIONSTATUSTIMEOUTTEXT}
    Public HFDLActiveFrequenciesBadDataFilename As String = ""
    Public HFDLActiveFrequenciesDebugFilename As String = ""
    Public HFDLActiveFrequenciesLogFilename As String = ""
    Public HFDLReceivedFrequenciesLogFilename As String = ""
    Public HFDLActiveFrequenciesDatabaseFilename As String = ""

    ''' <summary>
    ''' Single shared reporter. Every handler here calls the three Set methods first and then
    ''' ProcessErrorMessage.
    ''' </summary>
    Public ErrorDisplay As New ErrorDisplayClass

    Public StatisticsFormDisplayed As Boolean = False
    Public ApplicationStatus As ApplicationStatusEnum = ApplicationStatusEnum.APPLICATIONSTATUSNOTHING
    Public Enum ApplicationStatusEnum
        APPLICATIONSTATUSNOTHING = 0
        APPLICATIONSTATUSRUNNING
        APPLICATIONSTATUSINITIALISATION
    End Enum

    Enum DisplayFormEnum
        SELECTEDFORMOPTIONSNOTHING = 0
        SELECTEDFORMOPTIONACARSOPTIONS
        SELECTEDFORMOPTIONSCOLOURSFONTS
        SELECTEDFORMOPTIONSCOLUMNS
        SELECTEDFORMOPTIONSEXPORTIMPORT
        SELECTEDFORMOPTIONSEXCLUDEDAIRCRAFT
        SELECTEDFORMOPTIONSFILESANDFOLDERSDATABASES
        SELECTEDFORMOPTIONSFILESANDFOLDERSIMAGES
        SELECTEDFORMOPTIONSFILESANDFOLDERSOTHERS
        SELECTEDFORMOPTIONSGOOGLEEARTH
        SELECTEDFORMOPTIONSLOGFILES
        SELECTEDFORMOPTIONSMISCELLANEOUSSETTINGS
        SELECTEDFORMOPTIONNETWORKCONNECTIONSATOI
        SELECTEDFORMOPTIONNETWORKCONNECTIONSJTOL
        SELECTEDFORMOPTIONNETWORKCONNECTIONSMTOZ
        SELECTEDFORMOPTIONSYSTEMDISPLAYOPTIONS
        SELECTEDFORMOPTIONUSERFILTERS
        SELECTEDFORMOPTIONVDL2GROUNDSTATIONS
        SELECTEDFORMPROCESSLOGFILE
    End Enum

    Public Enum DisplayProgressEnum
        DISPLAYPROGESSNOTASSIGNED = 0
        DISPLAYROGRESSFREEZE
        DISPLAYPROGRESSREMOVESTATUSMESSAGE
    End Enum

    Public DisplayProgress As DisplayProgressEnum = DisplayProgressEnum.DISPLAYPROGESSNOTASSIGNED
    Public DisplayDateFormat As String = ""

    Public ReadHFDLActiveFrequenciesDataBackgroundWorker As New System.ComponentModel.BackgroundWorker
    Public BackgroundWorkerHFDLActiveFrequenciesRunning As Boolean = False
    Public AutoStart As Boolean = False

    Public LogBadDataDumpHFDL As Boolean = False
    Public LogBadDataPCHFDL As Boolean = False
    Public LogBadDataMultiPSK As Boolean = False

    Public DebugRefreshActiveFrequencyDisplay As Boolean = False
    Public DebugFeedProcessTime As Boolean = False
    Public DebugOtherEventsProcessTime As Boolean = False
    Public DebugSQLiteErrors As Boolean = False
    Public DebugDumpHFDL As Boolean = False
    Public DebugPCHFDL As Boolean = False
    Public DebugMultiPSK As Boolean = False
    Public DebugSystemTable As Boolean = False
    Public RefreshDisplayRequired As Boolean = False

    Public DisplayAllColumns As Boolean = False
    Public DisplayGroundStationLocalTimes As Boolean = False
    Public TestSomething1 As Boolean = False
    Public TestSomething2 As Boolean = False

    ''' <summary>
    ''' A time-only literal takes the default date, so this starts equal to Date.MinValue.
    ''' </summary>
    Public CurrentLogDateTime As Date = #12:00:00 AM#
    Public CurrentLogFileDay As Integer = 0

    Public dumphfdlCounter As Integer = 0
    Public PCHFDLCounter As Integer = 0
    Public MultiPSKCounter As Integer = 0

    ''' <summary>
    ''' One decoded squitter as DumpHFDLActiveFrequencyData prints it: the originating station and
    ''' time, then a list of stations, each with its own frequency list.
    ''' </summary>
    Public Structure HFDLActiveFrequencyDataStructure
        Dim OriginatingGroundStationName As String
        Dim OriginatingDateTime As DateTime
        Dim GroundStationData() As GroundStationDataStructure
    End Structure

    ''' <summary>
    ''' Frequencies are kept as strings, and DumpHFDLActiveFrequencyData writes them out unchanged.
    ''' </summary>
    Public Structure GroundStationDataStructure
        Dim GroundStationId As Integer
        Dim GroundStationName As String
        Dim Frequency() As String
    End Structure

    Public HFDLGroundStationsTimeZoneData As New DataTable

    Public SystemTableVersionNumber As Integer = 0
    Public FeedSystemTableVersion As Integer = 0

    Public MultiPSKLanguages() As String = {MULTIPSKLANGUAGEENGLISHTEXT, MULTIPSKLANGUAGEFRENCHTEXT, MULTIPSKLANGUAGESPANISHTEXT}
    ''' <summary>
    ''' Parallel to MultiPSKLanguages: the text at each index belongs to the language at the same
    ''' index, so both arrays must keep the same order and length.
    ''' </summary>
    Public LANGUAGEMULTIPSKSYSTEMTABLEVERSIONTEXT() As String = {"System table version: ", "Version de la table syst me: ", "Versi?n del sistema: "}

    ''' <summary>
    ''' Fills ActiveFrequencyArray with the grid's column catalogue. The first loop gives every slot
    ''' ContainsSortColumn False and Visible True, so each entry below states only where it differs.
    ''' It fills 5 slots before the frequency loop, 3 per frequency inside it (4 × 3 = 12) and 7
    ''' after it, 24 in all; any slot past 23 keeps only the defaults and has no name. An index
    ''' error from a short array is caught and reported, and the entries filled up to that point
    ''' remain.
    ''' </summary>
    Public Sub InitialiseActiveFrequencyDataTableArray()

        Try
            Dim ColumnCtr As Short = 0

            ' ReDim without Preserve discards any earlier layout. With NUMBEROFCOLUMNS at 0 this
            ' yields an empty array, and the first assignment below fails.
            ReDim ActiveFrequencyArray(NUMBEROFCOLUMNS - 1)

            For ctr As Integer = 0 To ActiveFrequencyArray.Length - 1
                ActiveFrequencyArray(ctr).ContainsSortColumn = False
                ActiveFrequencyArray(ctr).Visible = True
            Next

            ColumnCtr = 0
            ActiveFrequencyArray(ColumnCtr).ColumnName = "ReceivedSQAt"
            ActiveFrequencyArray(ColumnCtr).ColumnText = "Received Sqtr"
            ' The display column carries ContainsSortColumn, and the next slot is its hidden SORT
            ' companion typed DATETIME.
            ActiveFrequencyArray(ColumnCtr).ContainsSortColumn = True
            ActiveFrequencyArray(ColumnCtr).DefaultWidth = 102

            ColumnCtr += 1
            ActiveFrequencyArray(ColumnCtr).ColumnName = SORTCOLUMNNAMEPREFIX & "ReceivedSQAt"
            ActiveFrequencyArray(ColumnCtr).ColumnText = "Full Recd SQ Date"
            ActiveFrequencyArray(ColumnCtr).Visible = False
            ActiveFrequencyArray(ColumnCtr).ColumnType = "DATETIME"
            ActiveFrequencyArray(ColumnCtr).DefaultWidth = 40

            ColumnCtr += 1
            ActiveFrequencyArray(ColumnCtr).ColumnName = "HFDLGndStnId"
            ActiveFrequencyArray(ColumnCtr).ColumnText = "HFDL Id"
            ActiveFrequencyArray(ColumnCtr).ColumnType = "INTEGER"
            ActiveFrequencyArray(ColumnCtr).DefaultWidth = 20

            ColumnCtr += 1
            ' Two name columns exist. GroundStationName holds the plain name and stays hidden,
            ' while DisplayGroundStationName is the shown text, which
            ' PopulateGroundStationNamesIntoActiveFrequencyDataTable may extend with a third
            ' field.
            ActiveFrequencyArray(ColumnCtr).ColumnName = "DisplayGroundStationName"
            ActiveFrequencyArray(ColumnCtr).ColumnText = "Gnd Station"
            ActiveFrequencyArray(ColumnCtr).DefaultWidth = 100

            ColumnCtr += 1
            ActiveFrequencyArray(ColumnCtr).ColumnName = "GroundStationName"
            ActiveFrequencyArray(ColumnCtr).ColumnText = "Gnd Station"
            ActiveFrequencyArray(ColumnCtr).Visible = False
            ActiveFrequencyArray(ColumnCtr).DefaultWidth = 100

            ColumnCtr += 1
            ' Gives Frequency1 to Frequency4, the column names that
            ' PopulateGroundStationNamesIntoActiveFrequencyDataTable also builds from
            ' MAXNUMBEROFFREQUENCIES.
            For ctr As Integer = 0 To MAXNUMBEROFFREQUENCIES - 1

                ' Each pass uses three slots: frequency, received date and hidden SORT date. For
                ' ctr = 0 this fills slots 5, 6 and 7 with Frequency1, ReceivedAt1 and
                ' SORTReceivedAt1; for ctr = 3 it fills slots 14 to 16.
                ActiveFrequencyArray(ColumnCtr).ColumnName = "Frequency" & ctr + 1
                ActiveFrequencyArray(ColumnCtr).ColumnText = "Freq"
                ActiveFrequencyArray(ColumnCtr).ColumnType = "INTEGER"
                ActiveFrequencyArray(ColumnCtr).DefaultWidth = 40

                ColumnCtr += 1
                ActiveFrequencyArray(ColumnCtr).ColumnName = "ReceivedAt" & ctr + 1
                ActiveFrequencyArray(ColumnCtr).ColumnText = "Recd Date"
                ActiveFrequencyArray(ColumnCtr).Visible = False
                ' The setting is read only here, so a change to DataGridDisplayDateColumns takes
                ' effect only when this routine runs again.
                If My.Settings.DataGridDisplayDateColumns Then ActiveFrequencyArray(ColumnCtr).Visible = True
                ActiveFrequencyArray(ColumnCtr).ContainsSortColumn = True
                ActiveFrequencyArray(ColumnCtr).DefaultWidth = 102

                ColumnCtr += 1
                ActiveFrequencyArray(ColumnCtr).ColumnName = SORTCOLUMNNAMEPREFIX & "ReceivedAt" & ctr + 1
                ActiveFrequencyArray(ColumnCtr).ColumnText = "Full Recd Date"
                ActiveFrequencyArray(ColumnCtr).ColumnType = "DATETIME"
                ActiveFrequencyArray(ColumnCtr).Visible = False
                ActiveFrequencyArray(ColumnCtr).DefaultWidth = 40

                ColumnCtr += 1

            Next

            ' After the loop ColumnCtr is 5 + 12 = 17, so Status lands in slot 17 and TimeOut in
            ' slot 23.
            ActiveFrequencyArray(ColumnCtr).ColumnName = "Status"
            ActiveFrequencyArray(ColumnCtr).ColumnText = "Status"              ' Squitter? Timeout?
            ActiveFrequencyArray(ColumnCtr).Visible = True
            ActiveFrequencyArray(ColumnCtr).ContainsSortColumn = True
            ActiveFrequencyArray(ColumnCtr).DefaultWidth = 50

            ColumnCtr += 1
            ActiveFrequencyArray(ColumnCtr).ColumnName = SORTCOLUMNNAMEPREFIX & "Status"
            ActiveFrequencyArray(ColumnCtr).ColumnText = "Status"
            ActiveFrequencyArray(ColumnCtr).ColumnType = "INTEGER"
            ActiveFrequencyArray(ColumnCtr).Visible = False
            ActiveFrequencyArray(ColumnCtr).DefaultWidth = 50

            ColumnCtr += 1
            ActiveFrequencyArray(ColumnCtr).ColumnName = "FeedFrequencyData"
            ActiveFrequencyArray(ColumnCtr).ColumnText = "FeedFrequencyData"
            ActiveFrequencyArray(ColumnCtr).Visible = False
            ActiveFrequencyArray(ColumnCtr).DefaultWidth = 50

            ColumnCtr += 1
            ActiveFrequencyArray(ColumnCtr).ColumnName = "FeedDateData"
            ActiveFrequencyArray(ColumnCtr).ColumnText = "FeedDateData"
            ActiveFrequencyArray(ColumnCtr).Visible = False
            ActiveFrequencyArray(ColumnCtr).DefaultWidth = 50

            ColumnCtr += 1
            ActiveFrequencyArray(ColumnCtr).ColumnName = "Selected"
            ActiveFrequencyArray(ColumnCtr).ColumnText = "Selected"
            ActiveFrequencyArray(ColumnCtr).ColumnType = "BOOLEAN"
            ActiveFrequencyArray(ColumnCtr).Visible = False
            ActiveFrequencyArray(ColumnCtr).DefaultWidth = 50

            ColumnCtr += 1
            ActiveFrequencyArray(ColumnCtr).ColumnName = "HomeSquitter"
            ActiveFrequencyArray(ColumnCtr).ColumnText = "HomeSquitter"         ' Squitter is from a Home Ground Station
            ActiveFrequencyArray(ColumnCtr).ColumnType = "BOOLEAN"
            ActiveFrequencyArray(ColumnCtr).Visible = False
            ActiveFrequencyArray(ColumnCtr).DefaultWidth = 50

            ColumnCtr += 1
            ActiveFrequencyArray(ColumnCtr).ColumnName = "TimeOut"
            ActiveFrequencyArray(ColumnCtr).ColumnText = "TimeOut"            ' if no Squitter received within ?? minutes - set status = timeout
            ActiveFrequencyArray(ColumnCtr).ColumnType = "BOOLEAN"
            ActiveFrequencyArray(ColumnCtr).Visible = False
            ActiveFrequencyArray(ColumnCtr).DefaultWidth = 50

        Catch ex As Exception
            ' LocalErrorValue stays empty, so the report carries only the exception message and
            ' the origin name.
            Dim LocalErrorValue As String = ""
            ErrorDisplay.SetErrorMessage(ex.Message)
            ErrorDisplay.SetErrorValues(LocalErrorValue)
            ErrorDisplay.SetOriginatingCode("InitialiseActiveFrequencyDataTableArray")
            ErrorDisplay.ProcessErrorMessage(True, "", True)
        End Try

    End Sub

    ''' <summary>
    ''' Adds one row per SystemTable entry to inDataTable. The table must already have HFDLGndStnId,
    ''' both name columns, and FrequencyN and ReceivedAtN for N up to MAXNUMBEROFFREQUENCIES, or
    ''' setting a cell throws. Existing rows are kept and not checked, so a second call adds every
    ''' station again.
    ''' </summary>
    Public Sub PopulateGroundStationNamesIntoActiveFrequencyDataTable(ByRef inDataTable As DataTable)

        Dim Splitstring() As String
        Dim NewRow As DataRow

        Try

            For ctr As Integer = 0 To SystemTable.Length - 1
                NewRow = inDataTable.NewRow
                ' Each new row starts with every frequency and date cell as DBNull, so nothing
                ' shows for a station until a value is stored.
                For FreqCtr As Integer = 0 To MAXNUMBEROFFREQUENCIES - 1
                    NewRow("Frequency" & FreqCtr + 1) = DBNull.Value
                    NewRow("ReceivedAt" & FreqCtr + 1) = DBNull.Value
                Next
                ' For example, an entry "7,NAME,PLACE" gives id 7, GroundStationName NAME, and
                ' display text "NAME, PLACE" when DisplayFullGroundStationNames is set. A
                ' non-numeric first field makes CInt throw, and too few fields throw on the index.
                ' Either case jumps to the Catch, so later entries are not added.
                Splitstring = Split(SystemTable(ctr), ",")
                NewRow("HFDLGndStnId") = CInt(Splitstring(0))
                NewRow("GroundStationName") = Splitstring(1)
                If My.Settings.DisplayFullGroundStationNames Then
                    NewRow("DisplayGroundStationName") = Splitstring(1) & ", " & Splitstring(2)
                Else
                    NewRow("DisplayGroundStationName") = Splitstring(1)
                End If
                inDataTable.Rows.Add(NewRow)

            Next
            ' Marks the new rows Unchanged, so later RowState checks see only edits made after
            ' population. When the loop throws, this call is skipped and rows already added stay
            ' in the Added state.
            inDataTable.AcceptChanges()

        Catch ex As Exception
            Dim LocalErrorValue As String = ""
            ErrorDisplay.SetErrorMessage(ex.Message)
            ErrorDisplay.SetErrorValues(LocalErrorValue)
            ErrorDisplay.SetOriginatingCode("PopulateGroundStationIntoActiveFrequencyDataTable - Oops")
            ErrorDisplay.ProcessErrorMessage(True, "", True)
        End Try
    End Sub

    ''' <summary>
    ''' Routes to WriteToHFDLLogFile with a source prefix. That routine handles write failures
    ''' itself, so this Catch sees only errors raised outside the write.
    ''' </summary>
    Public Sub WriteToHFDLActiveFrequenciesLogFile(ByVal inText As String)

        Dim SourceFunction As String = "WriteToHFDLActiveFrequenciesLogFile Error - "

        Try
            WriteToHFDLLogFile(SourceFunction, HFDLActiveFrequenciesLogFilename, inText)
        Catch ex As Exception
            Dim errorvalue As String = ""
            ErrorDisplay.SetErrorMessage(ex.Message)
            ErrorDisplay.SetErrorValues(errorvalue)
            ErrorDisplay.SetOriginatingCode("WriteToHFDLActiveFrequenciesLogFile - Fatal Error")
            ErrorDisplay.ProcessErrorMessage(True, "", True)
        End Try

    End Sub

    ''' <summary>
    ''' Same as WriteToHFDLActiveFrequenciesLogFile, but appends to
    ''' HFDLReceivedFrequenciesLogFilename.
    ''' </summary>
    Public Sub WriteToHFDLReceivedFrequenciesLogFile(ByVal inText As String)

        Dim SourceFunction As String = "WriteToHFDLReceivedFrequenciesLogFile Error - "

        Try
            WriteToHFDLLogFile(SourceFunction, HFDLReceivedFrequenciesLogFilename, inText)
        Catch ex As Exception
            Dim errorvalue As String = ""
            ErrorDisplay.SetErrorMessage(ex.Message)
            ErrorDisplay.SetErrorValues(errorvalue)
            ErrorDisplay.SetOriginatingCode("WriteToHFDLActiveFrequenciesLogFile - Fatal Error")
            ErrorDisplay.ProcessErrorMessage(True, "", True)
        End Try

    End Sub

    ''' <summary>
    ''' Appends one line to the bad-data file, opening and closing it on each call so nothing stays
    ''' open between writes. AddSpacer adds a newline before WriteLine adds its own, leaving a blank
    ''' line after the entry. Locking is left to the caller, through
    ''' SyncLocks.WriteToBadDataFileDatalock.
    ''' </summary>
    Public Sub WriteToBadDataOutputFile(ByVal inText As String, Optional ByVal AddSpacer As Boolean = False)

        Dim AFile As StreamWriter = Nothing

        Try
            If AddSpacer Then inText = inText & vbNewLine
            MainForm.ErrorToolStripLabel.Text = ""
            AFile = File.AppendText(HFDLActiveFrequenciesBadDataFilename)
            AFile.WriteLine(inText)
            AFile.Close()
        Catch ex As Exception
            ' If File.AppendText failed, AFile is still Nothing and Close throws. The inner Try
            ' absorbs that, so the original error is the one reported.
            Try
                AFile.Close()
            Catch ex2 As Exception

            End Try
            Dim errorvalue As String = ""
            ErrorDisplay.SetErrorMessage(ex.Message)
            ErrorDisplay.SetErrorValues(errorvalue)
            ErrorDisplay.SetOriginatingCode("WriteToBadDataOutputFile - Fatal Error")
            ErrorDisplay.ProcessErrorMessage(True, "", True)
        End Try

    End Sub

    ''' <summary>
    ''' Uses the same append-and-close pattern for the debug file, and a failure also shows message
    ''' boxes before reaching ErrorDisplay. It does not log its own failure back into the debug
    ''' file, so a failing debug write cannot recurse.
    ''' </summary>
    Public Sub WriteToDebugOutputFile(ByVal inText As String, Optional ByVal AddSpacer As Boolean = False)

        Dim AFile As StreamWriter = Nothing

        Try
            If AddSpacer Then inText = inText & vbNewLine
            MainForm.ErrorToolStripLabel.Text = ""
            AFile = File.AppendText(HFDLActiveFrequenciesDebugFilename)
            AFile.WriteLine(inText)
            AFile.Close()
        Catch ex As Exception
            MsgBox(ex.Message)
            Try
                AFile.Close()
            Catch ex2 As Exception
                MsgBox(ex2.Message)
            End Try
            Dim errorvalue As String = ""
            ErrorDisplay.SetErrorMessage(ex.Message)
            ErrorDisplay.SetErrorValues(errorvalue)
            ErrorDisplay.SetOriginatingCode("WriteToDebugOutputFile - Fatal Error")
            ErrorDisplay.ProcessErrorMessage(True, "", True)
        End Try

    End Sub

    ''' <summary>
    ''' Shared appender for the two log files. A failed write does not reach ErrorDisplay. Instead
    ''' it builds a multi-line note of source prefix, message, file name, the text that was not
    ''' written and the time, and appends that note to the debug file while holding the debug lock.
    ''' </summary>
    Public Sub WriteToHFDLLogFile(ByVal inSource As String, ByVal inFilename As String, ByVal inText As String)
        Dim AFile As StreamWriter = Nothing

        Try
            AFile = File.AppendText(inFilename)
            AFile.WriteLine(inText)
            AFile.Close()
        Catch ex As Exception
            Dim ErrorValue As String = ""
            ErrorValue = inSource & ex.Message & vbNewLine
            ErrorValue = ErrorValue & "Filename = " & inFilename & vbNewLine
            ErrorValue = ErrorValue & "Data = " & inText & vbNewLine
            ' The stamp is taken in UTC, not local time.
            ErrorValue = ErrorValue & " at " & Format(Now.ToUniversalTime, APPDATEANDTIMEFORMATWITHSPACE)

            SyncLock SyncLocks.WriteToDebugDataFileDatalock
                WriteToDebugOutputFile(ErrorValue)
            End SyncLock
            Try
                AFile.Close()
            Catch ex2 As Exception
            End Try
        End Try

    End Sub

    ''' <summary>
    ''' Counts lines by reading the whole file with the system default encoding. An empty file gives
    ''' 0, and a final line without a trailing newline still counts, so "a", newline, "b" gives 2
    ''' with or without a trailing newline. Opening the file is outside any Try, so a failure to
    ''' open raises to the caller; an exception while reading a line is reported through
    ''' ErrorDisplay.
    ''' </summary>
    Function CountLinesInFile(ByVal inFilename As String) As Integer

        Dim AFile As StreamReader = My.Computer.FileSystem.OpenTextFileReader(inFilename, System.Text.Encoding.Default)
        Dim CurrentLine As String = ""
        Dim LineCtr As Integer = 0

        Do While Not AFile.EndOfStream
            Try
                CurrentLine = AFile.ReadLine
                LineCtr += 1
            Catch ex As Exception
                Dim ErrorValue As String = ""
                ErrorValue = "CurrentLine|" & CurrentLine
                ErrorDisplay.SetErrorMessage(ex.Message)
                ErrorDisplay.SetErrorValues(ErrorValue)
                ErrorDisplay.SetOriginatingCode("ReadDumpVDL2LogFile - CountLines")
                ErrorDisplay.ProcessErrorMessage(True, "", True)
            End Try
        Loop
        AFile.Close()

        Return LineCtr

    End Function

    ''' <summary>
    ''' Writes a squitter as indented text: a header line, the originating station with its time,
    ''' then each listed station one tab in and each of its frequencies two tabs in.
    ''' GroundStationData and every Frequency array must be non-Nothing, because their Length is
    ''' read with no check and nothing here catches the error.
    ''' </summary>
    Public Sub DumpHFDLActiveFrequencyData(ByVal inData As HFDLActiveFrequencyDataStructure, ByVal inSource As String, ByVal inLogFile As String)

        Dim OutputText As String = "Decoded Squitter Data" & vbNewLine

        OutputText = OutputText & inData.OriginatingGroundStationName & " " & Format(inData.OriginatingDateTime, APPDATEANDTIMEFORMATWITHSPACE) & vbNewLine

        For groundctr As Integer = 0 To inData.GroundStationData.Length - 1
            OutputText = OutputText & vbTab & inData.GroundStationData(groundctr).GroundStationName & vbNewLine
            For freqctr As Integer = 0 To inData.GroundStationData(groundctr).Frequency.Length - 1
                OutputText = OutputText & vbTab & vbTab & inData.GroundStationData(groundctr).Frequency(freqctr) & vbNewLine
            Next
        Next
        ' Only the exact text DEBUG sends the output to the debug file; any other value, including
        ' an empty one, sends it to the bad-data file.
        If inLogFile = "DEBUG" Then
            WriteToDebugOutputFile(inSource & vbNewLine & OutputText)
        Else
            WriteToBadDataOutputFile(inSource & vbNewLine & OutputText)
        End If

    End Sub

End Module
