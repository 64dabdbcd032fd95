Module UpdateDataTableModule
    ''' <summary>
    ''' One flattened record per ground station and frequency pair in a squitter, with the
    ''' originator name and time copied onto every record so each entry can be handled alone.
    ''' GroundStationId is always set to 0 where records are built below.
    ''' </summary>
    Private Structure GroundStationFrequencyStructure
        Dim OriginatingGroundStationName As String
        Dim OriginatingDateTime As DateTime
        Dim GroundStationName As String
        Dim GroundStationId As Integer
        Dim Frequency As String
    End Structure

    ''' <summary>
    ''' ElapsedTime is an output: it covers the debug dump, the chosen merge and the progress
    ''' report, and it is set even when a merge returns early after logging an error, because the
    ''' merges catch their own exceptions and end with Exit Sub instead of throwing. inSource is
    ''' used only as the first line of the debug dump.
    ''' </summary>
    Public Sub PopulateSquitterData(inSource As String, ByVal inSquitterData As HFDLActiveFrequencies.MainModule.HFDLActiveFrequencyDataStructure, ByRef ElapsedTime As TimeSpan)
        '
        ' Subroutine PopulateSquitterData:
        ' Squitter data holds the originating ground station name, the originating date and time
        ' and the ground stations heard by the originating ground station, each with its list of frequencies in kHz.
        '
        'Pass data to either PopulateSquitterDataIntoGroundStationDataTable or PopulateSquitterDataIntoFrequencyDataTable to end up with merging the squitter data into the appropriate datatable
        '
        Dim SubRoutineName As String
        Dim StartTime As DateTime
        Dim EndTime As DateTime
        Dim SquitterDataText As String

        SubRoutineName = ""

        ' The clock starts before the text dump is built, so the reported time includes string
        ' building and the debug-file write as well as the table merge.
        StartTime = Now()
        EndTime = Nothing

        ' Dump layout: the source on its own line, then the originator name and time, then each
        ' listed station name on its own line with each of its frequencies on a tab-indented line
        ' below it. For example, two stations with one frequency each give four lines after the
        ' originator line: station, tabbed frequency, station, tabbed frequency.
        SquitterDataText = inSource & vbNewLine & inSquitterData.OriginatingGroundStationName & " "
        SquitterDataText = SquitterDataText & inSquitterData.OriginatingDateTime & vbNewLine
        For GroundStationCount = 0 To inSquitterData.GroundStationData.Length - 1
            SquitterDataText = SquitterDataText & inSquitterData.GroundStationData(GroundStationCount).GroundStationName & vbNewLine
            For FrequencyCount = 0 To inSquitterData.GroundStationData(GroundStationCount).Frequency.Length - 1
                SquitterDataText = SquitterDataText & vbTab & inSquitterData.GroundStationData(GroundStationCount).Frequency(FrequencyCount) & vbNewLine
            Next
        Next

        ' The dump is written on every call, whatever DebugOtherEventsProcessTime is; only the
        ' timing line further down depends on that flag.
        SyncLock SyncLocks.WriteToDebugDataFileDatalock
            WriteToDebugOutputFile("outHFDLActiveFrequencyData" & vbNewLine & SquitterDataText, False)
        End SyncLock

        ' Any setting value other than the by-ground-station text, including an empty or
        ' unexpected one, selects the by-frequency merge. SubRoutineName records which merge ran,
        ' and it is used only as the label of the timing line.
        If My.Settings.DisplayDataGridFormat = DISPLAYDATAGRIDFORMATBYGROUNDSTATIONTEXT Then
            SubRoutineName = NameOf(HFDLActiveFrequencies.PopulateSquitterDataIntoGroundStationDataTable)
            PopulateSquitterDataIntoGroundStationDataTable(inSquitterData)
        Else
            SubRoutineName = NameOf(HFDLActiveFrequencies.PopulateSquitterDataIntoFrequencyDataTable)
            PopulateSquitterDataIntoFrequencyDataTable(inSquitterData)
        End If

        ' Both merges report 10 when they start; 50 is reported here after the merge returns,
        ' including when it returned early.
        ReadHFDLActiveFrequenciesDataBackgroundWorker.ReportProgress(50)

        EndTime = Now()

        ' Example: a StartTime of 10:00:00.100 and an EndTime of 10:00:00.350 give 250 ms. The
        ' timing line pads the formatted value to ten characters. Its closing timestamp takes a
        ' fresh Now rather than EndTime, so it can be slightly later than the measured end.
        ElapsedTime = EndTime - StartTime

        If DebugOtherEventsProcessTime Then
            SyncLock SyncLocks.WriteToDebugDataFileDatalock
                WriteToDebugOutputFile(SubRoutineName.PadRight(DEBUGPADDINGLENGTH) & ElapsedTime.TotalMilliseconds.ToString(DEBUGTIMEFORMAT).PadLeft(10) & "ms from " & Format(StartTime.ToUniversalTime, FULLDATETIMESTAMP) & " to " & Format(Now.ToUniversalTime(), FULLDATETIMESTAMP) & " UTC", False)
            End SyncLock
        End If

    End Sub

    ''' <summary>
    ''' Each station listed in the squitter updates its own row in DisplayDataTableByGroundStation,
    ''' which must already exist; stations without a row are logged, not added. Numbered slots
    ''' Frequency1.., ReceivedAt1.. and SORTReceivedAt1.. hold the station's current list in
    ''' squitter order. FeedFrequencyData and FeedDateData hold the previous list, so a frequency
    ''' already known keeps its first-received time. Once a station has sent its own squitter
    ''' (HomeSquitter set), reports about it from other stations no longer change its frequencies,
    ''' and this method never clears that flag.
    ''' </summary>
    Public Sub PopulateSquitterDataIntoGroundStationDataTable(inSquitterData As HFDLActiveFrequencies.MainModule.HFDLActiveFrequencyDataStructure)
        Dim SQLiteHFDLActiveFrequenciesRoutines As SQLiteDBHFDLActiveFrequenciesClass
        Dim ActiveFrequencyRows() As DataRow
        ' A bound of -1 creates a zero-length array, so Length starts at 0 and the batch insert
        ' after the station loop is skipped when nothing new was seen.
        Dim ActiveFrequencyArray(-1) As HFDLActiveFrequencies.MainModule.ActiveFrequencyDataStructure
        Dim DateFormat As String
        Dim FeedFrequencies As String
        Dim FeedFrequencyData As String
        Dim FeedDateData As String
        Dim FrequencyList() As String
        Dim FeedDateValue As DateTime
        Dim ErrorLineno As Integer

        ' The instance is given the database file name before any of its deactivation or insert
        ' calls below use it.
        SQLiteHFDLActiveFrequenciesRoutines = New SQLiteDBHFDLActiveFrequenciesClass()

        ' Reports 10 before any work, so progress moves even if the method exits early for a
        ' missing date format.
        ReadHFDLActiveFrequenciesDataBackgroundWorker.ReportProgress(10)
        Application.DoEvents()

        SQLiteHFDLActiveFrequenciesRoutines.SetHFDLActiveDatabaseFilename(HFDLActiveFrequenciesDatabaseFilename)

        DateFormat = ""
        ' The first setting that is on wins: date and time, then day and time, then time alone.
        ' With none set, nothing is merged for this squitter. In these patterns ":" is replaced
        ' by the current culture's time separator; the escaped "/" stays a slash.
        If My.Settings.DataGridDisplayDateAndTime Then
            DateFormat = APPDATEANDTIMEFORMATWITHSPACE
        ElseIf My.Settings.DataGridDisplayDayAndTime Then
            DateFormat = "dd\/HH:mm"
        ElseIf My.Settings.DataGridDisplayTime Then
            DateFormat = TIMEFORMATHOURSMINS
        Else
            SyncLock SyncLocks.WriteToBadDataFileDatalock
                WriteToBadDataOutputFile("PopulateSquitterDataIntoGroundStationDataTable Error 1 - No date format", False)
            End SyncLock
            Exit Sub
        End If

        Try

            ' ErrorLineno is a progress marker that only the catch around each station reports
            ' (Error 7). Its value tells which step of that station's update failed, because the
            ' inner catches log their own error numbers without it.
            ErrorLineno = 1

            ' Stations are handled one at a time against their own rows, so one station's update
            ' does not read another station's row.
            For SquitterGroundStationDataCount = 0 To inSquitterData.GroundStationData.Length - 1

                ErrorLineno = 2
                ' A station reported with no frequency list changes nothing, as in the by-frequency
                ' table.
                If inSquitterData.GroundStationData(SquitterGroundStationDataCount).Frequency.Length = 0 Then Continue For

                Try

                    ' Only the first matching row is used; the code expects one row per station
                    ' name.
                    ActiveFrequencyRows = DisplayDataTableByGroundStation.Select("GroundStationName = '" & inSquitterData.GroundStationData(SquitterGroundStationDataCount).GroundStationName & "'")

                    ' A missing row is logged and the loop moves on to the next station, unlike an
                    ' exception, which ends the whole method.
                    If ActiveFrequencyRows.Length = 0 Then
                        '
                        ' No row in datatable
                        '
                        '
                        ' Error no groundstation in datatable
                        '
                        SyncLock SyncLocks.WriteToBadDataFileDatalock
                            WriteToBadDataOutputFile("PopulateSquitterDataIntoGroundStationDataTable Error 2 - No ground station " & inSquitterData.GroundStationData(SquitterGroundStationDataCount).GroundStationName, False)
                        End SyncLock
                        ErrorLineno = 3
                    Else
                        '
                        ' there is a row in the datatable
                        '
                        ErrorLineno = 4

                        '
                        ' Now update feed dates and feed and sort received dates
                        '
                        CreateFeedDates(inSquitterData.GroundStationData(SquitterGroundStationDataCount).Frequency, inSquitterData.OriginatingDateTime)

                        '
                        ' Create list of numbers from current squitter data
                        '
                        FeedFrequencies = CreateFeedFrequencies(inSquitterData.GroundStationData(SquitterGroundStationDataCount).Frequency)
                        ' An empty FeedFrequencyData means the row has never held a list. It can
                        ' never equal a non-empty FeedFrequencies, so such a station always takes
                        ' the changed-list path, where every reported frequency is treated as new.
                        FeedFrequencyData = ""
                        '
                        ' Get all dates and times from datatable that the lists of numbers were all received
                        '
                        If Not ActiveFrequencyRows(0)("FeedFrequencyData") Is DBNull.Value Then
                            FeedFrequencyData = ActiveFrequencyRows(0)("FeedFrequencyData")
                            FeedDateData = ActiveFrequencyRows(0)("FeedDateData")
                        End If

                        ErrorLineno = 5

                        ' This is exact string equality, so order counts. "5451,6529" against a
                        ' stored "5451,6529" only refreshes the squitter time, but "6529,5451"
                        ' takes the changed-list path, where both frequencies are found in the old
                        ' list, keep their old dates and swap slots.
                        If FeedFrequencies = FeedFrequencyData Then
                            ErrorLineno = 6
                            ' The station's own report always refreshes ReceivedSQAt and marks the
                            ' row HomeSquitter, even when its frequencies are unchanged.
                            If inSquitterData.GroundStationData(SquitterGroundStationDataCount).GroundStationName = inSquitterData.OriginatingGroundStationName Then
                                ActiveFrequencyRows(0)("SORTReceivedSQAt") = inSquitterData.OriginatingDateTime
                                ActiveFrequencyRows(0)("ReceivedSQAt") = Format(inSquitterData.OriginatingDateTime, DateFormat)
                                ActiveFrequencyRows(0)("HomeSquitter") = True
                            Else
                                ' A report from another station refreshes the time only for rows
                                ' whose own squitter has not been seen, so a home time is never
                                ' overwritten by a relayed one.
                                If Not ActiveFrequencyRows(0)("HomeSquitter") Then
                                    ErrorLineno = 7
                                    ActiveFrequencyRows(0)("SORTReceivedSQAt") = inSquitterData.OriginatingDateTime
                                    ActiveFrequencyRows(0)("ReceivedSQAt") = Format(inSquitterData.OriginatingDateTime, DateFormat)
                                End If
                            End If
                            ErrorLineno = 8
                        Else
                            ErrorLineno = 9
                            Try
                                ' With no stored list there is nothing to deactivate, and the code
                                ' goes straight to writing the slots.
                                If Len(FeedFrequencyData) > 0 Then
                                    ErrorLineno = 10
                                    FrequencyList = Split(FeedFrequencyData, ",")
                                    ' Once the row is HomeSquitter, only the station's own report
                                    ' may deactivate its frequencies. A differing list relayed by
                                    ' another station deactivates nothing here, and the branch
                                    ' below also leaves the slots unchanged for it.
                                    If ActiveFrequencyRows(0)("HomeSquitter") Then
                                        If inSquitterData.GroundStationData(SquitterGroundStationDataCount).GroundStationName = inSquitterData.OriginatingGroundStationName Then
                                            For DataCount = 0 To FrequencyList.Length - 1
                                                ' The commas around both strings make this a
                                                ' whole-entry match. Checking "545" in ",5451,6529,"
                                                ' finds nothing, while ",6529," is found. A stored
                                                ' frequency missing from the new list is logged as
                                                ' DeActivated and dated in the database.
                                                If InStr("," & FeedFrequencies & ",", "," & FrequencyList(DataCount) & ",") = 0 Then
                                                    SyncLock SyncLocks.WriteToHFDLLogFilesDatalock
                                                        WriteToHFDLActiveFrequenciesLogFile(inSquitterData.OriginatingGroundStationName & " DeActivated," &
                                                                                            inSquitterData.GroundStationData(SquitterGroundStationDataCount).GroundStationName & "," &
                                                                                            FrequencyList(DataCount) & "," &
                                                                                            Format(inSquitterData.OriginatingDateTime, APPDATEANDTIMEFORMATWITHSPACE)
                                                        )
                                                    End SyncLock
                                                    ' CStr(CInt(..)) passes the stored entry as a plain
                                                    ' integer string. A non-numeric entry throws here
                                                    ' and ends the method through the Error 3 catch.
                                                    SQLiteHFDLActiveFrequenciesRoutines.UpdateDeActivatedDate(CStr(CInt(FrequencyList(DataCount))), inSquitterData.OriginatingDateTime, inSquitterData.OriginatingGroundStationName)
                                                End If
                                            Next
                                        End If
                                        ErrorLineno = 11
                                    Else
                                        ErrorLineno = 12
                                        ' For a row never confirmed by its own squitter, any
                                        ' station's differing report can deactivate the stored
                                        ' frequencies it no longer lists.
                                        For DataCount = 0 To FrequencyList.Length - 1
                                            If InStr("," & FeedFrequencies & ",", "," & FrequencyList(DataCount) & ",") = 0 Then
                                                SyncLock SyncLocks.WriteToHFDLLogFilesDatalock
                                                    WriteToHFDLActiveFrequenciesLogFile(inSquitterData.OriginatingGroundStationName & " DeActivated," &
                                                                                        inSquitterData.GroundStationData(SquitterGroundStationDataCount).GroundStationName & "," &
                                                                                        FrequencyList(DataCount) & "," &
                                                                                        Format(inSquitterData.OriginatingDateTime, APPDATEANDTIMEFORMATWITHSPACE)
                                                    )
                                                End SyncLock
                                                SQLiteHFDLActiveFrequenciesRoutines.UpdateDeActivatedDate(CStr(CInt(FrequencyList(DataCount))), inSquitterData.OriginatingDateTime, inSquitterData.OriginatingGroundStationName)
                                            End If
                                        Next
                                        ErrorLineno = 13
                                    End If
                                End If
                                ErrorLineno = 14
                            Catch ex As Exception
                                ' Exit Sub here abandons the remaining stations, the batch insert
                                ' of activations, the status pass and AcceptChanges. Rows already
                                ' edited for earlier stations keep their new values.
                                SyncLock SyncLocks.WriteToBadDataFileDatalock
                                    DumpHFDLActiveFrequencyData(inSquitterData, NameOf(HFDLActiveFrequencies.PopulateSquitterDataIntoGroundStationDataTable), "BADDATA")
                                    WriteToBadDataOutputFile(NameOf(HFDLActiveFrequencies.PopulateSquitterDataIntoGroundStationDataTable) & " Error 3 - " & Format(Now.ToUniversalTime(), APPDATEANDTIMEFORMATWITHSPACE) & vbNewLine &
                                                             ex.Message, False
                                    )
                                End SyncLock
                                Exit Sub
                            End Try
                            ErrorLineno = 15
                            ' The station's own report always rewrites every slot from its list,
                            ' then marks the row HomeSquitter before the slots are filled.
                            If inSquitterData.GroundStationData(SquitterGroundStationDataCount).GroundStationName = inSquitterData.OriginatingGroundStationName Then
                                ActiveFrequencyRows(0)("SORTReceivedSQAt") = inSquitterData.OriginatingDateTime
                                ActiveFrequencyRows(0)("ReceivedSQAt") = Format(inSquitterData.OriginatingDateTime, DateFormat)
                                ActiveFrequencyRows(0)("HomeSquitter") = True
                                ErrorLineno = 16
                                For FrequencyListCount = 0 To inSquitterData.GroundStationData(SquitterGroundStationDataCount).Frequency.Length - 1
                                    ErrorLineno = 17
                                    Try
                                        ' "Frequency" & FrequencyListCount + 1 builds the column
                                        ' name with the addition done first, so index 0 gives
                                        ' "Frequency1". CInt stores the frequency as an integer; a
                                        ' non-numeric entry throws and ends the method through
                                        ' Error 4.
                                        ActiveFrequencyRows(0)("Frequency" & FrequencyListCount + 1) = CInt(inSquitterData.GroundStationData(SquitterGroundStationDataCount).Frequency(FrequencyListCount))
                                        If Len(FeedFrequencyData) > 0 Then
                                            ErrorLineno = 18
                                            ' A frequency missing from the stored list is new. It
                                            ' gets the squitter time, an Activated log line and an
                                            ' entry for the batch insert. A frequency already
                                            ' stored keeps the date it was first received, taken
                                            ' from FeedDateData.
                                            If InStr("," & FeedFrequencyData & ",", "," & inSquitterData.GroundStationData(SquitterGroundStationDataCount).Frequency(FrequencyListCount) & ",") = 0 Then
                                                '
                                                ' This frequency has not already been received from the same ground station
                                                '
                                                ActiveFrequencyRows(0)("SORTReceivedAt" & FrequencyListCount + 1) = inSquitterData.OriginatingDateTime
                                                ActiveFrequencyRows(0)("ReceivedAt" & FrequencyListCount + 1) = Format(inSquitterData.OriginatingDateTime, DateFormat)

                                                SyncLock SyncLocks.WriteToHFDLLogFilesDatalock
                                                    WriteToHFDLActiveFrequenciesLogFile(inSquitterData.OriginatingGroundStationName & " Activated," &
                                                                                        inSquitterData.GroundStationData(SquitterGroundStationDataCount).GroundStationName & "," &
                                                                                        inSquitterData.GroundStationData(SquitterGroundStationDataCount).Frequency(FrequencyListCount) & "," &
                                                                                        Format(inSquitterData.OriginatingDateTime, APPDATEANDTIMEFORMATWITHSPACE)
                                                )
                                                End SyncLock

                                                ' ReDim Preserve grows the array by one element and
                                                ' keeps the existing entries, so the last index is
                                                ' always the element just added.
                                                ReDim Preserve ActiveFrequencyArray(0 To ActiveFrequencyArray.Length)

                                                ActiveFrequencyArray(ActiveFrequencyArray.Length - 1).GroundStationName = inSquitterData.GroundStationData(SquitterGroundStationDataCount).GroundStationName
                                                ActiveFrequencyArray(ActiveFrequencyArray.Length - 1).ActivatedAt = inSquitterData.OriginatingDateTime
                                                ActiveFrequencyArray(ActiveFrequencyArray.Length - 1).ActivatedBy = inSquitterData.OriginatingGroundStationName
                                                ActiveFrequencyArray(ActiveFrequencyArray.Length - 1).Frequency = inSquitterData.GroundStationData(SquitterGroundStationDataCount).Frequency(FrequencyListCount)
                                                ActiveFrequencyArray(ActiveFrequencyArray.Length - 1).DeActivatedAt = Nothing
                                                ActiveFrequencyArray(ActiveFrequencyArray.Length - 1).DeActivatedBy = ""
                                            Else
                                                '
                                                ' Get the original received at date for the list of frequency
                                                '
                                                ErrorLineno = 19
                                                ' FeedDateData alternates frequency and date, so
                                                ' after Split the frequencies sit at even indexes
                                                ' and each date follows its frequency. For example,
                                                ' "5451,d1,6529,d2" splits into four items, the loop
                                                ' checks indexes 0 and 2, and a match at 2 parses
                                                ' item 3.
                                                FrequencyList = Split(FeedDateData, ",")
                                                For DataCount = 0 To FrequencyList.Length - 1 Step 2
                                                    If FrequencyList(DataCount) = inSquitterData.GroundStationData(SquitterGroundStationDataCount).Frequency(FrequencyListCount) Then
                                                        ' The date is parsed with the same
                                                        ' APPDATEANDTIMEFORMATNOCOLON pattern that
                                                        ' CreateFinalFeedDates writes, using the invariant
                                                        ' culture, so the stored text reads back the same on
                                                        ' any machine culture.
                                                        FeedDateValue = DateTime.ParseExact(FrequencyList(DataCount + 1), APPDATEANDTIMEFORMATNOCOLON, System.Globalization.CultureInfo.InvariantCulture)
                                                        Exit For
                                                    End If
                                                Next
                                                '
                                                ' Update the datatable with the original received date for reporting timeouts and reporting the sort order when new and old data is merging
                                                '
                                                ActiveFrequencyRows(0)("SORTReceivedAt" & FrequencyListCount + 1) = FeedDateValue
                                                ActiveFrequencyRows(0)("ReceivedAt" & FrequencyListCount + 1) = Format(FeedDateValue, DateFormat)
                                            End If
                                            ErrorLineno = 20
                                        Else
                                            ErrorLineno = 21
                                            ' With no stored list, every reported frequency is
                                            ' stamped with the squitter time and logged as
                                            ' Activated.
                                            ActiveFrequencyRows(0)("SORTReceivedAt" & FrequencyListCount + 1) = inSquitterData.OriginatingDateTime
                                            ActiveFrequencyRows(0)("ReceivedAt" & FrequencyListCount + 1) = Format(inSquitterData.OriginatingDateTime, DateFormat)

                                            SyncLock SyncLocks.WriteToHFDLLogFilesDatalock
                                                WriteToHFDLActiveFrequenciesLogFile(inSquitterData.OriginatingGroundStationName & " Activated," &
                                                                                    inSquitterData.GroundStationData(SquitterGroundStationDataCount).GroundStationName & "," &
                                                                                    inSquitterData.GroundStationData(SquitterGroundStationDataCount).Frequency(FrequencyListCount) & "," &
                                                                                    Format(inSquitterData.OriginatingDateTime, APPDATEANDTIMEFORMATWITHSPACE)
                                                )
                                            End SyncLock

                                            ReDim Preserve ActiveFrequencyArray(0 To ActiveFrequencyArray.Length)

                                            ActiveFrequencyArray(ActiveFrequencyArray.Length - 1).GroundStationName = inSquitterData.GroundStationData(SquitterGroundStationDataCount).GroundStationName
                                            ActiveFrequencyArray(ActiveFrequencyArray.Length - 1).ActivatedAt = inSquitterData.OriginatingDateTime
                                            ActiveFrequencyArray(ActiveFrequencyArray.Length - 1).ActivatedBy = inSquitterData.OriginatingGroundStationName
                                            ActiveFrequencyArray(ActiveFrequencyArray.Length - 1).Frequency = inSquitterData.GroundStationData(SquitterGroundStationDataCount).Frequency(FrequencyListCount)
                                            ActiveFrequencyArray(ActiveFrequencyArray.Length - 1).DeActivatedAt = Nothing
                                            ActiveFrequencyArray(ActiveFrequencyArray.Length - 1).DeActivatedBy = ""
                                        End If
                                        ErrorLineno = 22
                                        ' TimeOut is cleared once per slot written. The assignment
                                        ' after the station's update clears it again for every row
                                        ' that was found.
                                        ActiveFrequencyRows(0)("TimeOut") = False
                                    Catch ex As Exception
                                        SyncLock SyncLocks.WriteToBadDataFileDatalock
                                            DumpHFDLActiveFrequencyData(inSquitterData, NameOf(HFDLActiveFrequencies.PopulateSquitterDataIntoGroundStationDataTable), "BADDATA")
                                            WriteToBadDataOutputFile(NameOf(HFDLActiveFrequencies.PopulateSquitterDataIntoGroundStationDataTable) & " Error 4 - " & Format(Now.ToUniversalTime(), APPDATEANDTIMEFORMATWITHSPACE) & vbNewLine &
                                            ex.Message, False
                                        )
                                        End SyncLock
                                        Exit Sub
                                    End Try
                                    ErrorLineno = 23
                                Next
                                '
                                ' Ground Station squitter data may have less than 4 frequencies so make sure the next few frequencies are nulled out.
                                '
                                For FrequencyListCount = inSquitterData.GroundStationData(SquitterGroundStationDataCount).Frequency.Length To MAXNUMBEROFFREQUENCIES - 1
                                    ' With MAXNUMBEROFFREQUENCIES slots and a list of two, slots 3
                                    ' up to MAXNUMBEROFFREQUENCIES are cleared. This keeps the
                                    ' filled slots contiguous from slot 1, which
                                    ' CreateFinalFeedFrequencies and CreateFinalFeedDates rely on
                                    ' because they stop at the first null slot.
                                    ActiveFrequencyRows(0)("Frequency" & FrequencyListCount + 1) = DBNull.Value
                                    ActiveFrequencyRows(0)("SORTReceivedAt" & FrequencyListCount + 1) = DBNull.Value
                                    ActiveFrequencyRows(0)("ReceivedAt" & FrequencyListCount + 1) = DBNull.Value
                                Next
                                ErrorLineno = 24
                            Else
                                ErrorLineno = 25
                                '
                                ' Process active frequencies contained in other groundstations squitters
                                '   if datatable record is not marked a squitter insert these frequencies.
                                '
                                Try
                                    ' A relayed report fills the slots only while the station's
                                    ' own squitter has not been seen. For a HomeSquitter row this
                                    ' branch changes nothing, and the stored lists are then
                                    ' rebuilt from the unchanged slots.
                                    If Not ActiveFrequencyRows(0)("HomeSquitter") Then
                                        ErrorLineno = 26
                                        For FrequencyListCount = 0 To inSquitterData.GroundStationData(SquitterGroundStationDataCount).Frequency.Length - 1
                                            Try
                                                '
                                                ' Found a record
                                                ' Update the frequecny data
                                                '
                                                ActiveFrequencyRows(0)("Frequency" & FrequencyListCount + 1) = CInt(inSquitterData.GroundStationData(SquitterGroundStationDataCount).Frequency(FrequencyListCount))
                                                If Len(FeedFrequencyData) > 0 Then
                                                    If InStr("," & FeedFrequencyData & ",", "," & inSquitterData.GroundStationData(SquitterGroundStationDataCount).Frequency(FrequencyListCount) & ",") = 0 Then
                                                        '
                                                        ' This frequency has not already been received from the same ground station
                                                        '
                                                        ActiveFrequencyRows(0)("SORTReceivedAt" & FrequencyListCount + 1) = inSquitterData.OriginatingDateTime
                                                        ActiveFrequencyRows(0)("ReceivedAt" & FrequencyListCount + 1) = Format(inSquitterData.OriginatingDateTime, DateFormat)
                                                        SyncLock SyncLocks.WriteToHFDLLogFilesDatalock
                                                            WriteToHFDLActiveFrequenciesLogFile(inSquitterData.OriginatingGroundStationName & " Activated," &
                                                                                                inSquitterData.GroundStationData(SquitterGroundStationDataCount).GroundStationName & "," &
                                                                                                inSquitterData.GroundStationData(SquitterGroundStationDataCount).Frequency(FrequencyListCount) & "," &
                                                                                                Format(inSquitterData.OriginatingDateTime, APPDATEANDTIMEFORMATWITHSPACE)
                                                            )
                                                        End SyncLock
                                                        ReDim Preserve ActiveFrequencyArray(0 To ActiveFrequencyArray.Length)

                                                        ActiveFrequencyArray(ActiveFrequencyArray.Length - 1).GroundStationName = inSquitterData.GroundStationData(SquitterGroundStationDataCount).GroundStationName
                                                        ActiveFrequencyArray(ActiveFrequencyArray.Length - 1).ActivatedAt = inSquitterData.OriginatingDateTime
                                                        ActiveFrequencyArray(ActiveFrequencyArray.Length - 1).ActivatedBy = inSquitterData.OriginatingGroundStationName
                                                        ActiveFrequencyArray(ActiveFrequencyArray.Length - 1).Frequency = inSquitterData.GroundStationData(SquitterGroundStationDataCount).Frequency(FrequencyListCount)
                                                        ActiveFrequencyArray(ActiveFrequencyArray.Length - 1).DeActivatedAt = Nothing
                                                        ActiveFrequencyArray(ActiveFrequencyArray.Length - 1).DeActivatedBy = ""
                                                        ' The jump goes past the date lookup to the label
                                                        ' just before Catch, so control leaves the Try
                                                        ' normally and the next frequency is handled.
                                                        GoTo SkipFrequency
                                                    End If
                                                    '
                                                    ' Get the original received at date for the list of frequencies
                                                    '
                                                    FrequencyList = Split(FeedDateData, ",")
                                                    ' This is the same frequency/date pair lookup as in
                                                    ' the home branch. It restores the first-received
                                                    ' date of a frequency that is still listed, whatever
                                                    ' slot it moves to.
                                                    For DataCount = 0 To FrequencyList.Length - 1 Step 2
                                                        If FrequencyList(DataCount) = inSquitterData.GroundStationData(SquitterGroundStationDataCount).Frequency(FrequencyListCount) Then
                                                            FeedDateValue = DateTime.ParseExact(FrequencyList(DataCount + 1), APPDATEANDTIMEFORMATNOCOLON, System.Globalization.CultureInfo.InvariantCulture)
                                                            Exit For
                                                        End If
                                                    Next
                                                    ActiveFrequencyRows(0)("SORTReceivedAt" & FrequencyListCount + 1) = FeedDateValue
                                                    ActiveFrequencyRows(0)("ReceivedAt" & FrequencyListCount + 1) = Format(FeedDateValue, DateFormat)
                                                Else
                                                    ' With no stored list, every relayed frequency is
                                                    ' new and is stamped and logged like a home
                                                    ' activation.
                                                    ActiveFrequencyRows(0)("SORTReceivedAt" & FrequencyListCount + 1) = inSquitterData.OriginatingDateTime
                                                    ActiveFrequencyRows(0)("ReceivedAt" & FrequencyListCount + 1) = Format(inSquitterData.OriginatingDateTime, DateFormat)
                                                    SyncLock SyncLocks.WriteToHFDLLogFilesDatalock
                                                        WriteToHFDLActiveFrequenciesLogFile(inSquitterData.OriginatingGroundStationName & " Activated," &
                                                                                            inSquitterData.GroundStationData(SquitterGroundStationDataCount).GroundStationName & "," &
                                                                                            inSquitterData.GroundStationData(SquitterGroundStationDataCount).Frequency(FrequencyListCount) & "," &
                                                                                            Format(inSquitterData.OriginatingDateTime, APPDATEANDTIMEFORMATWITHSPACE)
                                                        )
                                                    End SyncLock
                                                    ReDim Preserve ActiveFrequencyArray(0 To ActiveFrequencyArray.Length)

                                                    ActiveFrequencyArray(ActiveFrequencyArray.Length - 1).GroundStationName = inSquitterData.GroundStationData(SquitterGroundStationDataCount).GroundStationName
                                                    ActiveFrequencyArray(ActiveFrequencyArray.Length - 1).ActivatedAt = inSquitterData.OriginatingDateTime
                                                    ActiveFrequencyArray(ActiveFrequencyArray.Length - 1).ActivatedBy = inSquitterData.OriginatingGroundStationName
                                                    ActiveFrequencyArray(ActiveFrequencyArray.Length - 1).Frequency = inSquitterData.GroundStationData(SquitterGroundStationDataCount).Frequency(FrequencyListCount)
                                                    ActiveFrequencyArray(ActiveFrequencyArray.Length - 1).DeActivatedAt = Nothing
                                                    ActiveFrequencyArray(ActiveFrequencyArray.Length - 1).DeActivatedBy = ""
                                                End If
SkipFrequency:
                                            Catch ex As Exception
                                                SyncLock SyncLocks.WriteToBadDataFileDatalock
                                                    DumpHFDLActiveFrequencyData(inSquitterData, NameOf(HFDLActiveFrequencies.PopulateSquitterDataIntoGroundStationDataTable), "BADDATA")
                                                    WriteToBadDataOutputFile(NameOf(HFDLActiveFrequencies.PopulateSquitterDataIntoGroundStationDataTable) & " Error 5 - " & Format(Now.ToUniversalTime(), APPDATEANDTIMEFORMATWITHSPACE) & vbNewLine &
                                                                             ex.Message, False
                                                    )
                                                End SyncLock
                                                Exit Sub
                                            End Try
                                        Next
                                        ' These assignments run after all of the station's
                                        ' frequencies are written. HomeSquitter is set False
                                        ' explicitly, so the row stays open to later relayed
                                        ' reports until the station's own squitter arrives.
                                        ActiveFrequencyRows(0)("SORTReceivedSQAt") = inSquitterData.OriginatingDateTime
                                        ActiveFrequencyRows(0)("ReceivedSQAt") = Format(inSquitterData.OriginatingDateTime, DateFormat)
                                        ActiveFrequencyRows(0)("HomeSquitter") = False
                                        '
                                        ' Ground Station squitter data may have less than 4 frequencies so make sure the next few frequencies are nulled out.
                                        '
                                        For FrequencyListCount = inSquitterData.GroundStationData(SquitterGroundStationDataCount).Frequency.Length To MAXNUMBEROFFREQUENCIES - 1
                                            ActiveFrequencyRows(0)("Frequency" & FrequencyListCount + 1) = DBNull.Value
                                            ActiveFrequencyRows(0)("SORTReceivedAt" & FrequencyListCount + 1) = DBNull.Value
                                            ActiveFrequencyRows(0)("ReceivedAt" & FrequencyListCount + 1) = DBNull.Value
                                        Next
                                    End If
                                Catch ex As Exception
                                    SyncLock SyncLocks.WriteToBadDataFileDatalock
                                        DumpHFDLActiveFrequencyData(inSquitterData, NameOf(HFDLActiveFrequencies.PopulateSquitterDataIntoGroundStationDataTable), "BADDATA")
                                        WriteToBadDataOutputFile(NameOf(HFDLActiveFrequencies.PopulateSquitterDataIntoGroundStationDataTable) & " Error 6 - " & Format(Now.ToUniversalTime(), APPDATEANDTIMEFORMATWITHSPACE) & vbNewLine &
                                                                 ex.Message, False
                                    )
                                    End SyncLock
                                    Exit Sub
                                End Try
                                ErrorLineno = 27
                            End If
                            '
                            ' Update all lists of numbers from current squitter data
                            ' and latest dates it was received
                            '
                            ActiveFrequencyRows(0)("FeedFrequencyData") = CreateFinalFeedFrequencies(ActiveFrequencyRows(0))
                            ' Both stored lists are rebuilt from the slots as they now stand, so
                            ' the next squitter compares against the displayed data. This needs
                            ' Frequency1 to hold a value; each path into this step fills at least
                            ' one slot, because empty lists were skipped at the top of the loop.
                            ActiveFrequencyRows(0)("FeedDateData") = CreateFinalFeedDates(ActiveFrequencyRows(0))
                        End If
                        ErrorLineno = 28
                        ' TimeOut is cleared for every station row that was found, including rows
                        ' whose list was unchanged, since any mention in a squitter counts as a
                        ' sighting.
                        ActiveFrequencyRows(0)("TimeOut") = False
                    End If

                Catch ex As Exception
                    SyncLock SyncLocks.WriteToBadDataFileDatalock
                        DumpHFDLActiveFrequencyData(inSquitterData, NameOf(HFDLActiveFrequencies.PopulateSquitterDataIntoGroundStationDataTable), "BADDATA")
                        ' This is the only message that includes ErrorLineno, which locates the
                        ' failing step within the station's update.
                        WriteToBadDataOutputFile(NameOf(HFDLActiveFrequencies.PopulateSquitterDataIntoGroundStationDataTable) & " " & ErrorLineno & " Error 7 - " & Format(Now.ToUniversalTime(), APPDATEANDTIMEFORMATWITHSPACE) & vbNewLine &
                                                 ex.Message, False
                        )
                    End SyncLock
                    Exit Sub
                End Try
            Next

            ' All activations from this squitter are inserted in one call. This is reached only
            ' when no catch above ended the method.
            If ActiveFrequencyArray.Length > 0 Then
                SQLiteHFDLActiveFrequenciesRoutines.InsertActivatedData(ActiveFrequencyArray)
            End If

            '
            ' Set the row status to report
            '
            For Each GroundStationRow In DisplayDataTableByGroundStation.Rows
                ' Status is recomputed for every row in the table, not only for the stations in
                ' this squitter, so rows left untouched still get a status matching their flags.
                ' HomeSquitter takes precedence over Timeout.
                If GroundStationRow("HomeSquitter") Then
                    '
                    ' This ground station squitter - if no frequency then squitter else timeout
                    '
                    For GroundStationStatusArrayIndex = 0 To GroundStationStatusArray.Length - 1
                        ' SORTStatus stores the position of the status text in
                        ' GroundStationStatusArray, so sorting on that column follows the array
                        ' order rather than alphabetical order. If the text is not in the array,
                        ' the row's status is left as it was.
                        If GroundStationStatusArray(GroundStationStatusArrayIndex) = GROUNDSTATIONSTATUSSQUITTERTEXT Then
                            GroundStationRow("SORTStatus") = GroundStationStatusArrayIndex
                            GroundStationRow("Status") = GROUNDSTATIONSTATUSSQUITTERTEXT
                            Exit For
                        End If
                    Next
                Else
                    If GroundStationRow("Timeout") Then
                        For GroundStationStatusArrayIndex = 0 To GroundStationStatusArray.Length - 1
                            If GroundStationStatusArray(GroundStationStatusArrayIndex) = GROUNDSTATIONSTATUSTIMEOUTTEXT Then
                                GroundStationRow("SORTStatus") = GroundStationStatusArrayIndex
                                GroundStationRow("Status") = GROUNDSTATIONSTATUSTIMEOUTTEXT
                                Exit For
                            End If
                        Next
                    Else
                        For GroundStationStatusArrayIndex = 0 To GroundStationStatusArray.Length - 1
                            ' Rows that are neither home-squittered nor timed out get the array
                            ' entry that is the empty string.
                            If GroundStationStatusArray(GroundStationStatusArrayIndex) = "" Then
                                GroundStationRow("SORTStatus") = GroundStationStatusArrayIndex
                                GroundStationRow("Status") = ""
                                Exit For
                            End If
                        Next
                    End If
                End If
            Next
            '
            '
            ' Flush all changes back to the datatable
            '
            DisplayDataTableByGroundStation.AcceptChanges()

        Catch ex As Exception
            ' This outer catch covers the batch insert and the status pass; it also catches
            ' anything the per-station catches do not.
            SyncLock SyncLocks.WriteToBadDataFileDatalock
                DumpHFDLActiveFrequencyData(inSquitterData, NameOf(HFDLActiveFrequencies.PopulateSquitterDataIntoGroundStationDataTable), "BADDATA")
                WriteToBadDataOutputFile(NameOf(HFDLActiveFrequencies.PopulateSquitterDataIntoGroundStationDataTable) & " Error 8 - " & Format(Now.ToUniversalTime(), APPDATEANDTIMEFORMATWITHSPACE) & vbNewLine &
                                         ex.Message, False
                )
            End SyncLock
        End Try
    End Sub

    ''' <summary>
    ''' DisplayDataTableByFrequency holds one row per station and frequency, using only Frequency1,
    ''' ReceivedAt1 and SORTReceivedAt1, and can also hold a station row whose Frequency1 is null.
    ''' The squitter is flattened into station/frequency entries, and each entry adds a row or
    ''' refreshes an existing one. The method then removes null-frequency rows for the stations
    ''' heard, deactivates frequencies a station no longer lists, and deletes their rows before
    ''' setting statuses. The table must already hold rows; an empty table ends the method.
    ''' </summary>
    Public Sub PopulateSquitterDataIntoFrequencyDataTable(inSquitterData As HFDLActiveFrequencies.MainModule.HFDLActiveFrequencyDataStructure)
        Dim SQLiteHFDLActiveFrequenciesRoutines As SQLiteDBHFDLActiveFrequenciesClass
        Dim ActiveFrequencyRows() As DataRow
        Dim ActiveFrequencyRow As DataRow
        Dim ActiveFrequencyArray(-1) As HFDLActiveFrequencies.MainModule.ActiveFrequencyDataStructure
        ' The flattened squitter: one element per reported frequency, with no element for a
        ' station listed with no frequencies.
        Dim GroundStationFrequencyList(-1) As GroundStationFrequencyStructure
        Dim GroundStationFrequencyListString As String
        Dim DisplayGroundStationName As String
        Dim DateFormat As String
        Dim FeedFrequencyList() As String
        Dim GroundStationFrequencyName As String
        Dim SquitterFrequencyList As String
        Dim FrequencyFound As Boolean

        ' The database file name is set before any of the insert or deactivation calls below.
        SQLiteHFDLActiveFrequenciesRoutines = New SQLiteDBHFDLActiveFrequenciesClass()

        ReadHFDLActiveFrequenciesDataBackgroundWorker.ReportProgress(10)
        Application.DoEvents()

        SQLiteHFDLActiveFrequenciesRoutines.SetHFDLActiveDatabaseFilename(HFDLActiveFrequenciesDatabaseFilename)

        GroundStationFrequencyName = ""

        ' The precedence is the same as in the by-ground-station merge. Without any of the three
        ' settings the method returns before touching the table or the database.
        If My.Settings.DataGridDisplayDateAndTime Then
            DateFormat = APPDATEANDTIMEFORMATWITHSPACE
        ElseIf My.Settings.DataGridDisplayDayAndTime Then
            DateFormat = "dd\/HH:mm"
        ElseIf My.Settings.DataGridDisplayTime Then
            DateFormat = TIMEFORMATHOURSMINS
        Else
            SyncLock SyncLocks.WriteToBadDataFileDatalock
                WriteToBadDataOutputFile(NameOf(PopulateSquitterDataIntoFrequencyDataTable) & " Error 1 - No date format", False)
            End SyncLock
            Exit Sub
        End If
        Try
            '
            ' Turn the squitter frequency data array into a simple array
            ' of Groundstation and Frequencies
            '
            For GroundStationCount = 0 To inSquitterData.GroundStationData.Length - 1
                ' Example: a station with three frequencies and one with two give five elements,
                ' each carrying the squitter's originator and time. The array grows one element at
                ' a time with ReDim Preserve.
                For frequencyCount = 0 To inSquitterData.GroundStationData(GroundStationCount).Frequency.Length - 1
                    ReDim Preserve GroundStationFrequencyList(0 To GroundStationFrequencyList.Length)
                    GroundStationFrequencyList(GroundStationFrequencyList.Length - 1).OriginatingGroundStationName = inSquitterData.OriginatingGroundStationName
                    GroundStationFrequencyList(GroundStationFrequencyList.Length - 1).OriginatingDateTime = inSquitterData.OriginatingDateTime
                    GroundStationFrequencyList(GroundStationFrequencyList.Length - 1).GroundStationName = inSquitterData.GroundStationData(GroundStationCount).GroundStationName
                    GroundStationFrequencyList(GroundStationFrequencyList.Length - 1).GroundStationId = 0
                    GroundStationFrequencyList(GroundStationFrequencyList.Length - 1).Frequency = inSquitterData.GroundStationData(GroundStationCount).Frequency(frequencyCount)
                Next
            Next
            GroundStationFrequencyListString = ""
            For GroundStationFrequencyCount = 0 To GroundStationFrequencyList.Length - 1
                With GroundStationFrequencyList(GroundStationFrequencyCount)
                    GroundStationFrequencyListString = GroundStationFrequencyListString &
                                                       .OriginatingGroundStationName & " " &
                                                       .OriginatingDateTime & " " &
                                                       .GroundStationName & " " &
                                                       .Frequency &
                                                       vbNewLine
                End With
            Next

            ' Select with no filter returns every current row as a snapshot. Rows added while the
            ' entries are processed are not in this array, so lookups for later entries see only
            ' rows that existed before this squitter.
            ActiveFrequencyRows = DisplayDataTableByFrequency.Select

            ' An empty table cannot supply HFDLGndStnId or DisplayGroundStationName for new rows,
            ' so the squitter is dropped after logging.
            If ActiveFrequencyRows.Length = 0 Then
                '
                ' Error no groundstation in datatable
                '
                SyncLock SyncLocks.WriteToBadDataFileDatalock
                    WriteToBadDataOutputFile(NameOf(PopulateSquitterDataIntoFrequencyDataTable) & " Error 2 - No data in datatable", False)
                End SyncLock
                Exit Sub
            End If

            Try
                '
                ' Process _all_ groundstation frequencies received in the current Squitter.
                ' They could be from the originating groundstation (Home Squitter) or more likely from other groundstations
                '
                For GroundStationFrequencyCount = 0 To GroundStationFrequencyList.Length - 1
                    With GroundStationFrequencyList(GroundStationFrequencyCount)
                        '
                        ' process next groundstation frequency
                        '
                        Try
                            ' Both values are reset for each entry. Otherwise a station with no
                            ' rows would inherit another station's display name and frequency
                            ' list.
                            GroundStationFrequencyName = ""
                            DisplayGroundStationName = ""
                            '
                            ' Work out the already received groundstation frequencies from the data table
                            '
                            For ActiveFrequencyRowCount = 0 To ActiveFrequencyRows.Length - 1
                                ' GroundStationFrequencyName collects the station's existing
                                ' Frequency1 values, each followed by a comma, for example
                                ' "5451,6529,". DisplayGroundStationName is taken from the last
                                ' matching row.
                                If ActiveFrequencyRows(ActiveFrequencyRowCount)("GroundStationName") = GroundStationFrequencyList(GroundStationFrequencyCount).GroundStationName Then
                                    DisplayGroundStationName = ActiveFrequencyRows(ActiveFrequencyRowCount)("DisplayGroundStationName")
                                    GroundStationFrequencyName = GroundStationFrequencyName + (ActiveFrequencyRows(ActiveFrequencyRowCount)("Frequency1") & ",")
                                End If
                            Next
                            '
                            '
                            SquitterFrequencyList = ""
                            For groundstationdatacount = 0 To inSquitterData.GroundStationData.Length - 1
                                If inSquitterData.GroundStationData(groundstationdatacount).GroundStationName = GroundStationFrequencyList(GroundStationFrequencyCount).GroundStationName Then
                                    For GroundStationFrequencyListCount = 0 To inSquitterData.GroundStationData(groundstationdatacount).Frequency.Length - 1
                                        SquitterFrequencyList = SquitterFrequencyList & inSquitterData.GroundStationData(groundstationdatacount).Frequency(GroundStationFrequencyListCount) & ","
                                    Next
                                End If
                            Next
                            ' Entries about the originating station itself mark rows as
                            ' HomeSquitter. Entries about other stations never set that flag.
                            If GroundStationFrequencyList(GroundStationFrequencyCount).GroundStationName = GroundStationFrequencyList(GroundStationFrequencyCount).OriginatingGroundStationName Then
                                '
                                ' Address current Squitter Data from originating Groundstation
                                '
                                If InStr("," & GroundStationFrequencyName, "," & GroundStationFrequencyList(GroundStationFrequencyCount).Frequency & ",") = 0 Then
                                    '
                                    ' The squitters groundstation frequency is not already in the data table !!!
                                    '
                                    ' Need to add the groundstation frequency to the datatable
                                    ' with a squitter status !!!
                                    ' or update the existing groundstation frequency data table
                                    '
                                    Try
                                        ' The new row copies HFDLGndStnId from the first existing
                                        ' row for the station and the display name found above. If
                                        ' the station has no row in the snapshot, both are left at
                                        ' their defaults, with the display name as an empty
                                        ' string.
                                        ActiveFrequencyRow = DisplayDataTableByFrequency.NewRow()
                                        ActiveFrequencyRow("DisplayGroundStationName") = DisplayGroundStationName
                                        ActiveFrequencyRow("GroundStationName") = GroundStationFrequencyList(GroundStationFrequencyCount).GroundStationName
                                        ActiveFrequencyRow("Frequency1") = CInt(GroundStationFrequencyList(GroundStationFrequencyCount).Frequency)
                                        ActiveFrequencyRow("ReceivedAt1") = Format(GroundStationFrequencyList(GroundStationFrequencyCount).OriginatingDateTime, DateFormat)
                                        ActiveFrequencyRow("SORTReceivedAt1") = GroundStationFrequencyList(GroundStationFrequencyCount).OriginatingDateTime
                                        For ActiveFrequencyRowCount = 0 To ActiveFrequencyRows.Length - 1
                                            If ActiveFrequencyRows(ActiveFrequencyRowCount)("GroundStationName") = GroundStationFrequencyList(GroundStationFrequencyCount).GroundStationName Then
                                                ActiveFrequencyRow("HFDLGndStnId") = ActiveFrequencyRows(ActiveFrequencyRowCount)("HFDLGndStnId")
                                                Exit For
                                            End If
                                        Next
                                        ' Because the new row is HomeSquitter, relayed entries for
                                        ' this station are ignored from now on, and only the
                                        ' station's own squitter can deactivate this row.
                                        ActiveFrequencyRow("HomeSquitter") = True
                                        ActiveFrequencyRow("TimeOut") = False
                                        ActiveFrequencyRow("ReceivedSQAt") = Format(GroundStationFrequencyList(GroundStationFrequencyCount).OriginatingDateTime, DateFormat)
                                        ActiveFrequencyRow("SORTReceivedSQAt") = GroundStationFrequencyList(GroundStationFrequencyCount).OriginatingDateTime
                                        DisplayDataTableByFrequency.Rows.Add(ActiveFrequencyRow)
                                        '
                                        ' Increment the number of new groundstation frequencies added to an array
                                        ' Used to report below to the HFDL active frequnecies debug log file
                                        '
                                        SyncLock SyncLocks.WriteToHFDLLogFilesDatalock
                                            WriteToHFDLActiveFrequenciesLogFile(GroundStationFrequencyList(GroundStationFrequencyCount).OriginatingGroundStationName & " Activated," &
                                                                                GroundStationFrequencyList(GroundStationFrequencyCount).GroundStationName & "," &
                                                                                GroundStationFrequencyList(GroundStationFrequencyCount).Frequency & "," &
                                                                                Format(GroundStationFrequencyList(GroundStationFrequencyCount).OriginatingDateTime, APPDATEANDTIMEFORMATWITHSPACE)
                                            )
                                        End SyncLock

                                        ReDim Preserve ActiveFrequencyArray(0 To ActiveFrequencyArray.Length)

                                        ActiveFrequencyArray(ActiveFrequencyArray.Length - 1).GroundStationName = GroundStationFrequencyList(GroundStationFrequencyCount).GroundStationName
                                        ActiveFrequencyArray(ActiveFrequencyArray.Length - 1).ActivatedAt = GroundStationFrequencyList(GroundStationFrequencyCount).OriginatingDateTime
                                        ActiveFrequencyArray(ActiveFrequencyArray.Length - 1).ActivatedBy = GroundStationFrequencyList(GroundStationFrequencyCount).OriginatingGroundStationName
                                        ActiveFrequencyArray(ActiveFrequencyArray.Length - 1).Frequency = GroundStationFrequencyList(GroundStationFrequencyCount).Frequency
                                        ActiveFrequencyArray(ActiveFrequencyArray.Length - 1).DeActivatedAt = Nothing
                                        ActiveFrequencyArray(ActiveFrequencyArray.Length - 1).DeActivatedBy = ""
                                    Catch ex As Exception
                                        SyncLock SyncLocks.WriteToBadDataFileDatalock
                                            DumpHFDLActiveFrequencyData(inSquitterData, NameOf(HFDLActiveFrequencies.PopulateSquitterDataIntoFrequencyDataTable), "BADDATA")
                                            WriteToBadDataOutputFile(NameOf(HFDLActiveFrequencies.PopulateSquitterDataIntoFrequencyDataTable) & " Error 4 - " & Format(Now.ToUniversalTime(), APPDATEANDTIMEFORMATWITHSPACE) & vbNewLine &
                                                                     ex.Message, False
                            )
                                        End SyncLock
                                        Exit Sub
                                    End Try
                                Else
                                    '
                                    ' The squitters groundstation frequency was already in the data table
                                    '
                                    Try
                                        ' Only the row whose Frequency1 equals the reported
                                        ' frequency is refreshed and marked HomeSquitter. The
                                        ' station's other rows are handled by the deactivation
                                        ' pass further down.
                                        For ActiveFrequencyRowCount = 0 To ActiveFrequencyRows.Length - 1
                                            If ActiveFrequencyRows(ActiveFrequencyRowCount)("GroundStationName") = GroundStationFrequencyList(GroundStationFrequencyCount).GroundStationName Then
                                                If Not ActiveFrequencyRows(ActiveFrequencyRowCount)("Frequency1") Is DBNull.Value Then
                                                    If ActiveFrequencyRows(ActiveFrequencyRowCount)("Frequency1") = CInt(GroundStationFrequencyList(GroundStationFrequencyCount).Frequency) Then
                                                        ActiveFrequencyRows(ActiveFrequencyRowCount)("HomeSquitter") = True
                                                        ActiveFrequencyRows(ActiveFrequencyRowCount)("TimeOut") = False
                                                        ActiveFrequencyRows(ActiveFrequencyRowCount)("ReceivedSQAt") = Format(GroundStationFrequencyList(GroundStationFrequencyCount).OriginatingDateTime, DateFormat)
                                                        ActiveFrequencyRows(ActiveFrequencyRowCount)("SORTReceivedSQAt") = GroundStationFrequencyList(GroundStationFrequencyCount).OriginatingDateTime
                                                        Exit For
                                                    End If
                                                End If
                                            End If
                                        Next
                                    Catch ex As Exception
                                        SyncLock SyncLocks.WriteToBadDataFileDatalock
                                            DumpHFDLActiveFrequencyData(inSquitterData, NameOf(HFDLActiveFrequencies.PopulateSquitterDataIntoFrequencyDataTable), "BADDATA")
                                            WriteToBadDataOutputFile(NameOf(HFDLActiveFrequencies.PopulateSquitterDataIntoFrequencyDataTable) & " Error 4A - " & Format(Now.ToUniversalTime(), APPDATEANDTIMEFORMATWITHSPACE) & vbNewLine &
                                                                     ex.Message, False
                            )
                                        End SyncLock
                                        Exit Sub
                                    End Try
                                End If
                            Else
                                '
                                ' Address current Squitter Data from non originating Groundstation
                                '   if groundstation is not set as a homesquitter
                                '       insert/update data table row with frequency
                                '   data table row with groundstation with homesquitter not set.
                                '
                                FrequencyFound = False
                                ' If any row of the station is HomeSquitter, the whole entry is
                                ' ignored. A relayed report cannot add or refresh frequencies for
                                ' a station whose own squitter has been seen.
                                DisplayGroundStationName = ""
                                For ActiveFrequencyRowCount = 0 To ActiveFrequencyRows.Length - 1
                                    If ActiveFrequencyRows(ActiveFrequencyRowCount)("GroundStationName") = GroundStationFrequencyList(GroundStationFrequencyCount).GroundStationName Then
                                        DisplayGroundStationName = ActiveFrequencyRows(ActiveFrequencyRowCount)("DisplayGroundStationName")
                                        If ActiveFrequencyRows(ActiveFrequencyRowCount)("HomeSquitter") Then
                                            FrequencyFound = True
                                            Exit For
                                        End If
                                    End If
                                Next
                                If Not FrequencyFound Then
                                    ' Prefixing a comma and matching on ",freq," makes this a
                                    ' whole-entry test. ",545," is not found in ",5451,6529,",
                                    ' while ",6529," is.
                                    If InStr("," & GroundStationFrequencyName, "," & GroundStationFrequencyList(GroundStationFrequencyCount).Frequency & ",") = 0 Then
                                        '
                                        ' The squitters groundstation frequency is not already in the data table !!!
                                        '
                                        ' Need to add the groundstation frequency to the datatable
                                        ' with a squitter status !!!
                                        ' or update the existing groundstation frequency data table
                                        '
                                        Try
                                            ActiveFrequencyRow = DisplayDataTableByFrequency.NewRow()
                                            ActiveFrequencyRow("DisplayGroundStationName") = DisplayGroundStationName
                                            ActiveFrequencyRow("GroundStationName") = GroundStationFrequencyList(GroundStationFrequencyCount).GroundStationName
                                            ActiveFrequencyRow("Frequency1") = CInt(GroundStationFrequencyList(GroundStationFrequencyCount).Frequency)
                                            ActiveFrequencyRow("ReceivedAt1") = Format(GroundStationFrequencyList(GroundStationFrequencyCount).OriginatingDateTime, DateFormat)
                                            ActiveFrequencyRow("SORTReceivedAt1") = GroundStationFrequencyList(GroundStationFrequencyCount).OriginatingDateTime
                                            For ActiveFrequencyRowCount = 0 To ActiveFrequencyRows.Length - 1
                                                If ActiveFrequencyRows(ActiveFrequencyRowCount)("GroundStationName") = GroundStationFrequencyList(GroundStationFrequencyCount).GroundStationName Then
                                                    ActiveFrequencyRow("HFDLGndStnId") = ActiveFrequencyRows(ActiveFrequencyRowCount)("HFDLGndStnId")
                                                    Exit For
                                                End If
                                            Next
                                            ' Rows added from a relayed report start with
                                            ' HomeSquitter False, so the station's own squitter
                                            ' can still take them over.
                                            ActiveFrequencyRow("HomeSquitter") = False
                                            ActiveFrequencyRow("TimeOut") = False
                                            ActiveFrequencyRow("ReceivedSQAt") = Format(GroundStationFrequencyList(GroundStationFrequencyCount).OriginatingDateTime, DateFormat)
                                            ActiveFrequencyRow("SORTReceivedSQAt") = GroundStationFrequencyList(GroundStationFrequencyCount).OriginatingDateTime
                                            DisplayDataTableByFrequency.Rows.Add(ActiveFrequencyRow)
                                            '
                                            ' Increment the number of new groundstation frequencies added to an array
                                            ' Used to report below to the HFDL active frequnecies debug log file
                                            '
                                            SyncLock SyncLocks.WriteToHFDLLogFilesDatalock
                                                WriteToHFDLActiveFrequenciesLogFile(GroundStationFrequencyList(GroundStationFrequencyCount).OriginatingGroundStationName & " Activated," &
                                                                                    GroundStationFrequencyList(GroundStationFrequencyCount).GroundStationName & "," &
                                                                                    GroundStationFrequencyList(GroundStationFrequencyCount).Frequency & "," &
                                                                                    Format(GroundStationFrequencyList(GroundStationFrequencyCount).OriginatingDateTime, APPDATEANDTIMEFORMATWITHSPACE)
                                                )
                                            End SyncLock

                                            ReDim Preserve ActiveFrequencyArray(0 To ActiveFrequencyArray.Length)

                                            ActiveFrequencyArray(ActiveFrequencyArray.Length - 1).GroundStationName = GroundStationFrequencyList(GroundStationFrequencyCount).GroundStationName
                                            ActiveFrequencyArray(ActiveFrequencyArray.Length - 1).ActivatedAt = GroundStationFrequencyList(GroundStationFrequencyCount).OriginatingDateTime
                                            ActiveFrequencyArray(ActiveFrequencyArray.Length - 1).ActivatedBy = GroundStationFrequencyList(GroundStationFrequencyCount).OriginatingGroundStationName
                                            ActiveFrequencyArray(ActiveFrequencyArray.Length - 1).Frequency = GroundStationFrequencyList(GroundStationFrequencyCount).Frequency
                                            ActiveFrequencyArray(ActiveFrequencyArray.Length - 1).DeActivatedAt = Nothing
                                            ActiveFrequencyArray(ActiveFrequencyArray.Length - 1).DeActivatedBy = ""
                                        Catch ex As Exception
                                            SyncLock SyncLocks.WriteToBadDataFileDatalock
                                                DumpHFDLActiveFrequencyData(inSquitterData, NameOf(HFDLActiveFrequencies.PopulateSquitterDataIntoFrequencyDataTable), "BADDATA")
                                                WriteToBadDataOutputFile(NameOf(HFDLActiveFrequencies.PopulateSquitterDataIntoFrequencyDataTable) & " Error 5 - " & Format(Now.ToUniversalTime(), APPDATEANDTIMEFORMATWITHSPACE) & vbNewLine &
                                                                         ex.Message, False
                            )
                                            End SyncLock
                                            Exit Sub
                                        End Try
                                    Else
                                        '
                                        ' The squitters groundstation frequency was already in the data table
                                        '
                                        Try
                                            ' A relayed sighting clears TimeOut and refreshes the
                                            ' squitter time of the matching row, but leaves
                                            ' HomeSquitter as it is.
                                            For ActiveFrequencyRowCount = 0 To ActiveFrequencyRows.Length - 1
                                                If ActiveFrequencyRows(ActiveFrequencyRowCount)("GroundStationName") = GroundStationFrequencyList(GroundStationFrequencyCount).GroundStationName Then
                                                    If Not ActiveFrequencyRows(ActiveFrequencyRowCount)("Frequency1") Is DBNull.Value Then
                                                        If ActiveFrequencyRows(ActiveFrequencyRowCount)("Frequency1") = CInt(GroundStationFrequencyList(GroundStationFrequencyCount).Frequency) Then
                                                            ActiveFrequencyRows(ActiveFrequencyRowCount)("TimeOut") = False
                                                            ActiveFrequencyRows(ActiveFrequencyRowCount)("ReceivedSQAt") = Format(GroundStationFrequencyList(GroundStationFrequencyCount).OriginatingDateTime, DateFormat)
                                                            ActiveFrequencyRows(ActiveFrequencyRowCount)("SORTReceivedSQAt") = GroundStationFrequencyList(GroundStationFrequencyCount).OriginatingDateTime
                                                            Exit For
                                                        End If
                                                    End If
                                                End If
                                            Next
                                        Catch ex As Exception
                                            SyncLock SyncLocks.WriteToBadDataFileDatalock
                                                DumpHFDLActiveFrequencyData(inSquitterData, NameOf(HFDLActiveFrequencies.PopulateSquitterDataIntoFrequencyDataTable), "BADDATA")
                                                WriteToBadDataOutputFile(NameOf(HFDLActiveFrequencies.PopulateSquitterDataIntoFrequencyDataTable) & " Error 5A - " & Format(Now.ToUniversalTime(), APPDATEANDTIMEFORMATWITHSPACE) & vbNewLine &
                                                                         ex.Message, False
                            )
                                            End SyncLock
                                            Exit Sub
                                        End Try
                                    End If
                                End If
                            End If
                        Catch ex As Exception
                            ' This catch and the inner ones end the method, so the batch insert,
                            ' the null-row cleanup, the deactivations and the status pass are
                            ' skipped. Rows already added stay in the table.
                            SyncLock SyncLocks.WriteToBadDataFileDatalock
                                DumpHFDLActiveFrequencyData(inSquitterData, NameOf(HFDLActiveFrequencies.PopulateSquitterDataIntoFrequencyDataTable), "BADDATA")
                                WriteToBadDataOutputFile(NameOf(HFDLActiveFrequencies.PopulateSquitterDataIntoFrequencyDataTable) & " Error 8 - " & Format(Now.ToUniversalTime(), APPDATEANDTIMEFORMATWITHSPACE) & vbNewLine &
                                                         ex.Message, False
                            )
                            End SyncLock
                            Exit Sub
                        End Try
                    End With
                Next

            Catch ex As Exception
                SyncLock SyncLocks.WriteToBadDataFileDatalock
                    DumpHFDLActiveFrequencyData(inSquitterData, NameOf(HFDLActiveFrequencies.PopulateSquitterDataIntoFrequencyDataTable), "BADDATA")
                    WriteToBadDataOutputFile(NameOf(HFDLActiveFrequencies.PopulateSquitterDataIntoFrequencyDataTable) & " Error 9 - " & Format(Now.ToUniversalTime(), APPDATEANDTIMEFORMATWITHSPACE) & vbNewLine &
                                             ex.Message, False
                )
                End SyncLock
                Exit Sub
            End Try

        Catch ex As Exception
            SyncLock SyncLocks.WriteToBadDataFileDatalock
                DumpHFDLActiveFrequencyData(inSquitterData, NameOf(HFDLActiveFrequencies.PopulateSquitterDataIntoFrequencyDataTable), "BADDATA")
                WriteToBadDataOutputFile(NameOf(HFDLActiveFrequencies.PopulateSquitterDataIntoFrequencyDataTable) & " Error 10 - " & Format(Now.ToUniversalTime(), APPDATEANDTIMEFORMATWITHSPACE) & vbNewLine &
                                         ex.Message, False
                )
            End SyncLock
            Exit Sub
        End Try

        ' New activations are written in one call, before any rows are removed below.
        If ActiveFrequencyArray.Length > 0 Then
            SQLiteHFDLActiveFrequenciesRoutines.InsertActivatedData(ActiveFrequencyArray)
        End If

        Try
            ' Remove all frequencies that are no longer extant.
            ' Get list of frequencies from current squitters that are NULL
            ' Get all groundstations in current squitter in the groundstation row in datatable that contains no frequencies
            '
            ' For each of these groundstations the squitter has less than 4 frequencies but
            ' the data table includes more than the number of frequencies in the squitter for that groundstation
            '
            '
            ' Remove row
            '
            '
            ' Step 1 - 
            ' Collect all ground stations that have no frequeincies in the groundstation row in the datatable
            '
            For GroundStationFrequencyCount = 0 To GroundStationFrequencyList.Length - 1
                ' A station that reported at least one frequency no longer needs a row without a
                ' frequency. Exactly one such row is deleted, and two or more are left alone.
                ' Stations listed with no frequencies have no entries, so their rows stay.
                ActiveFrequencyRows = DisplayDataTableByFrequency.Select("GroundStationName = '" & GroundStationFrequencyList(GroundStationFrequencyCount).GroundStationName & "' And Frequency1 Is Null")
                '
                ' There can only be 1 row in the datatable with a null frequency
                '
                If ActiveFrequencyRows.Length = 1 Then
                    '
                    ' The row is found in the datatable
                    '
                    ActiveFrequencyRows(0).Delete()
                    ' Delete only marks the row; AcceptChanges removes it at once, so a later
                    ' Select for the same station no longer returns it.
                    DisplayDataTableByFrequency.AcceptChanges()
                End If
            Next
        Catch ex As Exception
            SyncLock SyncLocks.WriteToBadDataFileDatalock
                DumpHFDLActiveFrequencyData(inSquitterData, NameOf(HFDLActiveFrequencies.PopulateSquitterDataIntoFrequencyDataTable), "BADDATA")
                WriteToBadDataOutputFile(NameOf(HFDLActiveFrequencies.PopulateSquitterDataIntoFrequencyDataTable) & " Error 11 - " & Format(Now.ToUniversalTime(), APPDATEANDTIMEFORMATWITHSPACE) & vbNewLine &
                                         ex.Message, False
                )
            End SyncLock
            Exit Sub
        End Try

        Try
            '
            ' Deactivate all frequencies in the datatable that no longer appear in the current squitter for their groundstation
            '
            GroundStationFrequencyListString = ""
            ' The pass runs once per entry, so a station with three frequencies is checked three
            ' times. GroundStationFrequencyListString is reset here and, from now on, lists the
            ' frequencies already deactivated, which stops them being logged again.
            For GroundStationFrequencyCount = 0 To GroundStationFrequencyList.Length - 1
                With GroundStationFrequencyList(GroundStationFrequencyCount)
                    SquitterFrequencyList = ""
                    For groundstationdatacount = 0 To inSquitterData.GroundStationData.Length - 1
                        If inSquitterData.GroundStationData(groundstationdatacount).GroundStationName = .GroundStationName Then
                            '
                            ' If we do a home squitter then we pick up the original list of frequencies from the squitter
                            '
                            For GroundStationFrequencyListCount = 0 To inSquitterData.GroundStationData(groundstationdatacount).Frequency.Length - 1
                                SquitterFrequencyList = SquitterFrequencyList & inSquitterData.GroundStationData(groundstationdatacount).Frequency(GroundStationFrequencyListCount) & ","
                            Next
                        End If
                    Next
                    ' Rows added earlier in this call are included, since the Select is made
                    ' against the current table rather than the earlier snapshot.
                    ActiveFrequencyRows = DisplayDataTableByFrequency.Select("GroundStationName = '" & .GroundStationName & "'")
                    If ActiveFrequencyRows.Length > 0 Then
                        For ActiveFrequencyRowCount = 0 To ActiveFrequencyRows.Length - 1
                            If Not ActiveFrequencyRows(ActiveFrequencyRowCount)("Frequency1") Is DBNull.Value Then
                                ' A row is a candidate when its frequency is not in the station's
                                ' current list; for example ",8942," is not found in
                                ' ",5451,6529,". Rows with a null Frequency1 are skipped.
                                If InStr("," & SquitterFrequencyList, "," & ActiveFrequencyRows(ActiveFrequencyRowCount)("Frequency1") & ",") = 0 Then
                                    ' The station's own squitter may deactivate any of its rows,
                                    ' HomeSquitter or not.
                                    If .GroundStationName = .OriginatingGroundStationName Then
                                        ' The list holds frequencies only, not station names, so a
                                        ' frequency already deactivated for one station in this
                                        ' squitter is not logged or dated again for another.
                                        If InStr("," & GroundStationFrequencyListString, "," & ActiveFrequencyRows(ActiveFrequencyRowCount)("Frequency1") & ",") = 0 Then
                                            GroundStationFrequencyListString = GroundStationFrequencyListString & ActiveFrequencyRows(ActiveFrequencyRowCount)("Frequency1") & ","
                                            SyncLock SyncLocks.WriteToHFDLLogFilesDatalock
                                                WriteToHFDLActiveFrequenciesLogFile(.OriginatingGroundStationName & " DeActivated," & .GroundStationName & "," &
                                                                                    ActiveFrequencyRows(ActiveFrequencyRowCount)("Frequency1") & "," &
                                                                                    Format(inSquitterData.OriginatingDateTime, APPDATEANDTIMEFORMATWITHSPACE)
                                            )
                                            End SyncLock
                                            ' The frequency is passed straight from the Frequency1
                                            ' column. The deactivation is credited to the
                                            ' squitter's originator at the squitter's time.
                                            SQLiteHFDLActiveFrequenciesRoutines.UpdateDeActivatedDate(ActiveFrequencyRows(ActiveFrequencyRowCount)("Frequency1"), .OriginatingDateTime, .OriginatingGroundStationName)
                                            SyncLock SyncLocks.WriteToDebugDataFileDatalock
                                                WriteToDebugOutputFile("DeActivatedFrequency : " & .GroundStationName & " " & GroundStationFrequencyListString & " at " & Format(.OriginatingDateTime, APPDATEANDTIMEFORMATWITHSPACE), False)
                                            End SyncLock
                                        End If
                                    ElseIf Not ActiveFrequencyRows(ActiveFrequencyRowCount)("HomeSquitter") Then
                                        ' A relayed report may deactivate only rows that the
                                        ' station's own squitter has not confirmed.
                                        If InStr("," & GroundStationFrequencyListString, "," & ActiveFrequencyRows(ActiveFrequencyRowCount)("Frequency1") & ",") = 0 Then
                                            GroundStationFrequencyListString = GroundStationFrequencyListString & ActiveFrequencyRows(ActiveFrequencyRowCount)("Frequency1") & ","
                                            SyncLock SyncLocks.WriteToHFDLLogFilesDatalock
                                                WriteToHFDLActiveFrequenciesLogFile(.OriginatingGroundStationName & " DeActivated," & .GroundStationName & "," &
                                                                                    ActiveFrequencyRows(ActiveFrequencyRowCount)("Frequency1") & "," &
                                                                                    Format(inSquitterData.OriginatingDateTime, APPDATEANDTIMEFORMATWITHSPACE)
                                            )
                                            End SyncLock
                                            SQLiteHFDLActiveFrequenciesRoutines.UpdateDeActivatedDate(ActiveFrequencyRows(ActiveFrequencyRowCount)("Frequency1"), .OriginatingDateTime, .OriginatingGroundStationName)
                                            SyncLock SyncLocks.WriteToDebugDataFileDatalock
                                                WriteToDebugOutputFile("DeActivatedFrequency : " & .GroundStationName & " " & GroundStationFrequencyListString & " at " & Format(.OriginatingDateTime, APPDATEANDTIMEFORMATWITHSPACE), False)
                                            End SyncLock
                                        End If
                                    End If
                                End If
                            End If
                        Next
                    End If
                End With
            Next

        Catch ex As Exception
            SyncLock SyncLocks.WriteToBadDataFileDatalock
                DumpHFDLActiveFrequencyData(inSquitterData, NameOf(HFDLActiveFrequencies.PopulateSquitterDataIntoFrequencyDataTable), "BADDATA")
                WriteToBadDataOutputFile(NameOf(HFDLActiveFrequencies.PopulateSquitterDataIntoFrequencyDataTable) & " Error 12 - " & Format(Now.ToUniversalTime(), APPDATEANDTIMEFORMATWITHSPACE) & vbNewLine &
                                         ex.Message, False
                )
            End SyncLock
            Exit Sub
        End Try

        Try
            ' The trailing comma is removed before splitting so that Split gives no empty last
            ' item; for example "8942,10081," becomes "8942,10081", which splits into two items.
            If Len(GroundStationFrequencyListString) > 0 Then
                GroundStationFrequencyListString = Left(GroundStationFrequencyListString, Len(GroundStationFrequencyListString) - 1)
                FeedFrequencyList = Split(GroundStationFrequencyListString, ",")
                For FeedFrequencyCount = 0 To FeedFrequencyList.Length - 1
                    For rowcount = 0 To DisplayDataTableByFrequency.Rows.Count()
                        If Not DisplayDataTableByFrequency.Rows(rowcount)("Frequency1") Is DBNull.Value Then
                            ' Rows are matched on Frequency1 alone, so the first row in table
                            ' order holding that frequency is deleted. AcceptChanges follows each
                            ' delete, and Exit For stops the scan so that the shifted row indexes
                            ' are not reused.
                            If DisplayDataTableByFrequency.Rows(rowcount)("Frequency1") = CInt(FeedFrequencyList(FeedFrequencyCount)) Then
                                DisplayDataTableByFrequency.Rows(rowcount).Delete()
                                DisplayDataTableByFrequency.AcceptChanges()
                                Exit For
                            End If
                        End If
                    Next
                Next
            End If

        Catch ex As Exception
            SyncLock SyncLocks.WriteToBadDataFileDatalock
                DumpHFDLActiveFrequencyData(inSquitterData, NameOf(HFDLActiveFrequencies.PopulateSquitterDataIntoFrequencyDataTable), "BADDATA")
                WriteToBadDataOutputFile(NameOf(HFDLActiveFrequencies.PopulateSquitterDataIntoFrequencyDataTable) & " Error 13 - " & Format(Now.ToUniversalTime(), APPDATEANDTIMEFORMATWITHSPACE) & vbNewLine &
                                         ex.Message, False
                )
            End SyncLock
            Exit Sub
        End Try

        '
        ' Set the row status to report
        '
        For Each FrequencyRow In DisplayDataTableByFrequency.Rows
            ' The same status rules as the by-ground-station table apply here, per frequency row.
            ' This pass and the final AcceptChanges run outside any Try.
            If FrequencyRow("HomeSquitter") Then
                '
                ' This ground station squitter - if no frequency then squitter else timeout
                '
                For GroundStationStatusArrayIndex = 0 To GroundStationStatusArray.Length - 1
                    If GroundStationStatusArray(GroundStationStatusArrayIndex) = GROUNDSTATIONSTATUSSQUITTERTEXT Then
                        FrequencyRow("SORTStatus") = GroundStationStatusArrayIndex
                        FrequencyRow("Status") = GROUNDSTATIONSTATUSSQUITTERTEXT
                        Exit For
                    End If
                Next
            Else
                If FrequencyRow("Timeout") Then
                    For GroundStationStatusArrayIndex = 0 To GroundStationStatusArray.Length - 1
                        If GroundStationStatusArray(GroundStationStatusArrayIndex) = GROUNDSTATIONSTATUSTIMEOUTTEXT Then
                            FrequencyRow("SORTStatus") = GroundStationStatusArrayIndex
                            FrequencyRow("Status") = GROUNDSTATIONSTATUSTIMEOUTTEXT
                            Exit For
                        End If
                    Next
                Else
                    For GroundStationStatusArrayIndex = 0 To GroundStationStatusArray.Length - 1
                        If GroundStationStatusArray(GroundStationStatusArrayIndex) = "" Then
                            FrequencyRow("SORTStatus") = GroundStationStatusArrayIndex
                            FrequencyRow("Status") = ""
                            Exit For
                        End If
                    Next
                End If
            End If
        Next
        '
        '
        ' Flush all changes back to the datatable
        '
        DisplayDataTableByFrequency.AcceptChanges()
    End Sub

    ''' <summary>
    ''' Joins the reported frequency strings with commas and removes the trailing one; for example
    ''' {"5451","6529"} gives "5451,6529". An empty array would make Left get -1 and throw, which
    ''' the caller prevents by skipping stations with no frequencies.
    ''' </summary>
    Private Function CreateFeedFrequencies(inFrequencies As String()) As String
        Dim FeedFrequencies As String

        FeedFrequencies = ""

        For CheckCount = 0 To inFrequencies.Length - 1
            FeedFrequencies = FeedFrequencies & inFrequencies(CheckCount) & ","
        Next
        Return (Left(FeedFrequencies, Len(FeedFrequencies) - 1))
    End Function

    ''' <summary>
    ''' Rebuilds the frequency list from the row's slots in order and stops at the first null slot;
    ''' slots 1 and 2 set with slot 3 null give "f1,f2". If Frequency1 is null, the string is empty
    ''' and Left gets -1 and throws.
    ''' </summary>
    Private Function CreateFinalFeedFrequencies(ActiveFrequencyRow As DataRow) As String
        Dim FeedFrequencies As String

        FeedFrequencies = ""

        For CheckCount = 0 To MAXNUMBEROFFREQUENCIES - 1
            If ActiveFrequencyRow("Frequency" & CheckCount + 1) Is DBNull.Value Then
                Exit For
            End If
            FeedFrequencies = FeedFrequencies + (ActiveFrequencyRow("Frequency" & CheckCount + 1) & ",")
        Next
        Return (Left(FeedFrequencies, Len(FeedFrequencies) - 1))
    End Function

    ''' <summary>
    ''' Pairs each reported frequency with the squitter time formatted with
    ''' APPDATEANDTIMEFORMATNOCOLON, giving "frequency,date,frequency,date". For two frequencies
    ''' this is four comma-separated items with the same date twice. An empty array would make Left
    ''' throw.
    ''' </summary>
    Private Function CreateFeedDates(inFrequencies As String(), inOriginatingDate As DateTime) As String
        Dim FeedDates As String

        FeedDates = ""

        For CheckCount = 0 To inFrequencies.Length - 1
            FeedDates = FeedDates & inFrequencies(CheckCount) & "," & Format(inOriginatingDate, APPDATEANDTIMEFORMATNOCOLON) & ","
        Next
        Return (Left(FeedDates, Len(FeedDates) - 1))
    End Function

    ''' <summary>
    ''' Writes the pairs that the merge later reads back with ParseExact: each filled slot's
    ''' frequency followed by its SORTReceivedAt, both in the same APPDATEANDTIMEFORMATNOCOLON
    ''' format. It stops at the first null slot, so FeedDateData always lines up with
    ''' FeedFrequencyData from CreateFinalFeedFrequencies.
    ''' </summary>
    Private Function CreateFinalFeedDates(ActiveFrequencyRow As DataRow) As String
        Dim FeedDates As String

        FeedDates = ""

        For CheckCount = 0 To MAXNUMBEROFFREQUENCIES - 1
            If ActiveFrequencyRow("Frequency" & CheckCount + 1) Is DBNull.Value Then
                Exit For
            End If
            FeedDates = FeedDates + (ActiveFrequencyRow("Frequency" & CheckCount + 1) & "," & Format(ActiveFrequencyRow("SORTReceivedAt" & CheckCount + 1), APPDATEANDTIMEFORMATNOCOLON) & ",")
        Next
        Return (Left(FeedDates, Len(FeedDates) - 1))
    End Function

End Module
