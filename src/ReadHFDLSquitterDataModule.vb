Imports System.Data.SQLite
Imports System.Threading
Imports System.Net.Sockets
Imports System.Net
Imports System.Globalization
Imports System.Text

''' <summary>
''' Reads squitter datagrams from the three sources, checks each ground station and its
''' frequencies against SystemTable and GroundStationArray, logs rejected data, and passes
''' accepted stations to PopulateSquitterData.
''' </summary>
Module ReadHFDLSquitterDataModule
    Private Const AVALHEADERTEXT As String = "AVALHEADER"
    Private Const AVALMUFHEADERTEXT As String = "AVALMUFHEADER"
    Private Const DUMPHFDLSQUITTERMESSAGETEXT As String = "Squitter: "
    Private Const DUMPHFDLSQUITTERGROUNDSTATIONSTATUSTEXT As String = "Ground station status:"
    Private Const DUMPHFDLSQUITTERGROUNDSTATIONID As String = "ID: "
    Private Const DUMPHFDLSQUITTERFREQUENCIESINUSETEXT As String = "Frequencies in use: "
    Private Const DUMPHFDLSYSTEMTABLEVERSIONTEXT As String = "System table version: "
    ''' <summary>
    ''' The dumphfdl header line must contain both texts; that is how the line carrying the
    ''' squitter time is found.
    ''' </summary>
    Private Const DUMPHFDLFIRSTLINETEXT1 As String = " kHz] ["
    Private Const DUMPHFDLFIRSTLINETEXT2 As String = " Hz] ["

    Private Const PCHFDLACTIVEFREQUENCIESTEXT As String = "Active freqs (Hz)"
    Private Const PCHFDLKHZTEXT As String = " KHz"
    Private Const PCHFDLGROUNDSTATIONTEXT As String = "GND "
    Private Const PCHFDLUTCTEXT As String = " UTC "
    Private Const PCHFDLDBTEXT As String = " DB = "
    Private Const PCHFDLSYSTEMTABLEVERSIONTEXT As String = "DB = "

    Private Const MULTIPSKMODEHFDLTEXT As String = "HFDL"
    Private Const MULTIPSKUTCTEXT As String = "UTC"
    Private Const MULTIPSKKHZTEXT As String = " kHz"
    Private Const MULTIPSKDATEFORMATUK As String = "dd/MM/yy"
    Private Const MULTIPSKDATEFORMATUS As String = "MM/dd/yy"
    ''' <summary>
    ''' Removed from every MultiPSK frequency before the length check.
    ''' </summary>
    Private Const DECIMALZERO As String = ".0"
    Private Const DECIMALZEROKHZ As String = ".0 kHz"

    Private ReadOnly ValidSourceName() As String = {DUMPHFDLTEXT, PCHFDLTEXT, MULTIPSKTEXT}

    Private ErrorDisplay As New ErrorDisplayClass
    ''' <summary>
    ''' The station that sent the message: cleared for each message and set from its first
    ''' station as soon as the Extract routines have its name, so that the notification text
    ''' names the sender even while the first station is still being parsed.
    ''' </summary>
    Private SquitterGroundStationName As String = ""

    Private HFDLFeedType As HFDLSourceEnum = HFDLSourceEnum.HFDLSOURCENOTHING

    ''' <summary>
    ''' Holds the MultiPSK header fields in the order ExtractAVALMUFHeader reads them,
    ''' ChrW(US)-separated positions 0 to 9.
    ''' </summary>
    Public Structure AVALHeaderStructure
        Public AVALText As String
        Public ApplicationNameAndVersion As String
        Public DateAndTime As Date
        Public MACAddress As String
        Public NameId As String
        Public DisplayFeedNo As String
        Public Mode As String
        Public Frequency As String
        ''' <summary>
        ''' After ExtractAVALMUFHeader runs, this holds a format with a four-digit year, for
        ''' example "MM/dd/yyyy".
        ''' </summary>
        Public DateFormat As String
        ''' <summary>
        ''' An index into MultiPSKLanguages and LANGUAGEMULTIPSKSYSTEMTABLEVERSIONTEXT. It stays
        ''' 0 when the header's language is not listed.
        ''' </summary>
        Public LanguageIndex As Integer
    End Structure


    ''' <summary>
    ''' Polls the UDP port until MainModule.ReadHFDLActiveFrequenciesDataBackgroundWorker
    ''' reports a pending cancellation. Any exception not handled by a processor ends the loop
    ''' and is reported through ErrorDisplay.
    ''' </summary>
    Public Sub MonitorHFDLActiveFrequenciesData()
        Dim InBytes() As Byte = {}
        Dim InString As String = ""
        Dim CurrentPort As UdpClient = Nothing

        Try

            ErrorDisplay.SetApplicationNameAndVersion(APPLICATIONNAMEANDVERSION)

            ' The port in CurrentEndPoint does not filter senders. Receive overwrites the
            ' endpoint with the sender of each datagram.
            CurrentPort = New UdpClient(My.Settings.InputPortNumber) 'The port number is going to be different for PC-HFDL, MultiPSK and Dumphfdl
            Dim CurrentEndPoint As New IPEndPoint(IPAddress.Any, My.Settings.InputPortNumber)

            While Not MainModule.ReadHFDLActiveFrequenciesDataBackgroundWorker.CancellationPending

                ' Available > 0 means a datagram is already queued, so Receive returns without
                ' blocking. This keeps the cancellation test above reachable even when no data
                ' arrives.
                While CurrentPort.Available > 0     'process all data available

                    InBytes = CurrentPort.Receive(CurrentEndPoint)
                    ' ASCII decoding turns any byte above 127 into "?", so marker and station
                    ' tests only work on 7-bit text.
                    InString = Encoding.ASCII.GetString(InBytes)

                    ' The source is decided by marker text in this order. A datagram that
                    ' matches more than one test goes to the first matching branch.
                    If InStr(InString, DUMPHFDLSQUITTERMESSAGETEXT) > 0 And InStr(InString, DUMPHFDLSQUITTERFREQUENCIESINUSETEXT) > 0 Then 'dumphfdl
                        ' Each processor runs under DatatableDataLock because
                        ' PopulateSquitterData and the module-level fields are shared with
                        ' other threads.
                        SyncLock MainModule.SyncLocks.DatatableDataLock
                            ProcessDumphfdlMessage(InString)
                        End SyncLock
                    ElseIf InStr(UCase(InString), AVALHEADERTEXT) > 0 And InStr(InString, PCHFDLACTIVEFREQUENCIESTEXT) > 0 And InStr(InString, PCHFDLGROUNDSTATIONTEXT) > 0 Then 'PC-HFDL
                        SyncLock MainModule.SyncLocks.DatatableDataLock
                            ProcessPCHFDLMessage(InString)
                        End SyncLock
                    ElseIf InStr(UCase(InString), AVALMUFHEADERTEXT) > 0 And InStr(InString, MULTIPSKUTCTEXT) > 0 And InStr(InString, MULTIPSKSQUITTERMESSAGETEXT) > 0 Then 'MultiPSK
                        SyncLock MainModule.SyncLocks.DatatableDataLock
                            ProcessMultiPSKMessage(InString)
                        End SyncLock
                    ElseIf MainModule.TestSomething2 Then 'PC-HFDL
                        SyncLock MainModule.SyncLocks.WriteToDebugDataFileDatalock
                            MainModule.WriteToDebugOutputFile("PC-HFDL NOT Squitter message" & vbCrLf & InString, False)
                        End SyncLock
                        'NOTHING DONE
                    End If

                End While
                'if we get here then we have processed all the UDP data in the input buffer

                'sleep allows other threads to have a turn at processing
                Sleep(1)
            End While

            ' Reached only when cancellation ends the outer loop.
            CurrentPort.Close()

        Catch ex As Exception
            ' The input port is released before the error is shown.
            If CurrentPort IsNot Nothing Then CurrentPort.Close()
            Dim ErrorValues As String = ""
            ' UBound is -1 if the failure happens before any datagram has been received.
            ErrorValues = "UBound(inBytes)|" & UBound(InBytes)
            ErrorDisplay.SetErrorMessage(ex.Message)
            ErrorDisplay.SetErrorValues(ErrorValues)
            ErrorDisplay.SetOriginatingCode("MonitorHFDLActiveFrequenciesData")
            ErrorDisplay.ProcessErrorMessage(True, "", True)
        End Try

    End Sub


    ''' <summary>
    ''' dumphfdl
    ''' can have any frequency and any value
    ''' the string "Frequencies in use: " preceeds the frequencies
    ''' all frequencies are valid
    ''' there may be additional dumphfdl data after the frequencies
    ''' </summary>
    Private Sub ProcessDumphfdlMessage(inMessage As String)
        ' Works in three passes over the lines: the table version, then the header time, then
        ' the ground stations. Any rejection of the first station, or any caught exception,
        ' drops the whole message.
        Dim SquitterMessageTime As Date
        Dim SplitArray() As String = {}
        Dim StartPosition As Integer = 0
        Dim inMessageWithCRLF As String = ""
        Dim SystemTableMessage As String = ""
        Dim GroundStationFrequencies() As String = {}
        Dim GroundStationName As String = ""
        Dim AddRecord As HFDLActiveFrequencyDataStructure
        Dim DatetimeCurrent As Date = Date.MinValue
        Dim ReceivedString As String = ""
        Dim SquitterDataPopulateDatatableElapsedTime As New TimeSpan(0)
        Dim ProcessMessageElapsedTime As New TimeSpan(0)
        Dim FoundTime As Boolean
        Dim inSystemTableVersion As String

        Try

            ' Local time, used only to measure how long processing takes.
            DatetimeCurrent = Now  'get as close to the receive time of the message as possible so that we can use the time to calculate timer delays

            ' Reset on every message so that a version read from an earlier datagram never
            ' carries over into the checks and notifications for this one.
            FeedSystemTableVersion = 0
            SquitterGroundStationName = ""
            AddRecord = New HFDLActiveFrequencyDataStructure
            ' An empty array has UBound -1, so the first ReDim Preserve below creates element
            ' 0.
            ReDim AddRecord.GroundStationData(-1)

            If DebugDumpHFDL Then
                SyncLock MainModule.SyncLocks.WriteToDebugDataFileDatalock
                    MainModule.WriteToDebugOutputFile("dumphfdl - Incoming message" & vbCrLf & inMessage, False)
                End SyncLock
            End If

            ' The original text with its line breaks is kept for the bad-data log and the
            ' notification text.
            inMessageWithCRLF = inMessage
            ' CRLF must go before lone CR and LF. Replacing CR or LF first would turn every
            ' CRLF into two separators and leave an empty element between them.
            inMessage = Replace(inMessage, vbCrLf, ChrW(US))
            inMessage = Replace(inMessage, vbCr, ChrW(US))
            inMessage = Replace(inMessage, vbLf, ChrW(US))

            ' Each element is one line. Blank lines become empty elements.
            SplitArray = Split(inMessage, ChrW(US))

            ' Only the first line containing "System table version: " is read. Every branch
            ' ends with Exit For.
            For i = 0 To UBound(SplitArray)
                If InStr(SplitArray(i), DUMPHFDLSYSTEMTABLEVERSIONTEXT) > 0 Then
                    StartPosition = InStr(SplitArray(i), DUMPHFDLSYSTEMTABLEVERSIONTEXT)
                    ' For example, "  System table version: 167" has the marker at 3 with
                    ' length 22, so Mid from 25 gives "167".
                    inSystemTableVersion = Trim(Mid(SplitArray(i), StartPosition + Len(DUMPHFDLSYSTEMTABLEVERSIONTEXT)))
                    If IsNumeric(inSystemTableVersion) Then
                        FeedSystemTableVersion = CInt(inSystemTableVersion)
                        If FeedSystemTableVersion = SystemTableVersionNumber Then
                            'all is well
                            Exit For
                        Else
                            'feed version is not the same as user version
                            For k = 0 To UBound(SplitArray)
                                SystemTableMessage = SystemTableMessage & SplitArray(k) & vbCrLf
                            Next
                            ' A mismatch is logged whatever the LogBadDataDumpHFDL setting is,
                            ' and processing continues with the loaded SystemTable.
                            SyncLock MainModule.SyncLocks.WriteToBadDataFileDatalock
                                MainModule.WriteToBadDataOutputFile(DUMPHFDLTEXT & " Incoming squitter feed System Table version " & FeedSystemTableVersion & " is not the same as your defined System Table version " & SystemTableVersionNumber & vbCrLf & vbCrLf & SystemTableMessage, False)
                            End SyncLock
                            SystemTableMessage = ""
                            Exit For
                        End If
                    Else
                        SyncLock MainModule.SyncLocks.WriteToBadDataFileDatalock
                            MainModule.WriteToBadDataOutputFile(DUMPHFDLTEXT & " Incoming squitter feed System Table version " & FeedSystemTableVersion & " is not numeric" & vbCrLf & vbCrLf & SystemTableMessage, False)
                        End SyncLock
                        SystemTableMessage = ""
                        Exit For
                    End If
                End If
            Next

            ' The header line is the first line containing both " kHz] [" and " Hz] [".
            ' Character 1 is skipped, and characters 2 to 20 must hold "yyyy-MM-dd HH:mm:ss".
            For p = 0 To UBound(SplitArray)
                Try
                    If InStr(SplitArray(p), DUMPHFDLFIRSTLINETEXT1) > 0 And InStr(SplitArray(p), DUMPHFDLFIRSTLINETEXT2) > 0 Then
                        ' Exit For below ends the search at the first header line even when
                        ' its year is not numeric. SquitterMessageTime then keeps its default
                        ' Date value.
                        If IsNumeric(Mid(SplitArray(p), 2, 4)) Then
                            Try
                                'the first line of the dumphfdl message contains the Date and Time of the Squitter message and is in UTC (Z)
                                FoundTime = DateTime.TryParseExact(Mid(SplitArray(p), 2, 19), "yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture, DateTimeStyles.None, SquitterMessageTime) 'get the squitter date and time from the first line
                                If FoundTime Then
                                    If DebugDumpHFDL Then
                                        SyncLock MainModule.SyncLocks.WriteToDebugDataFileDatalock
                                            MainModule.WriteToDebugOutputFile("dumphfdl - Incoming date = " & Format(SquitterMessageTime, APPDATEANDTIMEFORMATWITHSPACE), False)
                                        End SyncLock
                                    End If
                                Else
                                    If LogBadDataDumpHFDL Then
                                        SyncLock MainModule.SyncLocks.WriteToBadDataFileDatalock
                                            MainModule.WriteToBadDataOutputFile("dumphfdl Error 2 - Bad date and time in " & inMessage, False)
                                        End SyncLock
                                    End If
                                    ' A header line whose time cannot be parsed drops the
                                    ' whole message.
                                    Exit Sub
                                End If
                            Catch ex As Exception
                                If LogBadDataDumpHFDL Then
                                    SyncLock MainModule.SyncLocks.WriteToBadDataFileDatalock
                                        MainModule.WriteToBadDataOutputFile("dumphfdl Error 3 - Bad date and time in " & inMessage, False)
                                    End SyncLock
                                End If
                                Exit Sub
                            End Try
                        End If
                        Exit For
                    End If
                Catch ex As Exception
                    If LogBadDataDumpHFDL Then
                        SyncLock MainModule.SyncLocks.WriteToBadDataFileDatalock
                            MainModule.WriteToBadDataOutputFile("dumphfdl Error 4 - " & SplitArray(p) & " " & ex.Message & CRLF & inMessage, False)
                        End SyncLock
                    End If
                    Exit Sub
                End Try
            Next
        Catch ex As Exception
            If LogBadDataDumpHFDL Then
                SyncLock MainModule.SyncLocks.WriteToBadDataFileDatalock
                    MainModule.WriteToBadDataOutputFile("dumphfdl Error 5 -  " & ex.Message & CRLF & inMessage, False)
                End SyncLock
            End If
            Exit Sub
        End Try

        Try
            ' Only the first "Squitter: " line is used, and after it only the first "Ground
            ' station status:" line. Both loops exit after one pass.
            For q = 0 To UBound(SplitArray) 'each index in splitarray identifies a single line within the dumphfdl message. this line identifies the groundstation name
                'Squitter: average for last 15 minutes: 3.92%, last 60 minutes: 1.37%, since start: 27.04%
                If InStr(SplitArray(q), DUMPHFDLSQUITTERMESSAGETEXT) > 0 Then 'if 'Squitter: ' is found then we should also have "Ground station status: " 
                    'Ground station status: DEHO, SSID: O
                    ' ID: DEHO
                    ' freqs active [clean by survyes: 7 minutes ago]: 2929.0, 6532.0, 8977.0, 11384.0, 17934.0 kHz
                    ' latest squitter at index 4267: 4 minutes, 48 seconds ago; max interval over 20 minutes
                    ' avg interval: NaN min; max interval: 0 min; min interval: 4294967295 min
                    ' Last 5 squitters received at:
                    ' [0] 0 min ago: 5694, [1] 0 min ago: 5691, , [2] 4 min ago: 4267, [3] 9 min ago: 2531, [4] 19 min ago: 829

                    For r = q To UBound(SplitArray)
                        Try
                            If InStr(SplitArray(r), DUMPHFDLSQUITTERGROUNDSTATIONSTATUSTEXT) > 0 Then
                                'ground station name and frequencies are on following lines
                                If InStr(SplitArray(r + 1), DUMPHFDLSQUITTERGROUNDSTATIONID) > 0 Then
                                    ReDim GroundStationFrequencies(-1)
                                    'the next line after the system table status line identifies the name of the ground station and lists the frequencies in "dumphfdl" configured order
                                    'or nothing if the groundstation is not active
                                    'Ground station status: DEHO, SSID: O
                                    '   ID: DEHO
                                    '   freqs active [clean by survyes: 7 minutes ago]: 2929.0, 6532.0, 8977.0, 11384.0, 17934.0 kHz
                                    ExtractDumpHFDLGroundStationNameAndFrequencies(r + 1, SplitArray, inMessageWithCRLF, GroundStationName, GroundStationFrequencies)           'get the name of the groundstation which is used to collect each update from the system table
                                    If Len(GroundStationName) = 0 Then
                                        'error already logged
                                        Exit Sub
                                    End If
                                    ' For the first station, a rejected frequency list
                                    ' (Nothing) drops the message. For later stations, handled
                                    ' further down, only that station is left out.
                                    If GroundStationFrequencies Is Nothing Then
                                        Exit Sub
                                    End If

                                    ' The first station becomes the originating station of the
                                    ' record and of the log lines written below.
                                    AddRecord.OriginatingGroundStationName = GroundStationName
                                    SquitterGroundStationName = GroundStationName
                                    AddRecord.OriginatingDateTime = SquitterMessageTime                'save the time of this message. used for squitter statistics

                                    'save GroundStation name and frequencies
                                    ReDim Preserve AddRecord.GroundStationData(UBound(AddRecord.GroundStationData) + 1)
                                    AddRecord.GroundStationData(UBound(AddRecord.GroundStationData)).GroundStationName = GroundStationName
                                    AddRecord.GroundStationData(UBound(AddRecord.GroundStationData)).Frequency = GroundStationFrequencies
                                End If

                                'ID must be the first line in the loop
                                '   ID: DEHO
                                '   freqs active [clean by survyes: 7 minutes ago]: 2929.0, 6532.0, 8977.0, 11384.0, 17934.0 kHz
                                '   ID: DETX
                                '   freqs active [clean by survyes: 4 minutes ago]: 5493.0, 8825.0, 11336.0, 13355.0, 15025.0 kHz

                                StartPosition = r + 2
                                ' Every "ID: " line after the first station is treated as
                                ' another station. The last element is never examined, because
                                ' the test is < UBound.
                                While StartPosition < UBound(SplitArray)
                                    If InStr(SplitArray(StartPosition), DUMPHFDLSQUITTERGROUNDSTATIONID) > 0 Then
                                        ReDim GroundStationFrequencies(-1)
                                        'the ID line identifies the name of the ground station and the frequencies follow in "dumphfdl" configured order
                                        'or nothing if the groundstation is not active
                                        ExtractDumpHFDLGroundStationNameAndFrequencies(StartPosition, SplitArray, inMessageWithCRLF, GroundStationName, GroundStationFrequencies)
                                        If Len(GroundStationName) = 0 Then
                                            'error already logged
                                            Exit Sub
                                        End If

                                        ' A rejected later station is simply not added. An
                                        ' empty name, tested just above, still ends the whole
                                        ' message and discards the stations already collected.
                                        If GroundStationFrequencies IsNot Nothing Then
                                            'save GroundStation name and frequencies
                                            ReDim Preserve AddRecord.GroundStationData(UBound(AddRecord.GroundStationData) + 1)
                                            AddRecord.GroundStationData(UBound(AddRecord.GroundStationData)).GroundStationName = GroundStationName
                                            AddRecord.GroundStationData(UBound(AddRecord.GroundStationData)).Frequency = GroundStationFrequencies
                                        End If
                                    End If
                                    StartPosition += 1
                                End While
                                Exit For
                            End If
                        Catch ex As Exception
                            If LogBadDataDumpHFDL Then
                                SyncLock MainModule.SyncLocks.WriteToBadDataFileDatalock
                                    MainModule.WriteToBadDataOutputFile("dumphfdl Error 6 - " & SplitArray(r) & " " & ex.Message & CRLF & inMessage, False)
                                End SyncLock
                            End If
                            Exit Sub
                        End Try
                    Next
                    Exit For
                End If
            Next

            If DebugDumpHFDL Then
                SyncLock MainModule.SyncLocks.WriteToDebugDataFileDatalock
                    MainModule.DumpHFDLActiveFrequencyData(AddRecord, "dumphfdl Extracted data", "DEBUG")
                End SyncLock
            End If
        Catch ex As Exception
            If LogBadDataDumpHFDL Then
                SyncLock MainModule.SyncLocks.WriteToBadDataFileDatalock
                    MainModule.WriteToBadDataOutputFile("dumphfdl Error 7 - " & ex.Message & CRLF & inMessage, False)
                End SyncLock
            End If
            Exit Sub
        End Try

        ReceivedString = ""
        SystemTableMessage = ""

        'add all this data to the HFDLMessages logfile
        For r = 0 To UBound(AddRecord.GroundStationData)
            ' One log line per frequency: the originating station, the squitter time as
            ' yyyyMMdd HH:mm:ss, the station and the frequency, joined by COMMA.
            ReceivedString = AddRecord.OriginatingGroundStationName & COMMA & Format(AddRecord.OriginatingDateTime, APPDATEANDTIMEFORMATWITHSPACE)
            For s = 0 To UBound(AddRecord.GroundStationData(r).Frequency)

                If String.IsNullOrEmpty(AddRecord.GroundStationData(r).Frequency(s)) Then
                    If LogBadDataDumpHFDL Then
                        SyncLock MainModule.SyncLocks.WriteToBadDataFileDatalock
                            MainModule.WriteToBadDataOutputFile("dumphfdl Missing frequency in" & vbCrLf & inMessage, False)
                        End SyncLock
                        Exit Sub
                    End If
                End If
                SystemTableMessage = SystemTableMessage & ReceivedString & COMMA & AddRecord.GroundStationData(r).GroundStationName & COMMA & AddRecord.GroundStationData(r).Frequency(s) & vbCrLf
            Next
        Next
        ' A message that gave no frequency at all has nothing to log or store.
        If Len(SystemTableMessage) = 0 Then Exit Sub
        ' Removes the two characters of the final vbCrLf, so the log file receives no trailing
        ' line break.
        SystemTableMessage = Left(SystemTableMessage, Len(SystemTableMessage) - 2)

        SyncLock MainModule.SyncLocks.WriteToHFDLLogFilesDatalock
            MainModule.WriteToHFDLReceivedFrequenciesLogFile(SystemTableMessage)
        End SyncLock
        ' The time left in SquitterDataPopulateDatatableElapsedTime by this call is subtracted
        ' below, to give the parsing time on its own.
        PopulateSquitterData(DUMPHFDLTEXT, AddRecord, SquitterDataPopulateDatatableElapsedTime)

        'track how many messages are received
        dumphfdlCounter += 1

        ProcessMessageElapsedTime = Now - DatetimeCurrent

        If DebugOtherEventsProcessTime Then
            SyncLock MainModule.SyncLocks.WriteToDebugDataFileDatalock
                ReceivedString = "ProcessDumphfdlMessage elapsed process time"
                ' "#####0.00" padded to 10 columns aligns the figures. For example, 12.5 ms is
                ' written as "     12.50".
                MainModule.WriteToDebugOutputFile(ReceivedString.PadRight(DEBUGPADDINGLENGTH) & ProcessMessageElapsedTime.TotalMilliseconds.ToString(DEBUGTIMEFORMAT).PadLeft(10) & "ms from " & Format(DatetimeCurrent.ToUniversalTime, FULLDATETIMESTAMP) & " to " & Format(Now.ToUniversalTime, FULLDATETIMESTAMP) & " UTC", False)

                ' Total time minus the datatable time is the time spent parsing and logging.
                ProcessMessageElapsedTime = ProcessMessageElapsedTime - SquitterDataPopulateDatatableElapsedTime
                ReceivedString = "ProcessDumphfdlMessage process time"
                MainModule.WriteToDebugOutputFile(ReceivedString.PadRight(DEBUGPADDINGLENGTH) & ProcessMessageElapsedTime.TotalMilliseconds.ToString(DEBUGTIMEFORMAT).PadLeft(10) & "ms from " & Format(DatetimeCurrent.ToUniversalTime, FULLDATETIMESTAMP) & " to " & Format(Now.ToUniversalTime, FULLDATETIMESTAMP) & " UTC", False)
            End SyncLock
        End If
    End Sub

    ''' <summary>
    ''' inIndex must point at an "ID: " line, and the frequency list is expected two lines below
    ''' it. Returns outGroundStationName "" when the name is missing or unknown, and
    ''' outFrequencies Nothing when any frequency is rejected.
    ''' </summary>
    Private Sub ExtractDumpHFDLGroundStationNameAndFrequencies(inIndex As Integer, inArray() As String, inMessageWithCRLF As String, ByRef outGroundStationName As String, ByRef outFrequencies() As String)
        Dim StartPosition As Integer = 0
        Dim GroundStationText As String = ""
        Dim FoundInvalidFrequency As Boolean = False
        Dim DeBugSystemTableMessage As String = ""

        ' Starting with an empty array means any return that never reaches a frequency list
        ' hands the caller an empty array, not Nothing, so the caller records the station with
        ' no frequencies. Nothing is set only when a frequency is rejected.
        ReDim outFrequencies(-1)
        Try
            Dim NewFreqs() As String
            ' The whole message is rebuilt on every call, only to be included in log entries.
            For k = 0 To inArray.Length - 1
                DeBugSystemTableMessage = DeBugSystemTableMessage & inArray(k) & vbCrLf
            Next

            ' If the line at inIndex has no "ID: ", nothing is set. outGroundStationName keeps
            ' the value it had on entry, and outFrequencies is empty.
            If InStr(inArray(inIndex), DUMPHFDLSQUITTERGROUNDSTATIONID) > 0 Then 'if the string "ID: " is found in the input line then assume that we must extract the ground station name and add it to the ground station array
                Try
                    'first get the ground station name from the line
                    'Ground station status: DEHO, SSID: O
                    '   ID: DEHO
                    '   freqs active [clean by survyes: 7 minutes ago]: 2929.0, 6532.0, 8977.0, 11384.0, 17934.0 kHz
                    StartPosition = InStr(inArray(inIndex), DUMPHFDLSQUITTERGROUNDSTATIONID)
                    ' For example, "   ID: DEHO" finds the marker at 4, and Mid from position
                    ' 8 gives "DEHO".
                    GroundStationText = Mid(inArray(inIndex), StartPosition + Len(DUMPHFDLSQUITTERGROUNDSTATIONID))    'ground station name is after the "ID: " text
                    If Len(GroundStationText) > 0 Then
                        ' Anything after the first ", " is cut off, so only the station text
                        ' remains.
                        If InStr(GroundStationText, ", ") > 0 Then
                            StartPosition = InStr(GroundStationText, ", ")
                            GroundStationText = Left(GroundStationText, StartPosition - 1)    'ground station is followed by the delimiter
                        End If
                        ' Returns the spelling held in GroundStationArray, or "" when the
                        ' station is unknown; the caller treats "" as a reason to drop the
                        ' message.
                        outGroundStationName = ValidateAndConvertGroundStationName(GroundStationText, inArray, "dumpHFDL")
                        If Len(SquitterGroundStationName) = 0 Then SquitterGroundStationName = outGroundStationName
                        If Len(outGroundStationName) = 0 Then
                            Exit Sub
                        End If
                    Else
                        If LogBadDataDumpHFDL Then
                            SyncLock MainModule.SyncLocks.WriteToBadDataFileDatalock
                                MainModule.WriteToBadDataOutputFile("ExtractDumpHFDLGroundStationNameAndFrequencies - No Ground Station in " & inArray(inIndex) & vbCrLf & vbCrLf & DeBugSystemTableMessage, False)
                            End SyncLock
                        End If
                        outGroundStationName = ""
                        Exit Sub
                    End If
                Catch ex As Exception
                    If LogBadDataDumpHFDL Then
                        SyncLock MainModule.SyncLocks.WriteToBadDataFileDatalock
                            MainModule.WriteToBadDataOutputFile("ExtractDumpHFDLGroundStationNameAndFrequencies - Error 1 - " & ex.Message & vbCrLf & vbCrLf & DeBugSystemTableMessage, False)
                        End SyncLock
                    End If
                    Exit Sub
                End Try

                'the ground station name is followed by a line containing the active frequencies
                If InStr(inArray(inIndex + 2), DUMPHFDLSQUITTERFREQUENCIESINUSETEXT) > 0 Then
                    'further processing
                    Dim CheckedFrequencies() As String
                    Try
                        StartPosition = InStr(inArray(inIndex + 2), DUMPHFDLSQUITTERFREQUENCIESINUSETEXT)
                        'get the list of freqs (separated by commas), remove the decimal value, validate each frequency and check if the frequency is allowed for this groundstation
                        NewFreqs = Split(Mid(inArray(inIndex + 2), StartPosition + Len(DUMPHFDLSQUITTERFREQUENCIESINUSETEXT)), ", ")      'Freqs listed in reverse order
                        For j = 0 To NewFreqs.Length - 1
                            NewFreqs(j) = RemoveDecimalValue(NewFreqs(j))
                        Next
                        'validate each frequency
                        For y = 0 To NewFreqs.Length - 1
                            ' Only the length is tested. "2929" and "17934" pass, while "293"
                            ' and "179340" fail. One bad value rejects the whole list for this
                            ' station.
                            If Len(NewFreqs(y)) < 4 Or Len(NewFreqs(y)) > 5 Then        'less than 4 or greater than 5 digits is not valid
                                If LogBadDataDumpHFDL Then
                                    SyncLock MainModule.SyncLocks.WriteToBadDataFileDatalock
                                        MainModule.WriteToBadDataOutputFile("DumpHFDL - Invalid frequency " & NewFreqs(y) & " in " & outGroundStationName & vbCrLf & vbCrLf & DeBugSystemTableMessage, False)
                                    End SyncLock
                                End If
                                outFrequencies = Nothing
                                Exit Sub
                            End If
                        Next

                    Catch ex As Exception
                        If LogBadDataDumpHFDL Then
                            SyncLock MainModule.SyncLocks.WriteToBadDataFileDatalock
                                MainModule.WriteToBadDataOutputFile("ExtractDumpHFDLGroundStationNameAndFrequencies - Error 2 - " & ex.Message & vbCrLf & vbCrLf & DeBugSystemTableMessage, False)
                            End SyncLock
                        End If
                        Exit Sub
                    End Try
                    'NewFreqs contains the frequencies found in the message. They already are in reverse order. Now make sure that only the frequencies allowed for this groundstation are kept

                    Try
                        ' The station's row is the first SystemTable entry that contains the
                        ' name anywhere. A frequency passes if its digits occur anywhere in
                        ' that row, because both tests are InStr substring matches. If no row
                        ' contains the name, no frequency is checked and all of them pass.
                        For k = 0 To SystemTable.Length - 1
                            If InStr(SystemTable(k), outGroundStationName) > 0 Then      'find the correct groundstation line
                                For m = 0 To NewFreqs.Length - 1            'for each freq in NewFreqs
                                    If InStr(SystemTable(k), NewFreqs(m)) = 0 Then     'if the frequencies is not found
                                        If LogBadDataDumpHFDL Then
                                            SyncLock MainModule.SyncLocks.WriteToBadDataFileDatalock
                                                MainModule.WriteToBadDataOutputFile("DumpHFDL - Incorrect frequency " & NewFreqs(m) & " assigned to " & outGroundStationName & vbCrLf & vbCrLf & "System table = " & SystemTable(k) & vbCrLf & vbCrLf & DeBugSystemTableMessage, False)
                                            End SyncLock
                                        End If
                                        'the desired frequency was not found in the line in SystemTable. Therefore we have a problem
                                        ' so can't process this reception. so set the foundinvalidfrequency flag 
                                        FoundInvalidFrequency = True
                                    End If
                                Next
                                Exit For
                            End If
                        Next
                    Catch ex As Exception
                        If LogBadDataDumpHFDL Then
                            SyncLock MainModule.SyncLocks.WriteToBadDataFileDatalock
                                MainModule.WriteToBadDataOutputFile("ExtractDumpHFDLGroundStationNameAndFrequencies - Error 3 - " & ex.Message & vbCrLf & vbCrLf & DeBugSystemTableMessage, False)
                            End SyncLock
                        End If
                        Exit Sub
                    End Try

                    If FoundInvalidFrequency Then

                        'at least one frequency was invalid so can't process this reception.
                        outFrequencies = Nothing
                        ' The notification is sent only when the feed is exactly one table
                        ' version ahead. With SystemTableVersionNumber 167, a feed of 168 is
                        ' reported and 169 is not. The text carries the source, the feed
                        ' version and the message with its line breaks, separated by RS.
                        If FeedSystemTableVersion > SystemTableVersionNumber Then
                            If FeedSystemTableVersion = SystemTableVersionNumber + 1 Then
                                DeBugSystemTableMessage = "Received from " & SquitterGroundStationName & " using " & DUMPHFDLTEXT & Chr(RS) & FeedSystemTableVersion & Chr(RS) & inMessageWithCRLF
                                ReadHFDLActiveFrequenciesDataBackgroundWorker.ReportProgress(99, DeBugSystemTableMessage)
                            End If
                        End If
                        Exit Sub
                    Else
                        'all frequencies are ok for this ground station
                        'If the feed system table version is the next version then we will show it in the notification dialog box 
                        If FeedSystemTableVersion > SystemTableVersionNumber Then
                            ' The same notification as the rejection branch, so it is raised
                            ' whether or not the frequencies pass. It is raised once per
                            ' station reaching this point, so one message can raise it several
                            ' times.
                            If FeedSystemTableVersion = SystemTableVersionNumber + 1 Then
                                DeBugSystemTableMessage = "Received from " & SquitterGroundStationName & " using " & DUMPHFDLTEXT & Chr(RS) & FeedSystemTableVersion & Chr(RS) & inMessageWithCRLF
                                ReadHFDLActiveFrequenciesDataBackgroundWorker.ReportProgress(99, DeBugSystemTableMessage)
                            End If
                        End If

                        ' The list is stored in reverse of the feed's order. For example,
                        ' "2929", "6532", "8977" becomes "8977", "6532", "2929".
                        ReDim CheckedFrequencies(NewFreqs.Length - 1)
                        For j = 0 To NewFreqs.Length - 1
                            CheckedFrequencies(j) = NewFreqs(j)
                        Next
                        ReverseFrequencyOrder(CheckedFrequencies, outFrequencies)
                    End If

                Else
                    'If frequencies not defined for a specific groundstation then we assume that this ground station has no frequencies defined in the system table hence 
                    'spurious ground station errors when this ID is found in dumphfdl feed
                    If LogBadDataDumpHFDL Then
                        SyncLock MainModule.SyncLocks.WriteToBadDataFileDatalock
                            MainModule.WriteToBadDataOutputFile("ExtractDumpHFDLGroundStationNameAndFrequencies - No Frequencies defined for " & outGroundStationName & " " & vbCrLf & vbCrLf & DeBugSystemTableMessage, False)
                        End SyncLock
                    End If
                End If

            End If

        Catch ex As Exception
            If LogBadDataDumpHFDL Then
                SyncLock MainModule.SyncLocks.WriteToBadDataFileDatalock
                    MainModule.WriteToBadDataOutputFile("ExtractDumpHFDLGroundStationNameAndFrequencies - Error 4 - " & ex.Message & vbCrLf & vbCrLf & DeBugSystemTableMessage, False)
                End SyncLock
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Reads the squitter time, the table version and every "Active freqs (Hz)" line of one
    ''' PC-HFDL datagram. The first accepted station becomes the originating station.
    ''' </summary>
    Private Sub ProcessPCHFDLMessage(inMessage As String)
        Dim SplitArray() As String = {}
        Dim GroundStationFrequencies() As String = {}
        Dim StartPosition As Integer = 0
        Dim inMessageWithCRLF As String = ""
        Dim SystemTableMessage As String = ""
        Dim GroundStationName As String = ""
        Dim SquitterMessageTime As Date = Date.MinValue
        Dim AddRecord As HFDLActiveFrequencyDataStructure
        Dim DatetimeCurrent As Date = Date.MinValue
        Dim ReceivedString As String = ""
        Dim SquitterDataPopulateDatatableElapsedTime As New TimeSpan(0)
        Dim ProcessMessageElapsedTime As New TimeSpan(0)
        Dim SquitterTimeText As String
        Dim inSystemTableVersion As String

        Try

            DatetimeCurrent = Now  'get as close to the receive time of the message as possible so that we can use the time to calculate timer delays

            FeedSystemTableVersion = 0
            SquitterGroundStationName = ""
            AddRecord = New HFDLActiveFrequencyDataStructure
            ReDim AddRecord.GroundStationData(-1)

            If DebugPCHFDL Then
                SyncLock MainModule.SyncLocks.WriteToDebugDataFileDatalock
                    MainModule.WriteToDebugOutputFile("PC-HFDL - Incoming message" & vbCrLf & inMessage, False)
                End SyncLock
            End If

            inMessageWithCRLF = inMessage

            '
            'NOTE - PC-HFDL introduces extra Carriage return before VbCrLf to fold the message to 80 columns
            'So a valid PC-HFDL message may have a CR only in place of a VbCrLf
            'This screws up the incoming message. Could use a regular expression replacement to repair the damage but have decided to replace
            'all occurrences of CRLF, CR and LF with the separator character.
            '
            Try
                SplitArray = Split(inMessage, ChrW(GS))
            Catch ex As Exception
                If LogBadDataPCHFDL Then
                    SyncLock MainModule.SyncLocks.WriteToBadDataFileDatalock
                        MainModule.WriteToBadDataOutputFile("PC-HFDL Error 3 - Unable to split PUF Header data in " & vbCrLf & inMessageWithCRLF, False)
                    End SyncLock
                End If
                Exit Sub
            End Try
            ' This uses the same replacement order as dumphfdl, so CR-only line folds and CRLF
            ' pairs each become a single separator.
            inMessage = Replace(inMessage, vbCrLf, ChrW(US))
            inMessage = Replace(inMessage, vbCr, ChrW(US))
            inMessage = Replace(inMessage, vbLf, ChrW(US))
            SplitArray = Split(inMessage, ChrW(US))

            ' Starting at 1 means the first line is never examined for a time, a version or a
            ' frequency list.
            For i = 1 To UBound(SplitArray)
                Try
                    If InStr(SplitArray(i), PCHFDLGROUNDSTATIONTEXT) > 0 And InStr(SplitArray(i), PCHFDLUTCTEXT) > 0 Then
                        StartPosition = InStr(SplitArray(i), PCHFDLUTCTEXT)             ' time should be in this location
                        ' The squitter time must be the 8 characters just before " UTC ", for
                        ' example "08:33:00 UTC ". If " UTC " starts within the first 8
                        ' characters, Mid gets a start below 1 and throws, and the catch below
                        ' drops the message.
                        SquitterTimeText = Mid(SplitArray(i), StartPosition - 8, 8)

                        ' An unreadable time drops the message. It is logged whatever the
                        ' LogBadDataPCHFDL setting is.
                        If Not DateTime.TryParseExact(SquitterTimeText, APPTIMEFORMAT, CultureInfo.InvariantCulture, DateTimeStyles.None, SquitterMessageTime) Then
                            SyncLock MainModule.SyncLocks.WriteToBadDataFileDatalock
                                MainModule.WriteToBadDataOutputFile("PC-HFDL Extract Squitter Time - No time found in" & vbCrLf & SplitArray(i), False)
                            End SyncLock
                            Exit Sub
                        End If

                        'PC-HFDL squitter time is UTC, so add with today's date
                        SquitterMessageTime = Date.ParseExact(Format(Now.ToUniversalTime, APPDATEFORMAT) & " " & SquitterTimeText, APPDATEANDTIMEFORMATWITHSPACE, CultureInfo.InvariantCulture)

                        ' DateDiff counts hour boundaries crossed from now in UTC to the squitter
                        ' time. A squitter 23 or more hours ahead was sent before midnight, so it
                        ' is moved back one day, and that is logged to the debug file.
                        If DateDiff(DateInterval.Hour, Now.ToUniversalTime, SquitterMessageTime) >= 23 Then
                            'reading data from PC-HFDL, the squitter time is UTC, so we should not get many messages logged here.
                            SquitterMessageTime = DateAdd(DateInterval.Day, -1, SquitterMessageTime)
                            SyncLock MainModule.SyncLocks.WriteToDebugDataFileDatalock
                                MainModule.WriteToDebugOutputFile("PC-HFDL Midnight Rollover Extract Squitter Time converted from " & SquitterTimeText & " to " & SquitterMessageTime & vbCrLf & SplitArray(i), False)
                            End SyncLock
                        End If

                        StartPosition = InStr(SplitArray(i), PCHFDLDBTEXT)                          'check if system table version number supplied (did not appear until ~August 2023)
                        inSystemTableVersion = Trim(Mid(SplitArray(i), StartPosition + Len(PCHFDLDBTEXT), 3))
                        ' A version that differs from SystemTableVersionNumber, or one that is
                        ' not numeric, is logged, but the message is still processed.
                        If IsNumeric(inSystemTableVersion) Then
                            FeedSystemTableVersion = CInt(inSystemTableVersion)         'get the first 3 characters of the string and check for numeric
                            If FeedSystemTableVersion <> SystemTableVersionNumber Then
                                'feed version is not the same as user version
                                For k = 0 To UBound(SplitArray)
                                    SystemTableMessage = SystemTableMessage & SplitArray(k) & vbCrLf
                                Next
                                SyncLock MainModule.SyncLocks.WriteToBadDataFileDatalock
                                    MainModule.WriteToBadDataOutputFile(PCHFDLTEXT & " Incoming squitter feed System Table version " & FeedSystemTableVersion & " is not the same as your defined System Table version " & SystemTableVersionNumber & vbCrLf & vbCrLf & SystemTableMessage, False)
                                End SyncLock
                                SystemTableMessage = ""
                            End If
                        Else
                            SyncLock MainModule.SyncLocks.WriteToBadDataFileDatalock
                                MainModule.WriteToBadDataOutputFile(PCHFDLTEXT & " Incoming squitter feed System Table version " & FeedSystemTableVersion & " is not numeric" & vbCrLf & vbCrLf & SystemTableMessage, False)
                            End SyncLock
                            SystemTableMessage = ""
                        End If
                    End If

                    ' The first "Active freqs (Hz)" line supplies the originating station, and
                    ' the lines directly after it are collected as further stations.
                    If InStr(SplitArray(i), PCHFDLACTIVEFREQUENCIESTEXT) > 0 Then
                        'PC-HFDL squitter may contain the current status of several ground stations in one squitter message
                        ReDim GroundStationFrequencies(-1)
                        ExtractPCHFDLGroundStationNameAndFrequencies(i, SplitArray, inMessageWithCRLF, GroundStationName, GroundStationFrequencies)         'get the name of the groundstation which is used to collect each update from the system table
                        If Len(GroundStationName) = 0 Then
                            'errors already logged
                            Exit Sub
                        End If

                        If GroundStationFrequencies Is Nothing Then
                            Exit Sub
                        End If

                        AddRecord.OriginatingGroundStationName = GroundStationName
                        SquitterGroundStationName = GroundStationName
                        AddRecord.OriginatingDateTime = SquitterMessageTime                'save the time of this message. used for squitter statistics

                        'save GroundStation name and frequencies
                        ReDim Preserve AddRecord.GroundStationData(UBound(AddRecord.GroundStationData) + 1)
                        AddRecord.GroundStationData(UBound(AddRecord.GroundStationData)).GroundStationName = GroundStationName
                        AddRecord.GroundStationData(UBound(AddRecord.GroundStationData)).Frequency = GroundStationFrequencies

                        'now find any other active frequencies listed in this squitter message.
                        'the PC-HFDL squitter message contains a listing of all active frequencies in the form "Active Frequencies (Hz)" and including the groundstation name and number of active frequencies 
                        '
                        'Tue Dec 19 08:33:00 (2023) UTC  DB= 167  GND= LARS  Active freqs (Hz)-LARS 8825000.0 KHz 11396000.0 KHz 13354000.0 KHz 15025000.0 KHz 17916000.0 KHz   [ 5]
                        'Tue Nov 21 14:02:00 (2023) UTC  DB= 164  GND= LPMA  Active freqs (Hz)-LPMA 5628000.0 KHz 8987000.0 KHz 11264000.0 KHz 13339000.0 KHz 17922000.0 KHz  [ 5]
                        'Tue Nov 21 14:02:00 (2023) UTC  DB= 164  GND= LSZH  Active freqs (Hz)-LSZH 8882000.0 KHz 11330000.0 KHz 17966000.0 KHz  [ 3]
                        '
                        i += 1
                        While i <= UBound(SplitArray)
                            StartPosition = InStr(SplitArray(i), PCHFDLACTIVEFREQUENCIESTEXT)       'there may be more than one string containing a list of frequencies, find any other frequency lists. if none then exit
                            If StartPosition = 0 Then Exit While
                            ReDim GroundStationFrequencies(-1)
                            ExtractPCHFDLGroundStationNameAndFrequencies(i, SplitArray, inMessageWithCRLF, GroundStationName, GroundStationFrequencies)
                            If Len(GroundStationName) = 0 Then
                                'errors already logged
                                Exit Sub
                            End If

                            ' As with dumphfdl, a later station with rejected frequencies is
                            ' skipped, while an empty name above discards everything collected
                            ' from this message.
                            If GroundStationFrequencies IsNot Nothing Then
                                'save GroundStation name and frequencies
                                ReDim Preserve AddRecord.GroundStationData(UBound(AddRecord.GroundStationData) + 1)
                                AddRecord.GroundStationData(UBound(AddRecord.GroundStationData)).GroundStationName = GroundStationName
                                AddRecord.GroundStationData(UBound(AddRecord.GroundStationData)).Frequency = GroundStationFrequencies
                            End If
                            i += 1
                        End While

                        If DebugPCHFDL Then
                            SyncLock MainModule.SyncLocks.WriteToDebugDataFileDatalock
                                MainModule.DumpHFDLActiveFrequencyData(AddRecord, "PC-HFDL Extracted data", "DEBUG")
                            End SyncLock
                        End If

                    End If
                Catch ex As Exception
                    If LogBadDataPCHFDL Then
                        SyncLock MainModule.SyncLocks.WriteToBadDataFileDatalock
                            MainModule.WriteToBadDataOutputFile("PC-HFDL Error 5 - " & SplitArray(i) & " " & ex.Message & CRLF & inMessage, False)
                        End SyncLock
                    End If
                    Exit Sub
                End Try
            Next
        Catch ex As Exception
            If LogBadDataPCHFDL Then
                SyncLock MainModule.SyncLocks.WriteToBadDataFileDatalock
                    MainModule.WriteToBadDataOutputFile("PC-HFDL Error 6 - " & ex.Message & vbCrLf & inMessage, False)
                End SyncLock
            End If
            Exit Sub
        End Try

        ReceivedString = ""
        SystemTableMessage = ""

        'add all this data to the HFDLMessages logfile
        For p = 0 To UBound(AddRecord.GroundStationData)
            ReceivedString = AddRecord.OriginatingGroundStationName & COMMA & Format(AddRecord.OriginatingDateTime, APPDATEANDTIMEFORMATWITHSPACE)
            For q = 0 To UBound(AddRecord.GroundStationData(p).Frequency)

                If String.IsNullOrEmpty(AddRecord.GroundStationData(p).Frequency(q)) Then
                    If LogBadDataPCHFDL Then
                        SyncLock MainModule.SyncLocks.WriteToBadDataFileDatalock
                            MainModule.WriteToBadDataOutputFile("PC-HFDL Missing frequency in" & vbCrLf & inMessage, False)
                        End SyncLock
                        Exit Sub
                    End If
                End If
                SystemTableMessage = SystemTableMessage & ReceivedString & COMMA & AddRecord.GroundStationData(p).GroundStationName & COMMA & AddRecord.GroundStationData(p).Frequency(q) & vbCrLf
            Next
        Next

        If Len(SystemTableMessage) = 0 Then Exit Sub
        SystemTableMessage = Left(SystemTableMessage, Len(SystemTableMessage) - 2)
        SyncLock MainModule.SyncLocks.WriteToHFDLLogFilesDatalock
            MainModule.WriteToHFDLReceivedFrequenciesLogFile(SystemTableMessage)
        End SyncLock

        PopulateSquitterData(PCHFDLTEXT, AddRecord, SquitterDataPopulateDatatableElapsedTime)

        'track how many messages are received
        PCHFDLCounter += 1

        ProcessMessageElapsedTime = Now - DatetimeCurrent

        If DebugOtherEventsProcessTime Then
            SyncLock MainModule.SyncLocks.WriteToDebugDataFileDatalock
                ReceivedString = "ProcessPC-HFDLMessage elapsed process time"
                MainModule.WriteToDebugOutputFile(ReceivedString.PadRight(DEBUGPADDINGLENGTH) & ProcessMessageElapsedTime.TotalMilliseconds.ToString(DEBUGTIMEFORMAT).PadLeft(10) & "ms from " & Format(DatetimeCurrent.ToUniversalTime, FULLDATETIMESTAMP) & " to " & Format(Now.ToUniversalTime, FULLDATETIMESTAMP) & " UTC", False)
                ProcessMessageElapsedTime = ProcessMessageElapsedTime - SquitterDataPopulateDatatableElapsedTime
                ReceivedString = "ProcessPC-HFDLMessage process time"
                MainModule.WriteToDebugOutputFile(ReceivedString.PadRight(DEBUGPADDINGLENGTH) & ProcessMessageElapsedTime.TotalMilliseconds.ToString(DEBUGTIMEFORMAT).PadLeft(10) & "ms from " & Format(DatetimeCurrent.ToUniversalTime, FULLDATETIMESTAMP) & " to " & Format(Now.ToUniversalTime, FULLDATETIMESTAMP) & " UTC", False)
            End SyncLock
        End If
    End Sub

    ''' <summary>
    ''' inIndex must point at an "Active freqs (Hz)" line that holds both the station and its
    ''' frequencies. The return signals are the same as for dumphfdl: "" for a missing or
    ''' unknown name, Nothing for rejected frequencies.
    ''' </summary>
    Private Sub ExtractPCHFDLGroundStationNameAndFrequencies(inIndex As Integer, inArray() As String, inMessageWithCRLF As String, ByRef outGroundStationName As String, ByRef outFrequencies() As String)
        Dim StartPosition As Integer = 0
        Dim GroundStationText As String = ""
        Dim SplitArray() As String
        Dim FoundInvalidFrequency As Boolean = False
        Dim DeBugSystemTableMessage As String = ""

        ReDim outFrequencies(-1)
        ' A line that gives no station leaves no name, so the caller drops the message.
        outGroundStationName = ""
        Try
            For k = 0 To inArray.Length - 1
                DeBugSystemTableMessage = DeBugSystemTableMessage & inArray(k) & vbCrLf
            Next

            If InStr(inArray(inIndex), PCHFDLACTIVEFREQUENCIESTEXT) > 0 Then
                'get ground station name
                'Tue Dec 19 08:33:00 (2023) UTC  DB= 167  GND= LARS  Active freqs (Hz)-LARS 8825000.0 KHz 11396000.0 KHz 13354000.0 KHz 15025000.0 KHz 17916000.0 KHz   [ 5]
                StartPosition = InStr(inArray(inIndex), "-")
                GroundStationText = Trim(Left(inArray(inIndex), StartPosition - 1))
                Dim CheckedFrequencies() As String
                If Len(GroundStationText) = 0 Then
                    'no ground station name found. 
                    If LogBadDataPCHFDL Then
                        SyncLock MainModule.SyncLocks.WriteToBadDataFileDatalock
                            MainModule.WriteToBadDataOutputFile("ExtractPCHFDLGroundStationNameAndFrequencies - No Ground Station in " & inArray(inIndex) & " " & vbCrLf & inMessageWithCRLF, False)
                        End SyncLock
                    End If
                    Exit Sub
                End If

                outGroundStationName = ValidateAndConvertGroundStationName(GroundStationText, inArray, PCHFDLTEXT)     'save the name of the groundstation which is used to collect each update from the system table
                If Len(SquitterGroundStationName) = 0 Then SquitterGroundStationName = outGroundStationName
                If Len(outGroundStationName) = 0 Then
                    'errors already logged
                    Exit Sub
                End If

                'Active freqs (Hz)-LARS 8825000.0 KHz 11396000.0 KHz 13354000.0 KHz 15025000.0 KHz 17916000.0 KHz   [ 5]
                StartPosition = InStr(inArray(inIndex), PCHFDLACTIVEFREQUENCIESTEXT)            'start position is at 'Active Freqs'
                If InStr(inArray(inIndex), PCHFDLKHZTEXT) = 0 Then
                    'no frequencies for this groundstation in this message
                    If LogBadDataPCHFDL Then
                        SyncLock MainModule.SyncLocks.WriteToBadDataFileDatalock
                            MainModule.WriteToBadDataOutputFile("PC-HFDL - No frequency in " & inArray(inIndex) & " in " & outGroundStationName & vbCrLf & vbCrLf & DeBugSystemTableMessage, False)
                        End SyncLock
                    End If
                    'no frequency found. may happen if ground station is not active; if so then not a valid message so OK to drop the message
                    outGroundStationName = ""
                    Exit Sub
                End If

                ' The split starts one character past the marker. For example, "8825 KHz 11396
                ' KHz  [ 2]" gives "8825", " 11396" and "  [ 2]"; the last piece, after the
                ' final " KHz", is never used.
                SplitArray = Split(Mid(inArray(inIndex), StartPosition + Len(PCHFDLACTIVEFREQUENCIESTEXT) + 1), PCHFDLKHZTEXT)      'split frequencies into an array. the last element follows the final KHz text, so discard it. Freqs are in most recent to oldest frequency order

                ' freqs are validated by ensuring that the frequencies shown in the incoming message for any given ground station are inline with the frequencies in the 
                ' selected system table.
                For j = 0 To SplitArray.Length - 2
                    ' Trimmed values are written back, so the copy into CheckedFrequencies below gets
                    ' trimmed text.
                    SplitArray(j) = Trim(SplitArray(j))
                    ' Only the length is tested, in kHz without decimals. "8825" and "17934"
                    ' pass, while "882" and "178340" fail.
                    If Len(SplitArray(j)) < 4 Or Len(SplitArray(j)) > 5 Then        'less than 4 or greater than 5 digits is not valid
                        If LogBadDataPCHFDL Then
                            SyncLock MainModule.SyncLocks.WriteToBadDataFileDatalock
                                MainModule.WriteToBadDataOutputFile("PC-HFDL - Invalid frequency " & SplitArray(j) & " in " & outGroundStationName & vbCrLf & vbCrLf & DeBugSystemTableMessage, False)
                            End SyncLock
                        End If
                        outFrequencies = Nothing
                        Exit Sub
                    End If
                    ' The first row whose text contains the station name decides. The
                    ' frequency is a substring test within that row, and if no row contains
                    ' the name the frequency passes.
                    For k = 0 To SystemTable.Length - 1
                        If InStr(SystemTable(k), outGroundStationName) > 0 Then      'find the line in the system table with the correct groundstation
                            'SplitArray contains a single frequency extracted from the message. 
                            If InStr(SystemTable(k), SplitArray(j)) = 0 Then     'if the single frequency is not found in the system table then. Note that this should never happen
                                If LogBadDataPCHFDL Then
                                    SyncLock MainModule.SyncLocks.WriteToBadDataFileDatalock
                                        MainModule.WriteToBadDataOutputFile("PC-HFDL Incorrect frequency " & SplitArray(j) & " assigned to " & outGroundStationName & vbCrLf & vbCrLf & "System table = " & SystemTable(k) & vbCrLf & vbCrLf & DeBugSystemTableMessage, False)
                                    End SyncLock
                                End If
                                FoundInvalidFrequency = True
                            End If
                            Exit For
                        End If
                    Next
                Next

                If FoundInvalidFrequency Then

                    'at least one frequency was invalid so can't process this reception.
                    outFrequencies = Nothing
                    If FeedSystemTableVersion > SystemTableVersionNumber Then
                        If FeedSystemTableVersion = SystemTableVersionNumber + 1 Then
                            DeBugSystemTableMessage = "Received from " & SquitterGroundStationName & " using " & PCHFDLTEXT & Chr(RS) & FeedSystemTableVersion & Chr(RS) & inMessageWithCRLF
                            ReadHFDLActiveFrequenciesDataBackgroundWorker.ReportProgress(99, DeBugSystemTableMessage)
                        End If
                    End If
                    Exit Sub
                End If

                'all frequencies are ok for this ground station
                'If the feed system table version is the next version then we will show it in the notification dialog box 
                If FeedSystemTableVersion > SystemTableVersionNumber Then
                    If FeedSystemTableVersion = SystemTableVersionNumber + 1 Then
                        DeBugSystemTableMessage = "Received from " & SquitterGroundStationName & " using " & PCHFDLTEXT & Chr(RS) & FeedSystemTableVersion & Chr(RS) & inMessageWithCRLF
                        ReadHFDLActiveFrequenciesDataBackgroundWorker.ReportProgress(99, DeBugSystemTableMessage)
                    End If
                End If

                'the list of ground stations and associated frequencies is picked up by PopulateDataTables()
                ReDim CheckedFrequencies(SplitArray.Length - 2)          'ignore last array element which follows the terminating KHz text in the message
                For i = 0 To SplitArray.Length - 2
                    CheckedFrequencies(i) = SplitArray(i)
                Next
                ReverseFrequencyOrder(CheckedFrequencies, outFrequencies)
            End If
            'all done
        Catch ex As Exception
            If LogBadDataPCHFDL Then
                SyncLock MainModule.SyncLocks.WriteToBadDataFileDatalock
                    MainModule.WriteToBadDataOutputFile("ExtractPCHFDLGroundStationNameAndFrequencies - Error - " & ex.Message & vbCrLf & inMessageWithCRLF, False)
                End SyncLock
            End If
        End Try

    End Sub

    Private Sub ProcessMultiPSKMessage(inMessage As String)
        ' Parses one MultiPSK datagram. ChrW(GS) separates the AVALMUFHEADER group from the
        ' squitter text. There is no outer Try here, so an exception not caught below reaches
        ' the catch in MonitorHFDLActiveFrequenciesData, which ends the receive loop.
        Dim ReceivedMessage As String = ""
        Dim SplitArray() As String = {}
        Dim SquitterMessageTime As Date = Date.MinValue
        Dim AVAL As New AVALHeaderStructure
        Dim DateStartPosition As Integer = 0
        Dim MUFHeaderFound As Boolean = False
        Dim inMessageWithCRLF As String = ""
        Dim SystemTableMessage As String
        Dim GroundStationName As String = ""
        Dim SquitterMessageTimeFound As Boolean = False
        Dim languageString As String = ""
        Dim AddRecord As HFDLActiveFrequencyDataStructure
        Dim DatetimeCurrent As Date = Date.MinValue
        Dim ReceivedString As String
        Dim SquitterDataPopulateDatatableElapsedTime As New TimeSpan(0)
        Dim ProcessMessageElapsedTime As New TimeSpan(0)
        Dim inSystemTableVersion As String
        Dim FoundTime As Boolean

        If DebugMultiPSK Then
            SyncLock MainModule.SyncLocks.WriteToDebugDataFileDatalock
                MainModule.WriteToDebugOutputFile("MultiPSKSquitter message" & vbCrLf & inMessage, False)
            End SyncLock
        End If

        DatetimeCurrent = Now  'get as close to the receive time of the message as possible so that we can use the time to calculate timer delays

        FeedSystemTableVersion = 0
        SquitterGroundStationName = ""
        AddRecord = New HFDLActiveFrequencyDataStructure
        ReDim AddRecord.GroundStationData(-1)

        inMessageWithCRLF = inMessage

        ' CRLF is replaced before lone CR and LF; the reverse order would turn each CRLF into
        ' two separators. ExtractAVALMUFHeader splits on ChrW(US), so header fields that
        ' arrive on separate lines are also separated correctly after this step.
        inMessage = Replace(inMessage, vbCrLf, ChrW(US))
        inMessage = Replace(inMessage, vbCr, ChrW(US))
        inMessage = Replace(inMessage, vbLf, ChrW(US))

        'Split up the received message into array columns
        SplitArray = Split(inMessage, ChrW(GS))               'split into an array where the AVAL header is one element and the squitter data another
        '"AVALHEADER",                                  "Text for an output header"
        '"MultiPSK V5.32.4.0",                           "Identifying text for software which generated the data"
        '"20180830113138",                              "Date/time the data was produced: yyyyMMddHHmmss in UTC"
        '"AB7651654321",                                "MAC address for order processing"
        '"USERNAME",                                    "MultiPSK NameId"
        '"8",                                           "Feed number associate with the signal for display purposes (1..99)"
        '"RX",                                          "Mode associate with the signal"
        '"0145425000",                                  "Frequency associated with the signal"
        '"MM/dd/yy",                                    "date format for this message"
        '"LANGUAGE",                                    "Language in which the data was produced"

        For i = 0 To UBound(SplitArray)           'locate the MUFHeader and get the fields from it. since this text is of variable length then need to find it 
            ' The first element containing "MUFHeader" is parsed as the header. The search is
            ' case-sensitive.
            If Len(SplitArray(i)) > 0 Then
                If InStr(SplitArray(i), "MUFHeader") > 0 Then
                    AVAL = ExtractAVALMUFHeader(SplitArray(i))
                    MUFHeaderFound = True
                    Exit For
                End If
            End If
        Next
        If Not MUFHeaderFound Then
            SyncLock MainModule.SyncLocks.WriteToBadDataFileDatalock
                MainModule.WriteToBadDataOutputFile(MULTIPSKTEXT & " No AVALMUFHEADER in" & vbCrLf & inMessageWithCRLF, False)
            End SyncLock
            Exit Sub
        End If
        ' Mode was upper-cased in ExtractAVALMUFHeader. Any mode other than HFDL is dropped
        ' without a log entry.
        If AVAL.Mode = MULTIPSKMODEHFDLTEXT Then
            languageString = LANGUAGEMULTIPSKSYSTEMTABLEVERSIONTEXT(AVAL.LanguageIndex)       'save the language text used for this message

            ' The squitter text is always taken from element 1, whatever element held the
            ' header.
            SystemTableMessage = SplitArray(1)                                                  '" DB = 1001" & CRLF & "Tue Nov 24 11:36:00 (2020) UTC   GND= LARS  Active freqs (Hz)-LARS 8825000.0 KHz 11396000.0 KHz 13354000.0 KHz 15025000.0 KHz 17916000.0 KHz   [ 5]"
            DateStartPosition = InStr(SystemTableMessage, languageString)                       'this should be the first character in the system table version text
            If DateStartPosition = 0 Then
                SyncLock MainModule.SyncLocks.WriteToBadDataFileDatalock
                    MainModule.WriteToBadDataOutputFile(MULTIPSKTEXT & " No System Table version in" & vbCrLf & vbCrLf & ReceivedMessage, False)
                End SyncLock
                Exit Sub
            Else
                ' Exactly two characters after the language's version text are taken and
                ' tested. Only a two-digit version is read whole.
                inSystemTableVersion = Mid(SystemTableMessage, DateStartPosition + Len(languageString), 2)                   'return the first two characters after the version text. hopefully numeric
                If IsNumeric(inSystemTableVersion) Then
                    FeedSystemTableVersion = CInt(inSystemTableVersion)
                    ' A mismatch is logged, but the message is still processed; frequencies
                    ' are checked against the loaded SystemTable either way.
                    If FeedSystemTableVersion <> SystemTableVersionNumber Then
                        'feed version is not the same as user version
                        For i = 0 To UBound(SplitArray)
                            ReceivedMessage = ReceivedMessage & SplitArray(i) & vbCrLf
                        Next
                        SyncLock MainModule.SyncLocks.WriteToBadDataFileDatalock
                            MainModule.WriteToBadDataOutputFile(MULTIPSKTEXT & " Incoming squitter feed System Table version " & FeedSystemTableVersion & " is not the same as your defined System Table version " & SystemTableVersionNumber & vbCrLf & vbCrLf & ReceivedMessage, False)
                        End SyncLock
                        ReceivedMessage = ""
                    End If
                Else
                    SyncLock MainModule.SyncLocks.WriteToBadDataFileDatalock
                        MainModule.WriteToBadDataOutputFile(MULTIPSKTEXT & " Incoming squitter feed System Table version " & FeedSystemTableVersion & " is not numeric" & vbCrLf & vbCrLf & ReceivedMessage, False)
                    End SyncLock
                    ReceivedMessage = ""
                End If
            End If
        Else
            Exit Sub
        End If

        'the first record of SplitArray contains the squitter header data and the date
        'the following records contain the squitter data

        SplitArray = Split(SystemTableMessage, ChrW(US))         'splitArray(0) contains the date, in form "03/24/23 18:01:00 
        ' Only the first non-empty line is tried for the squitter time. If it parses, Exit For
        ' continues processing; if it does not, the log below is followed by Exit Sub. If
        ' every line is empty, SquitterMessageTime stays Date.MinValue.
        For i = 0 To UBound(SplitArray)
            If Len(SplitArray(i)) > 0 Then
                Try
                    ' The time is the last 19 characters of the line. With DateFormat
                    ' "MM/dd/yyyy", "03/24/2023 18:01:00" is exactly 19 characters.
                    FoundTime = DateTime.TryParseExact(Right(SplitArray(i), 19), AVAL.DateFormat & TIMEFORMATWITHSPACE, CultureInfo.InvariantCulture, DateTimeStyles.None, SquitterMessageTime) 'get the squitter date and time from the first line
                    If FoundTime Then
                        Exit For
                    Else
                        SyncLock MainModule.SyncLocks.WriteToBadDataFileDatalock
                            MainModule.WriteToBadDataOutputFile(MULTIPSKTEXT & " Extract Squitter Time - No time found in" & vbCrLf & SplitArray(i), False)
                        End SyncLock
                    End If
                Catch ex As Exception
                    SyncLock MainModule.SyncLocks.WriteToBadDataFileDatalock
                        MainModule.WriteToBadDataOutputFile(MULTIPSKTEXT & " Extract Squitter Time - No time found in" & vbCrLf & SplitArray(i) & vbCrLf & ex.Message, False)
                    End SyncLock
                End Try
                Exit Sub
            End If
        Next

        ' A station line must contain both "UTC" and " kHz"; each such line is treated as one
        ' station.
        For i = 0 To UBound(SplitArray)          'check if any of the read-in data contains a groundstation name 
            If InStr(SplitArray(i), MULTIPSKUTCTEXT) > 0 And InStr(SplitArray(i), MULTIPSKKHZTEXT) > 0 Then      'we are looking for this string
                Dim GroundStationNameAndFrequencies() As String = {}

                'find GroundStationName and the frequencies
                'note that GroundStationName in MultiPSK format may not be the same as the HFDLActiveFrequenciesDataBaseName and does not use the GS name hyphen frequency format used in PC-HFDL
                ExtractMultiPSKGroundStationNameAndFrequencies(i, SplitArray, inMessageWithCRLF, GroundStationName, GroundStationNameAndFrequencies)

                ' Any station that fails here drops the whole MultiPSK message, including
                ' stations already collected. The dumphfdl and PC-HFDL paths only leave out a
                ' later station whose frequencies were rejected.
                If Len(GroundStationName) = 0 OrElse GroundStationNameAndFrequencies Is Nothing Then
                    'problem with GroundStationNameAndFrequencies, exit this sub
                    Exit Sub
                End If
                ' Only the first accepted station sets the originating station and the time.
                ' The time is the same for every station in the message.
                If Not SquitterMessageTimeFound Then             'not necessary to keep setting the squitter time, as the Squitter time will be the same for all ground stations in this message
                    SquitterGroundStationName = GroundStationName
                    AddRecord.OriginatingGroundStationName = GroundStationName
                    AddRecord.OriginatingDateTime = SquitterMessageTime                 'save the squitter time of this message. 
                    SquitterMessageTimeFound = True
                End If
                'save GroundStation name and frequencies
                ReDim Preserve AddRecord.GroundStationData(UBound(AddRecord.GroundStationData) + 1)
                AddRecord.GroundStationData(UBound(AddRecord.GroundStationData)).GroundStationName = GroundStationName
                AddRecord.GroundStationData(UBound(AddRecord.GroundStationData)).Frequency = GroundStationNameAndFrequencies
            End If
        Next

        ReceivedString = ""
        ReceivedMessage = ""

        'add all this data to the HFDLMessages logfile
        For r = 0 To UBound(AddRecord.GroundStationData)
            ReceivedString = AddRecord.OriginatingGroundStationName & COMMA & Format(AddRecord.OriginatingDateTime, APPDATEANDTIMEFORMATWITHSPACE)
            For s = 0 To UBound(AddRecord.GroundStationData(r).Frequency)

                If String.IsNullOrEmpty(AddRecord.GroundStationData(r).Frequency(s)) Then
                    If LogBadDataMultiPSK Then
                        SyncLock MainModule.SyncLocks.WriteToBadDataFileDatalock
                            MainModule.WriteToBadDataOutputFile("MultiPSK Missing frequency in" & vbCrLf & inMessage, False)
                        End SyncLock
                        Exit Sub
                    End If
                End If
                ReceivedMessage = ReceivedMessage & ReceivedString & COMMA & AddRecord.GroundStationData(r).GroundStationName & COMMA & AddRecord.GroundStationData(r).Frequency(s) & vbCrLf
            Next
        Next
        If Len(ReceivedMessage) = 0 Then Exit Sub
        ReceivedMessage = Left(ReceivedMessage, Len(ReceivedMessage) - 2)
        SyncLock MainModule.SyncLocks.WriteToHFDLLogFilesDatalock
            MainModule.WriteToHFDLReceivedFrequenciesLogFile(ReceivedMessage)
        End SyncLock

        ' Only stations that passed validation reach this call; rejected later stations were
        ' never added to AddRecord.
        PopulateSquitterData(MULTIPSKTEXT, AddRecord, SquitterDataPopulateDatatableElapsedTime)  'hopefully, all groundstation data from this message is transfered to the database

        'count the number of received messages
        MultiPSKCounter += 1

        ProcessMessageElapsedTime = Now - DatetimeCurrent

        If DebugOtherEventsProcessTime Then
            SyncLock MainModule.SyncLocks.WriteToDebugDataFileDatalock
                ReceivedString = "ProcessMultiPSKMessage elapsed process time"
                MainModule.WriteToDebugOutputFile(ReceivedString.PadRight(DEBUGPADDINGLENGTH) & ProcessMessageElapsedTime.TotalMilliseconds.ToString(DEBUGTIMEFORMAT).PadLeft(10) & "ms from " & Format(DatetimeCurrent.ToUniversalTime, FULLDATETIMESTAMP) & " to " & Format(Now.ToUniversalTime, FULLDATETIMESTAMP) & " UTC", False)
                ProcessMessageElapsedTime = ProcessMessageElapsedTime - SquitterDataPopulateDatatableElapsedTime
                ReceivedString = "ProcessMultiPSKMessage process time"
                MainModule.WriteToDebugOutputFile(ReceivedString.PadRight(DEBUGPADDINGLENGTH) & ProcessMessageElapsedTime.TotalMilliseconds.ToString(DEBUGTIMEFORMAT).PadLeft(10) & "ms from " & Format(DatetimeCurrent.ToUniversalTime, FULLDATETIMESTAMP) & " to " & Format(Now.ToUniversalTime, FULLDATETIMESTAMP) & " UTC", False)
            End SyncLock
        End If

    End Sub

    ''' <summary>
    ''' inIndex must point at a line with "UTC" and " kHz". The station is found by matching
    ''' SystemTable text inside the line, not by position. The return signals are the same as
    ''' for the other Extract routines.
    ''' </summary>
    Private Sub ExtractMultiPSKGroundStationNameAndFrequencies(inIndex As Integer, inArray() As String, inMessageWithCRLF As String, ByRef outGroundStationName As String, ByRef outFrequencies() As String)
        Dim StartPosition As Integer = 0
        Dim GroundStationText As String = ""
        Dim SystemTableMessage As String = ""
        Dim GroundStationNameAndFrequencies() As String
        Dim FoundInvalidFrequency As Boolean = False
        Dim LoopToNextLine As Boolean = False

        Try
            Dim Frequencies() As String
            'this function is a bit touchy. Have added a for loop to test the beginning of each groundstation name in the system table line. Hopefully, 
            'if a match is found in SystemTable(j) then the matching ground station name cannot be found in another line in the System table
            For i = 0 To inArray.Length - 1
                SystemTableMessage = SystemTableMessage & inArray(i) & vbCrLf
            Next

            'the ground station name is of the form "MultiPSK sGroundStationFrequencyText" and may not be unique. the frequencies follow the ")" 
            'so we need to split the received data on the ")"
            For j = 0 To SystemTable.Length - 1
                ' SystemTable rows are COMMA-separated. Column 1 holds the station text as
                ' MultiPSK writes it, and column 2 is tried only as a fallback. Matching is
                ' case-insensitive and the first row that matches wins.
                GroundStationNameAndFrequencies = Split(SystemTable(j), COMMA)       'get the groundstation name and search for it in the received string
                If InStr(UCase(inArray(inIndex)), UCase(GroundStationNameAndFrequencies(1))) > 0 Then
                    GroundStationText = GroundStationNameAndFrequencies(1)     'save the ground station text as used in MultiPSK
                    LoopToNextLine = True
                    Exit For
                End If
            Next
            If Not LoopToNextLine Then
                'as a fall back we try to extract the ground station name from the other name column of the system table
                For j = 0 To SystemTable.Length - 1
                    GroundStationNameAndFrequencies = Split(SystemTable(j), COMMA)       'get the groundstation name and search for it in the received string
                    If InStr(UCase(inArray(inIndex)), UCase(GroundStationNameAndFrequencies(2))) > 0 Then
                        ' Even when the match is on column 2, the column 1 text is kept, so
                        ' ValidateAndConvertGroundStationName always receives the column 1
                        ' spelling.
                        GroundStationText = GroundStationNameAndFrequencies(1)     'save the ground station text as used in MultiPSK
                        LoopToNextLine = True
                        Exit For
                    End If
                Next
            End If

            If Len(GroundStationText) = 0 Then
                'no ground station name found. 
                If LogBadDataMultiPSK Then
                    SyncLock MainModule.SyncLocks.WriteToBadDataFileDatalock
                        MainModule.WriteToBadDataOutputFile("ExtractMultiPSKGroundStationNameAndFrequencies - No Ground Station in " & inArray(inIndex) & " " & vbCrLf & inMessageWithCRLF, False)
                    End SyncLock
                End If
                outGroundStationName = ""
                Exit Sub
            End If

            outGroundStationName = ValidateAndConvertGroundStationName(GroundStationText, inArray, MULTIPSKTEXT)     'save the ground station name
            If Len(SquitterGroundStationName) = 0 Then SquitterGroundStationName = outGroundStationName
            If Len(outGroundStationName) = 0 Then
                'errors already logged
                Exit Sub
            End If

            ' Arrays are passed by reference, so this trimmed text also replaces the line in
            ' the caller's SplitArray.
            inArray(inIndex) = Trim(inArray(inIndex))
            ' Frequencies follow the first ")". With no ")", InStr gives 0 and the whole line
            ' is split. For example, " 8825.0 kHz 11396.0 kHz" splits into " 8825.0", "
            ' 11396.0" and a trailing piece that the loops below ignore.
            StartPosition = InStr(inArray(inIndex), ")")
            GroundStationNameAndFrequencies = Split(Mid(inArray(inIndex), StartPosition + 1), MULTIPSKKHZTEXT)       '  save the Frequencies
            Try
                For j = 0 To GroundStationNameAndFrequencies.Length - 2
                    Try
                        ' Every ".0" in the value is removed before trimming, so " 8825.0"
                        ' becomes "8825".
                        GroundStationNameAndFrequencies(j) = Trim(Replace(GroundStationNameAndFrequencies(j), DECIMALZERO, ""))     'remove decimal stuff

                        If Len(GroundStationNameAndFrequencies(j)) < 4 Or Len(GroundStationNameAndFrequencies(j)) > 5 Then        'less than 4 or greater than 5 digits is not valid
                            If LogBadDataMultiPSK Then
                                SyncLock MainModule.SyncLocks.WriteToBadDataFileDatalock
                                    MainModule.WriteToBadDataOutputFile(MULTIPSKTEXT & " - Invalid frequency " & GroundStationNameAndFrequencies(j) & " in " & outGroundStationName & vbCrLf & vbCrLf & SystemTableMessage, False)
                                End SyncLock
                            End If
                            outFrequencies = Nothing
                            Exit Sub
                        End If
                        Try

                            ' The row is found here by the validated name, not the column 1
                            ' text used above. The first row containing that name decides, and
                            ' a frequency passes if its digits appear anywhere in the row.
                            For k = 0 To SystemTable.Length - 1
                                Try
                                    If InStr(SystemTable(k), outGroundStationName) > 0 Then      'if the name of a valid groundstation is found in the received data
                                        If InStr(SystemTable(k), GroundStationNameAndFrequencies(j)) = 0 Then     'if the frequency is NOT in the groundstation line in the system table, then....
                                            If LogBadDataMultiPSK Then
                                                SyncLock MainModule.SyncLocks.WriteToBadDataFileDatalock
                                                    MainModule.WriteToBadDataOutputFile(MULTIPSKTEXT & " Incorrect frequency " & GroundStationNameAndFrequencies(j) & " assigned to " & outGroundStationName & vbCrLf & vbCrLf & "System table = " & SystemTable(k) & vbCrLf & vbCrLf & SystemTableMessage, False)
                                                End SyncLock
                                            End If
                                            FoundInvalidFrequency = True
                                        End If
                                        Exit For
                                    End If
                                Catch ex As Exception
                                    If LogBadDataMultiPSK Then
                                        SyncLock MainModule.SyncLocks.WriteToBadDataFileDatalock
                                            MainModule.WriteToBadDataOutputFile("ExtractMultiPSKGroundStationNameAndFrequencies - Error1 - SplitArray.length=" & GroundStationNameAndFrequencies.Length & " i= " & j & " SplitArray(i)=" & GroundStationNameAndFrequencies(j) & " SystemTable(j)=" & SystemTable(k) & vbCrLf & ex.Message & vbCrLf & inMessageWithCRLF, False)
                                        End SyncLock
                                    End If
                                    Exit Sub
                                End Try
                            Next

                        Catch ex As Exception
                            If LogBadDataMultiPSK Then
                                SyncLock MainModule.SyncLocks.WriteToBadDataFileDatalock
                                    MainModule.WriteToBadDataOutputFile("ExtractMultiPSKGroundStationNameAndFrequencies - Error2 - SplitArray.length=" & GroundStationNameAndFrequencies.Length & " i= " & j & " SplitArray(i)=" & GroundStationNameAndFrequencies(j) & vbCrLf & ex.Message & vbCrLf & inMessageWithCRLF, False)
                                End SyncLock
                            End If
                            Exit Sub
                        End Try

                    Catch ex As Exception
                        If LogBadDataMultiPSK Then
                            SyncLock MainModule.SyncLocks.WriteToBadDataFileDatalock
                                MainModule.WriteToBadDataOutputFile("ExtractMultiPSKGroundStationNameAndFrequencies - Error3 - SplitArray.length=" & GroundStationNameAndFrequencies.Length & " i= " & j & " SplitArray(i)=" & GroundStationNameAndFrequencies(j) & vbCrLf & ex.Message & vbCrLf & inMessageWithCRLF, False)
                            End SyncLock
                        End If
                        Exit Sub
                    End Try

                Next
            Catch ex As Exception
                If LogBadDataMultiPSK Then
                    SyncLock MainModule.SyncLocks.WriteToBadDataFileDatalock
                        MainModule.WriteToBadDataOutputFile("ExtractMultiPSKGroundStationNameAndFrequencies - Error4 - SplitArray.length=" & GroundStationNameAndFrequencies.Length & vbCrLf & ex.Message & vbCrLf & inMessageWithCRLF, False)
                    End SyncLock
                End If
                Exit Sub
            End Try

            If FoundInvalidFrequency Then

                'at least one frequency was invalid so can't process this reception.
                outFrequencies = Nothing
                If FeedSystemTableVersion > SystemTableVersionNumber Then
                    If FeedSystemTableVersion = SystemTableVersionNumber + 1 Then
                        SystemTableMessage = "Received from " & SquitterGroundStationName & " using " & MULTIPSKTEXT & Chr(RS) & FeedSystemTableVersion & Chr(RS) & inMessageWithCRLF
                        ReadHFDLActiveFrequenciesDataBackgroundWorker.ReportProgress(99, SystemTableMessage)
                    End If
                End If
                Exit Sub
            End If

            'all frequencies are ok for this ground station
            'If the feed system table version is the next version then we will show it in the notification dialog box 
            If FeedSystemTableVersion > SystemTableVersionNumber Then
                If FeedSystemTableVersion = SystemTableVersionNumber + 1 Then
                    SystemTableMessage = "Received from " & SquitterGroundStationName & " using " & MULTIPSKTEXT & Chr(RS) & FeedSystemTableVersion & Chr(RS) & inMessageWithCRLF
                    ReadHFDLActiveFrequenciesDataBackgroundWorker.ReportProgress(99, SystemTableMessage)
                End If
            End If

            ' Copies all pieces except the one after the last " kHz", then reverses them. If
            ' there is only one piece, the bound is -1 and an empty array results.
            ReDim Frequencies(GroundStationNameAndFrequencies.Length - 2)   'get the 'real' frequencies in forward order and then reverse the order
            Try
                For i = 0 To GroundStationNameAndFrequencies.Length - 2
                    Frequencies(i) = GroundStationNameAndFrequencies(i)
                Next
                ReverseFrequencyOrder(Frequencies, outFrequencies)
            Catch ex As Exception
                If LogBadDataMultiPSK Then
                    SyncLock MainModule.SyncLocks.WriteToBadDataFileDatalock
                        MainModule.WriteToBadDataOutputFile("ExtractMultiPSKGroundStationNameAndFrequencies - Error5 - SplitArray.length=" & GroundStationNameAndFrequencies.Length & " Frequencies.length=" & Frequencies.Length & vbCrLf & ex.Message & vbCrLf & inMessageWithCRLF, False)
                    End SyncLock
                End If
                Exit Sub
            End Try

        Catch ex As Exception
            If LogBadDataMultiPSK Then
                SyncLock MainModule.SyncLocks.WriteToBadDataFileDatalock
                    MainModule.WriteToBadDataOutputFile("ExtractMultiPSKGroundStationNameAndFrequencies - Error - " & ex.Message & vbCrLf & inMessageWithCRLF, False)
                End SyncLock
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Parses one AVALMUFHEADER group. A bad date format or an unlisted language is logged, but
    ''' the header is still returned.
    ''' </summary>
    Private Function ExtractAVALMUFHeader(inStr As String) As AVALHeaderStructure
        Dim Templine() As String = {}
        Dim tempAVAL As New AVALHeaderStructure
        Dim languageIndexFound As Boolean = False

        Try
            ' Fields are ChrW(US)-separated and read by fixed position 0 to 9. If an element
            ' is missing, the catch below logs and falls through to Return tempAVAL, so the
            ' caller gets only the fields read before the failure.
            Templine = Split(inStr, ChrW(US))
            tempAVAL.AVALText = UCase(Templine(0))
            tempAVAL.ApplicationNameAndVersion = Templine(1)
            tempAVAL.DateAndTime = DateTime.ParseExact(Left(Templine(2), 14), APPDATEANDTIMEFORMATNOCOLON, CultureInfo.InvariantCulture)
            tempAVAL.MACAddress = Templine(3)
            tempAVAL.NameId = Templine(4)
            tempAVAL.DisplayFeedNo = Templine(5)
            tempAVAL.Mode = UCase(Templine(6))
            tempAVAL.Frequency = Templine(7)
            tempAVAL.DateFormat = Templine(8)                               'the ninth element is dateformat
            ' A recognised format is replaced by the constant's exact case, so the parse
            ' pattern built from it has the expected case. Any other value is logged and kept
            ' unchanged.
            If UCase(tempAVAL.DateFormat) = UCase(MULTIPSKDATEFORMATUK) Then
                tempAVAL.DateFormat = MULTIPSKDATEFORMATUK
            ElseIf UCase(tempAVAL.DateFormat) = UCase(MULTIPSKDATEFORMATUS) Then
                tempAVAL.DateFormat = MULTIPSKDATEFORMATUS
            Else
                If LogBadDataMultiPSK Then
                    SyncLock MainModule.SyncLocks.WriteToBadDataFileDatalock
                        MainModule.WriteToBadDataOutputFile("ExtractAVALMUFHeader" & " DateFormat " & inStr, False)
                    End SyncLock
                End If
            End If
            ' Appending "yy" widens the year to four digits, for example "dd/MM/yy" to
            ' "dd/MM/yyyy". This also happens when the format was not recognised and was kept
            ' as sent.
            tempAVAL.DateFormat &= "yy"         'extend the year in the date format to four digits

            ' The comparison is exact and case-sensitive. If no language matches,
            ' LanguageIndex stays 0 and the message is still processed.
            For j = 0 To MultiPSKLanguages.Length - 1
                If Templine(9) = MultiPSKLanguages(j) Then
                    tempAVAL.LanguageIndex = j      'as the language name is not guaranteed to stay the same for each language version, we will use the language index to identify language name
                    languageIndexFound = True       'indicates that the language index is in the allowed range. if not set then message contains an unregistered language
                    Exit For
                End If
            Next
            If Not languageIndexFound Then
                If LogBadDataMultiPSK Then
                    SyncLock MainModule.SyncLocks.WriteToBadDataFileDatalock
                        MainModule.WriteToBadDataOutputFile("ExtractAVALMUFHeader" & " Language " & inStr, False)
                    End SyncLock
                End If
            End If

            ' Returning Nothing from a function typed as a Structure gives a default
            ' AVALHeaderStructure with every field empty. Its Mode then fails the HFDL test in
            ' ProcessMultiPSKMessage, and the message is dropped there without a further log.
            If UCase(tempAVAL.AVALText) <> AVALMUFHEADERTEXT Then
                If LogBadDataMultiPSK Then
                    SyncLock MainModule.SyncLocks.WriteToBadDataFileDatalock
                        MainModule.WriteToBadDataOutputFile("ExtractAVALMUFHeader" & " Error1 " & inStr, False)
                    End SyncLock
                End If
                Return Nothing
            End If

        Catch ex As Exception
            SyncLock MainModule.SyncLocks.WriteToBadDataFileDatalock
                MainModule.WriteToBadDataOutputFile("ExtractAVALMUFHeader" & " - Error - " & ex.Message & vbCrLf & inStr, False)
            End SyncLock
        End Try

        Return tempAVAL

    End Function

    ''' <summary>
    ''' Returns the text before the first DOT, without rounding. Text without DOT is returned
    ''' unchanged.
    ''' </summary>
    Private Function RemoveDecimalValue(inValue As String) As String
        Dim decimalValuePosition As Integer

        decimalValuePosition = InStr(inValue, DOT)
        If decimalValuePosition > 0 Then
            Return Left(inValue, decimalValuePosition - 1)
        Else
            Return inValue
        End If
    End Function

    ''' <summary>
    ''' Fills a new array in reverse order and leaves the input array unchanged. Empty input
    ''' gives an empty array.
    ''' </summary>
    Private Sub ReverseFrequencyOrder(inFrequencies() As String, ByRef outFrequencies() As String)
        Dim Pointer As Integer

        ReDim outFrequencies(inFrequencies.Length - 1)
        Pointer = 0
        For i = inFrequencies.Length - 1 To 0 Step -1
            outFrequencies(Pointer) = inFrequencies(i)
            Pointer += 1
        Next

    End Sub

    ''' <summary>
    ''' Case-insensitive lookup that returns the spelling stored in GroundStationArray. "" means
    ''' the name is unknown.
    ''' </summary>
    Private Function ValidateAndConvertGroundStationName(inGroundStationName As String, inArray() As String, Source As String) As String

        Try
            ' The first matching entry wins.
            For k = 0 To GroundStationArray.Length - 1
                If UCase(inGroundStationName) = UCase(GroundStationArray(k).GroundStationName) Then
                    Return GroundStationArray(k).GroundStationName   'if groundstation is valid then return the value from the array. array contains correct case
                End If
            Next
            ' Unknown names are always logged, whatever the LogBadData flags are. inArray is
            ' used only to build the log text.
            SyncLock MainModule.SyncLocks.WriteToBadDataFileDatalock
                Dim tempMessage As String = ""
                For i = 0 To inArray.Length - 1
                    tempMessage = tempMessage & inArray(i) & vbCrLf
                Next
                WriteToBadDataOutputFile("ValidateAndConvertGroundStationName - " & Source & " Error - Ground Station name " & inGroundStationName & " not found." & vbCrLf & vbCrLf & tempMessage, False)
            End SyncLock

        Catch ex As Exception
            SyncLock MainModule.SyncLocks.WriteToBadDataFileDatalock
                WriteToBadDataOutputFile("ValidateAndConvertGroundStationName - Error - " & ex.Message & vbCrLf & inGroundStationName, False)
            End SyncLock
        End Try

        Return ""

    End Function

End Module
