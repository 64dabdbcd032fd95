' Reads an HFDL ground station system table into module-wide arrays, reads a ground station time
' zone list, and builds a text report of each station's local time. LoadHFDLSystemTable reads the
' file and works out which of two text layouts it uses. It turns each station into a comma-joined
' record in SystemTable, then derives GroundStationArray (id and name) from those records.
' LoadGroundStationTimeZones fills HFDLGroundStationTimeZones, which must be loaded before
' CalculateGroundStationsLocalTimes can write GroundStationLocalTimes. Malformed versions, ids or
' locations show a message box and end the program, while caught exceptions go to ErrorDisplay.
Imports System.Text
Imports System.IO
Module HFDLSystemTableModule

    ''' <summary>
    ''' Reads the whole file into trimmed lines, then parses those lines with one of two parsers,
    ''' chosen by a latitude marker text. Either parser leaves SystemTable holding one record per
    ''' station, shaped "id,NamePart,NamePart,freq,freq,...". The last step splits each record into
    ''' GroundStationArray.
    ''' </summary>
    Public Sub LoadHFDLSystemTable(SystemTableFilename As String)
        Try

            Dim VersionLine As Boolean = False
            Dim SystemTableVersion As String = ""
            Dim VersionFound As Boolean = False
            ' ShortValue is an Int16 that holds both InStr positions and converted station ids.
            ' Assigning an id outside -32768..32767 throws an overflow, which the enclosing Catch
            ' reports.
            Dim ShortValue As Int16 = 0
            Dim GroundStationId As String = ""
            Dim GroundStationData As String = ""
            Dim GroundStationFrequencies As String = ""
            Dim GroundStationIndex As Integer = 0
            Dim ErrorString As String = ""
            Dim ValueStrings() As String = {}

            ' The line count fixes the array size. If the reader returns more lines than were
            ' counted, the write past the end throws and is reported below. If it returns fewer,
            ' the remaining entries stay Nothing.
            Dim LinesOfTextInFileLoaded As Integer = CountLinesInFile(SystemTableFilename)
            Dim SystemTableLines(LinesOfTextInFileLoaded - 1) As Object
            Dim SystemTableReader As StreamReader = New StreamReader(SystemTableFilename, System.Text.Encoding.Default)
            ' The station count is reset on every load, but only the PC layout branch below
            ' increments it.
            NUMBEROFGROUNDSTATIONS = 0

            Dim i As Integer = 0
            Try
                Do While SystemTableReader.EndOfStream = False
                    ' Each line is trimmed here, so the Left/prefix tests below match even when
                    ' the file indents its lines.
                    SystemTableLines(i) = Trim(SystemTableReader.ReadLine)
                    i = i + 1

                Loop
                SystemTableReader.Close()

            Catch ex As Exception
                Dim ErrorSource As String = ""
                ErrorSource = "Error |LoadHFDLSystemTable - Error 1"
                ErrorDisplay.SetErrorMessage(ex.Message)
                ErrorDisplay.SetErrorValues(ErrorSource)
                ErrorDisplay.SetOriginatingCode("LoadHFDLSystemTable")
                ErrorDisplay.ProcessErrorMessage(True, "", True)
            End Try

            ErrorString = ""
            ' Dumps the raw lines under the shared debug lock, so this output does not interleave
            ' with other writers holding the same lock.
            If DebugSystemTable Then
                For i = 0 To SystemTableLines.Length - 1
                    ErrorString += SystemTableLines(i) & vbCrLf
                Next
                SyncLock SyncLocks.WriteToDebugDataFileDatalock
                    WriteToDebugOutputFile("SystemTable used = " & SystemTableFilename, False)
                    WriteToDebugOutputFile(ErrorString, False)
                End SyncLock
            End If

            ErrorString = ""
            Dim IsPC_HFDLSystemTable As Boolean = False
            Try
                ' The first line that contains either latitude marker decides the layout. If
                ' neither marker appears, the flag stays False and the file is parsed as the dump
                ' layout.
                For i = 0 To SystemTableLines.Length - 1
                    If InStr(SystemTableLines(i), SYSTEMTABLEPCHFDLLATITUDETEXT) > 0 Then
                        IsPC_HFDLSystemTable = True
                        Exit For
                    ElseIf InStr(SystemTableLines(i), SYSTEMTABLEDUMPHFDLLATITUDETEXT) > 0 Then
                        IsPC_HFDLSystemTable = False
                        Exit For
                    End If
                Next
            Catch ex As Exception
                Dim ErrorSource As String = ""
                ErrorSource = "Error |LoadHFDLSystemTable - Error 1"
                ErrorDisplay.SetErrorMessage(ex.Message)
                ErrorDisplay.SetErrorValues(ErrorSource)
                ErrorDisplay.SetOriginatingCode("LoadHFDLSystemTable")
                ErrorDisplay.ProcessErrorMessage(True, "", True)
            End Try

            If IsPC_HFDLSystemTable Then

                Try
                    Try
                        Dim iLoop As Integer = 0
                        ' Every line starting with the version prefix is checked, so the last
                        ' numeric one sets SystemTableVersionNumber. A non-numeric value ends the
                        ' program at once.
                        For iLoop = 0 To LinesOfTextInFileLoaded - 1
                            If Left(SystemTableLines(iLoop), Len(SYSTEMTABLEPCHFDLVERSIONTEXT)) = SYSTEMTABLEPCHFDLVERSIONTEXT Then
                                SystemTableVersion = Trim(Mid(SystemTableLines(iLoop), Len(SYSTEMTABLEPCHFDLVERSIONTEXT) + 1))
                                If IsNumeric(SystemTableVersion) Then
                                    SystemTableVersionNumber = SystemTableVersion
                                    VersionLine = True
                                Else
                                    ErrorString = "System Table Version '" & SystemTableVersion & "' not numeric in '" & SystemTableFilename & "'" _
                                      & vbCrLf & "Fatal Error. HFDLActiveFrequencies will terminate"
                                    MsgBox(ErrorString, MsgBoxStyle.Critical, APPLICATIONNAMEANDVERSION)
                                    End
                                End If
                                VersionLine = True
                            End If
                        Next
                        ' A file with no version line at all is fatal.
                        If Not VersionLine Then
                            ErrorString = "No System Table Version found in '" & SystemTableFilename & "'" _
                                  & vbCrLf & "Fatal Error. HFDLActiveFrequencies will terminate"
                            MsgBox(ErrorString, MsgBoxStyle.Critical, APPLICATIONNAMEANDVERSION)
                            End
                        End If

                    Catch ex As Exception
                        Dim ErrorSource As String = ""
                        ErrorSource = "Error |Load PC-HFDLSystemTable - Error 2"
                        ErrorDisplay.SetErrorMessage(ex.Message)
                        ErrorDisplay.SetErrorValues(ErrorSource)
                        ErrorDisplay.SetOriginatingCode("LoadHFDLSystemTable")
                        ErrorDisplay.ProcessErrorMessage(True, "", True)
                    End Try

                    Try
                        Dim iLoop As Integer = 0
                        ' This counting pass runs before any record is built, so SystemTable can
                        ' be sized exactly. Lines whose id is empty after the prefix are not
                        ' counted. A non-numeric id ends the program.
                        For iLoop = 0 To LinesOfTextInFileLoaded - 1
                            If Left(SystemTableLines(iLoop), Len("Ground Station ID ")) = "Ground Station ID " Then
                                GroundStationId = Trim(Mid(SystemTableLines(iLoop), Len("Ground Station ID ") + 1))
                                If Len(GroundStationId) > 0 Then
                                    If IsNumeric(GroundStationId) Then
                                        ' The value itself is not kept. The assignment only makes
                                        ' an out-of-range id throw before it is counted.
                                        ShortValue = GroundStationId
                                        NUMBEROFGROUNDSTATIONS = NUMBEROFGROUNDSTATIONS + 1
                                    Else
                                        ErrorString = "Ground Station Id '" & GroundStationId & "' is not numeric in '" & SystemTableFilename & "'" _
                                         & vbCrLf & "Fatal Error. HFDLActiveFrequencies will terminate"
                                        MsgBox(ErrorString, MsgBoxStyle.Critical, APPLICATIONNAMEANDVERSION)
                                        End
                                    End If
                                End If
                            End If
                        Next
                    Catch ex As Exception
                        Dim ErrorSource As String = ""
                        ErrorSource = "Error. LoadPC-HFDLSystemTable - Error 3"
                        ErrorDisplay.SetErrorMessage(ex.Message)
                        ErrorDisplay.SetErrorValues(ErrorSource)
                        ErrorDisplay.SetOriginatingCode("LoadHFDLSystemTable")
                        ErrorDisplay.ProcessErrorMessage(True, "", True)
                    End Try

                Catch ex As Exception
                    Dim ErrorSource As String = ""
                    ErrorSource = "Error |Load PC-HFDLSystemTable - Error 4"
                    ErrorDisplay.SetErrorMessage(ex.Message)
                    ErrorDisplay.SetErrorValues(ErrorSource)
                    ErrorDisplay.SetOriginatingCode("LoadHFDLSystemTable")
                    ErrorDisplay.ProcessErrorMessage(True, "", True)
                End Try

                Try
                    ' One slot is allocated per counted station. The index starts at -1, so the
                    ' first increment stores into slot 0.
                    ReDim SystemTable(NUMBEROFGROUNDSTATIONS - 1)
                    GroundStationIndex = -1


                    Dim iLoop As Integer
                    ' iLoop is advanced inside the body to consume each station's block of lines.
                    ' Next then adds one more before the following test.
                    For iLoop = 0 To LinesOfTextInFileLoaded - 1
                        Try
                            If Left(SystemTableLines(iLoop), Len("Ground Station ID ")) = "Ground Station ID " Then
                                Try
                                    ' Each record starts with the id text and a comma, for example
                                    ' "5,".
                                    GroundStationData = Trim(Mid(SystemTableLines(iLoop), Len("Ground Station ID ") + 1)) & ","
                                    iLoop = iLoop + 1
                                    ' The line right after the id line holds the location, split
                                    ' at its first hyphen into two proper-cased parts. For
                                    ' example, "ALPHA - BETA" appends "Alpha,Beta,". A line with
                                    ' no hyphen is fatal.
                                    ShortValue = InStr(SystemTableLines(iLoop), "-")
                                    If ShortValue > 0 Then
                                        GroundStationData = GroundStationData & StrConv(Trim(Left(SystemTableLines(iLoop), ShortValue - 1)), VbStrConv.ProperCase) & ","
                                        GroundStationData = GroundStationData & StrConv(Trim(Mid(SystemTableLines(iLoop), ShortValue + 1)), VbStrConv.ProperCase) & ","
                                    Else
                                        ErrorString = "Station State/Country not found in " & SystemTableLines(iLoop) & "' in '" & SystemTableFilename & "'"
                                        ErrorString += vbCrLf & "Fatal Error. HFDLActiveFrequencies will terminate"
                                        MsgBox(ErrorString, MsgBoxStyle.Critical, APPLICATIONNAMEANDVERSION)
                                        End
                                    End If
                                    ' A fixed offset of five lines past the location line is where
                                    ' the Frequency lines must begin. A layout with more or fewer
                                    ' lines between them would not find them.
                                    iLoop = iLoop + 5
                                    ' The bound check stops the scan at the end of the file. The
                                    ' run ends at the first line without the "Frequency " prefix.
                                    Do While iLoop < LinesOfTextInFileLoaded AndAlso Left(SystemTableLines(iLoop), Len("Frequency ")) = "Frequency "
                                        ShortValue = InStr(SystemTableLines(iLoop), " Hz")
                                        ' Eight characters are taken after the prefix, and the
                                        ' last three are then dropped. For example, "Frequency
                                        ' 21934000 Hz" gives "21934000" and then "21934".
                                        Dim Frequency As String = Trim(Mid(SystemTableLines(iLoop), Len("Frequency ") + 1, 8))
                                        GroundStationData = GroundStationData & Left(Frequency, Len(Frequency) - 3) & ","
                                        iLoop = iLoop + 1
                                    Loop
                                    GroundStationIndex = GroundStationIndex + 1
                                    ' Dropping the final comma leaves a record such as
                                    ' "5,Alpha,Beta,21934,17919".
                                    SystemTable(GroundStationIndex) = Left(GroundStationData, Len(GroundStationData) - 1)
                                Catch ex As Exception
                                    ' A failure inside one station block is reported here, and the
                                    ' outer loop goes on with the next line.
                                    Dim ErrorSource As String = ""
                                    ErrorSource = "Error |Load PC-HFDLSystemTable - Error 5"
                                    ErrorDisplay.SetErrorMessage(ex.Message)
                                    ErrorDisplay.SetErrorValues(ErrorSource)
                                    ErrorDisplay.SetOriginatingCode("LoadHFDLSystemTable")
                                    ErrorDisplay.ProcessErrorMessage(True, "", True)
                                End Try
                            End If
                        Catch ex As Exception
                            Dim ErrorSource As String = ""
                            ErrorSource = "Error |Load PC-HFDLSystemTable - Error 6"
                            ErrorDisplay.SetErrorMessage(ex.Message)
                            ErrorDisplay.SetErrorValues(ErrorSource)
                            ErrorDisplay.SetOriginatingCode("LoadHFDLSystemTable")
                            ErrorDisplay.ProcessErrorMessage(True, "", True)
                        End Try
                    Next
                Catch ex As Exception
                    Dim ErrorSource As String = ""
                    ErrorSource = "Error |Load PC-HFDLSystemTable - Error 7"
                    ErrorDisplay.SetErrorMessage(ex.Message)
                    ErrorDisplay.SetErrorValues(ErrorSource)
                    ErrorDisplay.SetOriginatingCode("LoadHFDLSystemTable")
                    ErrorDisplay.ProcessErrorMessage(True, "", True)
                End Try

            Else
                Try

                    Dim iLoop As Integer = 0
                    For iLoop = 0 To LinesOfTextInFileLoaded - 1
                        ' In the dump layout, values end with a semicolon. One trailing semicolon
                        ' is removed from each line before any prefix or value is parsed.
                        If Right(SystemTableLines(iLoop), 1) = ";" Then
                            SystemTableLines(iLoop) = Left(SystemTableLines(iLoop), Len(SystemTableLines(iLoop)) - 1)
                        End If
                    Next
                    ' The same version rules apply as in the PC layout: the last numeric match
                    ' wins, and a non-numeric or missing version is fatal.
                    For iLoop = 0 To LinesOfTextInFileLoaded - 1
                        If Left(SystemTableLines(iLoop), Len(SYSTEMTABLEDUMPHFDLVERSIONTEXT)) = SYSTEMTABLEDUMPHFDLVERSIONTEXT Then
                            SystemTableVersion = Trim(Mid(SystemTableLines(iLoop), Len(SYSTEMTABLEDUMPHFDLVERSIONTEXT) + 1))
                            If IsNumeric(SystemTableVersion) Then
                                SystemTableVersionNumber = SystemTableVersion
                                VersionFound = True
                            Else
                                ErrorString = "System Table Version '" & SystemTableVersion & "' not numeric in '" & SystemTableFilename & "'" _
                                                 & vbCrLf & "Fatal Error. HFDLActiveFrequencies will terminate"
                                MsgBox(ErrorString, MsgBoxStyle.Critical, APPLICATIONNAMEANDVERSION)
                                End
                            End If
                        End If
                    Next
                    If Not VersionFound Then
                        ErrorString = "No System Table Version found in '" & SystemTableFilename & "'" _
                                                            & vbCrLf & "Fatal Error. HFDLActiveFrequencies will terminate"
                        MsgBox(ErrorString, MsgBoxStyle.Critical, APPLICATIONNAMEANDVERSION)
                        End
                    End If
                Catch ex As Exception
                    Dim ErrorSource As String = ""
                    ErrorSource = "Error |Load dumpHFDLSystemTable - Error 2"
                    ErrorDisplay.SetErrorMessage(ex.Message)
                    ErrorDisplay.SetErrorValues(ErrorSource)
                    ErrorDisplay.SetOriginatingCode("LoadHFDLSystemTable")
                    ErrorDisplay.ProcessErrorMessage(True, "", True)
                End Try

                Try
                    ' The table starts empty and grows by one for each valid id line, so this
                    ' layout needs no counting pass.
                    ReDim SystemTable(-1)
                    For iLoop = 0 To LinesOfTextInFileLoaded - 1
                        Try
                            ' "id = " may appear anywhere in the line. Everything after it,
                            ' trimmed, is taken as the id.
                            If InStr(SystemTableLines(iLoop), "id = ") > 0 Then
                                ShortValue = InStr(SystemTableLines(iLoop), "id = ")
                                GroundStationId = Trim(Mid(SystemTableLines(iLoop), ShortValue + Len("id = ")))
                                Try
                                    If Len(GroundStationId) > 0 Then
                                        If IsNumeric(GroundStationId) Then
                                            ' The Int16 assignment throws for ids out of range
                                            ' before the array grows, and the Catch below reports
                                            ' it.
                                            ShortValue = GroundStationId
                                        Else
                                            ErrorString = "Ground Station Id '" & GroundStationId & "' is not numeric in '" & SystemTableFilename & "'" _
                                                & vbCrLf & "Fatal Error. HFDLActiveFrequencies will terminate"
                                            MsgBox(ErrorString, MsgBoxStyle.Critical, APPLICATIONNAMEANDVERSION)
                                            End
                                        End If
                                        ' Grows the table by one and starts the new record as
                                        ' "id,".
                                        ReDim Preserve SystemTable(SystemTable.Length)
                                        SystemTable(SystemTable.Length - 1) = GroundStationId & ","
                                        GroundStationFrequencies = ""
                                        ' Only the id line and the four lines after it are
                                        ' searched for the frequencies and the name. Fields
                                        ' outside that window are ignored for this station.
                                        For k = iLoop To iLoop + 4
                                            Try
                                                If Left(SystemTableLines(k), Len("frequencies = ")) = "frequencies = " Then
                                                    ' The value is taken from one character past the
                                                    ' prefix, and the last two characters are dropped.
                                                    ' For example, "frequencies = ( 8912.0, 10081.0 )"
                                                    ' becomes " 8912.0, 10081.0". Splitting and trimming
                                                    ' that gives "8912.0,10081.0,".
                                                    Dim WorkString As String = Mid(SystemTableLines(k), Len("frequencies = ") + 2)
                                                    ValueStrings = Split(Left(WorkString, Len(WorkString) - 2), ",")
                                                    GroundStationFrequencies = ""
                                                    For i = 0 To ValueStrings.Length - 1
                                                        GroundStationFrequencies = GroundStationFrequencies & Trim(ValueStrings(i)) & ","
                                                    Next
                                                    ' Replace strips every ".0" in the string, which
                                                    ' turns "8912.0,10081.0," into "8912,10081,". The
                                                    ' next line then removes the trailing comma.
                                                    GroundStationFrequencies = Replace(GroundStationFrequencies, ".0", "")
                                                    GroundStationFrequencies = Left(GroundStationFrequencies, Len(GroundStationFrequencies) - 1)
                                                End If
                                            Catch ex As Exception
                                                Dim ErrorSource As String = ""
                                                ErrorSource = "Error |Load dumpHFDLSystemTable - Error 3"
                                                ErrorDisplay.SetErrorMessage(ex.Message)
                                                ErrorDisplay.SetErrorValues(ErrorSource)
                                                ErrorDisplay.SetOriginatingCode("LoadHFDLSystemTable")
                                                ErrorDisplay.ProcessErrorMessage(True, "", True)
                                            End Try
                                            Try
                                                ' Either separator form is accepted. One character
                                                ' after the separator is skipped, such as an opening
                                                ' quote. When both forms are present, the "name: "
                                                ' match is applied second and wins.
                                                If InStr(SystemTableLines(k), "name = ") > 0 _
                                                        Or InStr(SystemTableLines(k), "name: ") > 0 Then
                                                    If InStr(SystemTableLines(k), "name = ") > 0 Then
                                                        ShortValue = InStr(SystemTableLines(k), "name = ")
                                                        GroundStationData = Mid(SystemTableLines(k), ShortValue + Len("name = ") + 1)
                                                    End If
                                                    If InStr(SystemTableLines(k), "name: ") > 0 Then
                                                        ShortValue = InStr(SystemTableLines(k), "name: ")
                                                        GroundStationData = Mid(SystemTableLines(k), ShortValue + Len("name: ") + 1)
                                                    End If
                                                    ShortValue = InStr(GroundStationData, ",")
                                                    If ShortValue > 0 Then
                                                        ' The closing quote is removed before the split. For
                                                        ' example, `"Alpha, Beta"` after the skipped quote
                                                        ' becomes "Alpha, Beta", which is split at comma
                                                        ' position 6.
                                                        If Right(GroundStationData, 1) = """" Then
                                                            GroundStationData = Left(GroundStationData, Len(GroundStationData) - 1)
                                                        End If
                                                        ' The text before and after the first comma is
                                                        ' proper-cased and appended, each part followed by a
                                                        ' comma. This gives "5,Alpha,Beta," so far.
                                                        SystemTable(SystemTable.Length - 1) += StrConv(Trim(Left(GroundStationData, ShortValue - 1)), VbStrConv.ProperCase) & ","
                                                        SystemTable(SystemTable.Length - 1) += StrConv(Trim(Mid(GroundStationData, ShortValue + 1)), VbStrConv.ProperCase) & ","
                                                    Else
                                                        ' A name with no comma cannot be split into two
                                                        ' parts, so it is fatal.
                                                        ErrorString = "Station State/Country not found in " & SystemTableLines(k) & "' in '" & SystemTableFilename & "'"
                                                        ErrorString += vbCrLf & "Fatal Error. HFDLActiveFrequencies will terminate"
                                                        MsgBox(ErrorString, MsgBoxStyle.Critical, APPLICATIONNAMEANDVERSION)
                                                        End
                                                    End If
                                                End If
                                            Catch ex As Exception
                                                Dim ErrorSource As String = ""
                                                ErrorSource = "Error |Load dumpHFDLSystemTable - Error 4"
                                                ErrorDisplay.SetErrorMessage(ex.Message)
                                                ErrorDisplay.SetErrorValues(ErrorSource)
                                                ErrorDisplay.SetOriginatingCode("LoadHFDLSystemTable")
                                                ErrorDisplay.ProcessErrorMessage(True, "", True)
                                            End Try
                                        Next
                                    End If
                                Catch ex As Exception
                                    Dim ErrorSource As String = ""
                                    ErrorSource = "Error |Load dumpHFDLSystemTable - Error 5"
                                    ErrorDisplay.SetErrorMessage(ex.Message)
                                    ErrorDisplay.SetErrorValues(ErrorSource)
                                    ErrorDisplay.SetOriginatingCode("LoadHFDLSystemTable")
                                    ErrorDisplay.ProcessErrorMessage(True, "", True)
                                End Try
                                ' The frequencies are appended last, after the name parts whose
                                ' trailing comma already separates them. This gives
                                ' "5,Alpha,Beta,8912,10081" whatever order the fields had in the
                                ' window.
                                SystemTable(SystemTable.Length - 1) += GroundStationFrequencies
                            End If
                        Catch ex As Exception
                            Dim ErrorSource As String = ""
                            ErrorSource = "Error |Load dumpHFDLSystemTable - Error 6"
                            ErrorDisplay.SetErrorMessage(ex.Message)
                            ErrorDisplay.SetErrorValues(ErrorSource)
                            ErrorDisplay.SetOriginatingCode("LoadHFDLSystemTable")
                            ErrorDisplay.ProcessErrorMessage(True, "", True)
                        End Try
                    Next
                Catch ex As Exception
                    Dim ErrorSource As String = ""
                    ErrorSource = "Error LoadHFDLSystemTable - Error 7"
                    ErrorDisplay.SetErrorMessage(ex.Message)
                    ErrorDisplay.SetErrorValues(ErrorSource)
                    ErrorDisplay.SetOriginatingCode("LoadHFDLSystemTable")
                    ErrorDisplay.ProcessErrorMessage(True, "", True)
                End Try
            End If

            ErrorString = ""
            ' Dumps the reformatted records, one per line, under the same debug lock as the raw
            ' dump.
            If DebugSystemTable Then
                For i = 0 To SystemTable.Length - 1
                    ErrorString += SystemTable(i) & vbCrLf
                Next
                SyncLock SyncLocks.WriteToDebugDataFileDatalock
                    WriteToDebugOutputFile("SystemTable reformatted and used internally, extracted from " & SystemTableFilename, False)
                    WriteToDebugOutputFile(ErrorString, False)
                End SyncLock
            End If

            ErrorString = ""
            Try
                ' Builds one GroundStationArray entry per record. Field 0 goes through CInt, and
                ' field 1 (the first name part) becomes the name. Any failure here is reported and
                ' then ends the program.
                ReDim GroundStationArray(SystemTable.Length - 1)
                Dim iLoop As Integer
                For iLoop = 0 To SystemTable.Length - 1
                    ValueStrings = Split(SystemTable(iLoop), ",")
                    GroundStationArray(iLoop).GroundStationId = CInt(ValueStrings(0))
                    GroundStationArray(iLoop).GroundStationName = ValueStrings(1)
                Next
            Catch ex As Exception
                Dim ErrorSource As String = ""
                ErrorSource = "Error |LoadHFDLSystemTable - Error 8"
                ErrorDisplay.SetErrorMessage(ex.Message)
                ErrorDisplay.SetErrorValues(ErrorSource)
                ErrorDisplay.SetOriginatingCode("LoadHFDLSystemTable")
                ErrorDisplay.ProcessErrorMessage(True, "", True)
                End
            End Try

        Catch ex As Exception
            ' Outer handler for anything the inner blocks let through. It reports with an empty
            ' error source.
            Dim ErrorSource As String = ""
            ErrorDisplay.SetErrorMessage(ex.Message)
            ErrorDisplay.SetErrorValues(ErrorSource)
            ErrorDisplay.SetOriginatingCode("LoadHFDLSystemTable")
            ErrorDisplay.ProcessErrorMessage(True, "", True)
        End Try

    End Sub


    ''' <summary>
    ''' Replaces HFDLGroundStationTimeZones with the non-blank, non-comment lines of the given file,
    ''' in file order. CalculateGroundStationsLocalTimes later splits these lines on commas.
    ''' </summary>
    Public Sub LoadGroundStationTimeZones(HFDLGroundStationTimeZonesFilename As String)

        Dim TimeZoneLine As String = ""

        ' The reader is created outside the Try, so a missing or unreadable file throws to the
        ' caller. The Close after the Try still runs when a read error is caught.
        Dim GroundStationTimeZoneData As StreamReader = New StreamReader(HFDLGroundStationTimeZonesFilename, System.Text.Encoding.Default)
        ' The list is emptied first, so a reload never keeps entries from an earlier file.
        ReDim HFDLGroundStationTimeZones(-1)
        Try
            Do While GroundStationTimeZoneData.EndOfStream = False
                TimeZoneLine = Trim(GroundStationTimeZoneData.ReadLine)
                ' Trimmed lines that are empty or start with ";" are skipped. For example, ";
                ' comment" is skipped, and any other non-empty line is appended as is.
                If Len(TimeZoneLine) > 0 AndAlso Left(TimeZoneLine, 1) <> ";" Then
                    ReDim Preserve HFDLGroundStationTimeZones(HFDLGroundStationTimeZones.Length)
                    HFDLGroundStationTimeZones(HFDLGroundStationTimeZones.Length - 1) = TimeZoneLine
                End If
            Loop


        Catch ex As Exception
            Dim ErrorSource As String = ""
            ErrorSource = "Error |LoadHFDLSystemTable - Error 1"
            ErrorDisplay.SetErrorMessage(ex.Message)
            ErrorDisplay.SetErrorValues(ErrorSource)
            ErrorDisplay.SetOriginatingCode("LoadHFDLSystemTable")
            ErrorDisplay.ProcessErrorMessage(True, "", True)
        End Try
        GroundStationTimeZoneData.Close()
    End Sub

    ''' <summary>
    ''' Builds a report that starts with the current UTC time, followed by one line per time zone
    ''' entry giving that station's local time. The result goes into GroundStationLocalTimes.
    ''' </summary>
    Public Sub CalculateGroundStationsLocalTimes()
        Dim ValueStrings() As String = {}
        Dim GroundStationTimeZoneInfo As System.TimeZoneInfo = Nothing
        Dim TimeInTimeZone As DateTime = Nothing
        Dim LocalTimes As String = ""
        Dim DayWithSuffix As String

        ' WorkingTime supplies only the day number for the UTC header's suffix. The header text
        ' itself formats Now.ToUniversalTime again.
        Dim WorkingTime As DateTime = Now()
        WorkingTime = WorkingTime.ToUniversalTime
        DayWithSuffix = getNumberWithSuffix(WorkingTime.Day)
        ' The header reads like "Mon Jan 1st @ <time> UTC", followed by a blank line.
        LocalTimes += "Time now = " & Format(Now.ToUniversalTime, "ddd MMM ") _
                        & DayWithSuffix & " @ " & Format(Now.ToUniversalTime, TIMEFORMATHOURSMINS) & " UTC" _
                        & vbCrLf & vbCrLf


        ' GroundStationLocalTimes is assigned only when at least one entry is loaded. With an
        ' empty list, its previous text is left unchanged.
        If HFDLGroundStationTimeZones.Length > 0 Then
            ' Generate list of local times at Ground Stations
            For iLoop = 0 To HFDLGroundStationTimeZones.Length - 1
                Dim TempString As String = ""
                ' Fields 1 and 2 form the displayed name, and field 3 is a system time zone id.
                ' FindSystemTimeZoneById throws for an unknown id, and with no handler here the
                ' exception reaches the caller. Field 0 is not read.
                ValueStrings = Split(HFDLGroundStationTimeZones(iLoop), ",")
                Dim StationName As String = ValueStrings(1) & ", " & ValueStrings(2)
                GroundStationTimeZoneInfo = TimeZoneInfo.FindSystemTimeZoneById(ValueStrings(3))
                ' Converting from UTC applies the zone's offset and daylight rules for the current
                ' instant.
                TimeInTimeZone = TimeZoneInfo.ConvertTimeFromUtc(Now.ToUniversalTime, GroundStationTimeZoneInfo)

                DayWithSuffix = getNumberWithSuffix(TimeInTimeZone.Day)
                TempString += "Local time = " & Format(TimeInTimeZone, "ddd MMM ")
                TempString += DayWithSuffix & " @ "
                TempString += Format(TimeInTimeZone, TIMEFORMATHOURSMINS)
                ' The name is padded to 30 characters, so the local times line up in a column.
                ' Longer names are not cut, and they push their times to the right.
                LocalTimes += StationName.PadRight(30) & TempString & vbCrLf

            Next
            GroundStationLocalTimes = LocalTimes
        End If

    End Sub

    ''' <summary>
    ''' Appends an English ordinal suffix to x. Examples: 1st, 2nd, 3rd, 4th, 11th, 12th, 13th,
    ''' 21st, 22nd, 23rd.
    ''' </summary>
    Private Function getNumberWithSuffix(x As Integer) As String

        Dim Result As String
        ' The EndsWith checks give the teens "th". For 11, 11 Mod 10 = 1, but the text ends in
        ' "11", so no branch matches and the result is "11th". For 21, the text ends in "21", so
        ' the result is "21st".
        If x Mod 10 = 1 And Not x.ToString.EndsWith("11") Then
            Result = x.ToString & "st"
        ElseIf x Mod 10 = 2 And Not x.ToString.EndsWith("12") Then
            Result = x.ToString & "nd"
        ElseIf x Mod 10 = 3 And Not x.ToString.EndsWith("13") Then
            Result = x.ToString & "rd"
        Else
            ' Every other value, including 0 and multiples of 10, gets "th".
            Result = x.ToString & "th"
        End If
        Return Result
    End Function

End Module
