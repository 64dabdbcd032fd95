' Exports the visible active-frequency grid to two files and expires stale home squitters.
' SaveDataGrid first writes the grid, in on-screen column order, to a tab-separated file while
' measuring each column's widest value. It then reads that file back to write a bar-bordered text
' table padded to those widths, so the tab-separated file must be complete and closed before the
' second pass starts. When it finishes it arms DisplayTimer, whose Tick handler counts the hidden
' progress bar up once a second and then clears the status text. CheckHomeSquitters clears the
' home-squitter flag and status of rows whose last squitter is older than the configured timeout.
Imports System.IO

Partial Public Class MainForm
    Inherits Form


    ''' <summary>
    ''' Both files share one folder, stem and UTC timestamp and differ only in extension, and both
    ''' are opened for append. The widths gathered while writing the first file are the only source
    ''' of padding for the second.
    ''' </summary>
    Private Sub SaveDataGrid()

        Dim CurrentLine As String = ""
        Dim CSVFileName As String = ""
        Dim DataGridFileName As String = ""
        Dim CurrentDateTime As String = ""
        Dim CSVLine As String = ""
        Dim CurrentLineArray() As String
        Dim I As Integer
        Dim BeginTime As DateTime = Now()
        Dim ElapsedTime As TimeSpan = New TimeSpan
        Dim DataGridColumns() As ColumnDisplayStructure
        Dim CurrentLineLength As Integer
        Dim TotalLineLength As Integer


        Dim ColumnList As New List(Of ColumnDisplayStructure)
        Dim DataGridHeader As String
        Dim DataGridHeaderLine As String
        Dim SortedColumnArrow As String

        Dim CSVWriter As StreamWriter
        Dim CSVReader As StreamReader
        Dim DataGridFileWriter As StreamWriter


        ' Holds the datatable lock for both passes, so the grid rows cannot change between
        ' measuring widths and writing the padded table.
        SyncLock SyncLocks.DatatableDataLock


            Try

                ' The loop bound comes from DisplayDataTable, but each index is used on
                ' ActiveFrequencyDataGrid.Columns, so the grid needs at least that many columns.
                ' Hidden columns are left out of both files.
                For I = 0 To DisplayDataTable.Columns.Count - 1

                    If ActiveFrequencyDataGrid.Columns(I).Visible = True Then

                        ColumnList.Add(New ColumnDisplayStructure With {
                            .DisplayIndex = ActiveFrequencyDataGrid.Columns(I).DisplayIndex,
                            .ColumnIndex = ActiveFrequencyDataGrid.Columns(I).Index,
                            .ColumnTitle = ActiveFrequencyDataGrid.Columns(I).HeaderText,
                            .ColumnName = ActiveFrequencyDataGrid.Columns(I).Name
                        })

                    End If
                Next

                ' Orders the columns as the user sees them on screen rather than by their index in
                ' the grid.
                ColumnList.Sort(Function(x, y) x.DisplayIndex.CompareTo(y.DisplayIndex))

                DataGridColumns = ColumnList.ToArray


                ' The UTC timestamp makes the file names unique for each second of saving.
                CurrentDateTime = Format(Now().ToUniversalTime, APPDATEANDTIMEFORMATNOCOLON)


                CSVFileName = My.Settings.WriteToLogOutputFolderName & Path.DirectorySeparatorChar & HFDLACTIVEFREQUENCIESLOGSAVEDDATAGRIDFILENAMETEXT & "_" & CurrentDateTime & LOGFILEEXCELEXTENSION
                DataGridFileName = My.Settings.WriteToLogOutputFolderName & Path.DirectorySeparatorChar & HFDLACTIVEFREQUENCIESLOGSAVEDDATAGRIDFILENAMETEXT & "_" & CurrentDateTime & LOGFILETEXTEXTENSION


                CSVWriter = My.Computer.FileSystem.OpenTextFileWriter(CSVFileName, True, System.Text.Encoding.Default)

                ' This marker line is written first. The text pass later recognises it and turns
                ' it into a border line.
                CSVWriter.WriteLine(EXCELSEPARATOR)
                CurrentLineLength = 0

                CurrentLine = ""

                For I = 0 To DataGridColumns.Length - 1
                    CurrentLine = CurrentLine & DataGridColumns(I).ColumnTitle & vbTab
                    ' Each width starts at the title length, so a column is never narrower than
                    ' its heading.
                    DataGridColumns(I).DisplayLength = Len(DataGridColumns(I).ColumnTitle)
                Next

                ' Drops the trailing tab. With no visible columns the line is empty, Strings.Left
                ' gets -1 and throws, and the outer Catch reports the error.
                CurrentLine = Strings.Left(CurrentLine, Len(CurrentLine) - 1)

                CSVWriter.WriteLine(CurrentLine)


                For ROWLOOP = 0 To ActiveFrequencyDataGrid.Rows.Count - 1
                    CurrentLine = ""

                    For DC = 0 To DataGridColumns.Length - 1

                        ' A DBNull cell gives an empty field but still adds its tab, so every row
                        ' keeps one field per column.
                        If ActiveFrequencyDataGrid.Rows(ROWLOOP).Cells(DataGridColumns(DC).ColumnIndex).Value Is System.DBNull.Value Then

                            CurrentLine = CurrentLine & vbTab

                        ElseIf Strings.Left(DataGridColumns(DC).ColumnName, 4) = "Freq" Then

                            CurrentLine += ActiveFrequencyDataGrid.Rows(ROWLOOP).Cells(DataGridColumns(DC).ColumnIndex).Value & Chr(TAB)

                            CurrentLineLength = Len(CType(ActiveFrequencyDataGrid.Rows(ROWLOOP).Cells(DataGridColumns(DC).ColumnIndex).Value, String))
                            If DataGridColumns(DC).DisplayLength < CurrentLineLength Then DataGridColumns(DC).DisplayLength = CurrentLineLength

                        ElseIf Strings.Left(DataGridColumns(DC).ColumnName, 4) = SORTCOLUMNNAMEPREFIX Then

                            CurrentLine += ActiveFrequencyDataGrid.Rows(ROWLOOP).Cells(DataGridColumns(DC).ColumnIndex).Value & Chr(TAB)

                            ' Columns whose name starts with the sort prefix get a minimum width
                            ' of 19 instead of a measured width.
                            CurrentLineLength = 19
                            If DataGridColumns(DC).DisplayLength < CurrentLineLength Then DataGridColumns(DC).DisplayLength = CurrentLineLength

                        Else

                            CurrentLine += ActiveFrequencyDataGrid.Rows(ROWLOOP).Cells(DataGridColumns(DC).ColumnIndex).Value & Chr(TAB)

                            CurrentLineLength = Len(CType(ActiveFrequencyDataGrid.Rows(ROWLOOP).Cells(DataGridColumns(DC).ColumnIndex).Value, String))
                            If DataGridColumns(DC).DisplayLength < CurrentLineLength Then DataGridColumns(DC).DisplayLength = CurrentLineLength
                        End If

                    Next

                    CurrentLine = Strings.Left(CurrentLine, Len(CurrentLine) - 1)
                    CSVWriter.WriteLine(CurrentLine)
                Next
                CSVWriter.Close()

                ' Covers only the tab-separated pass. BeginTime is reset below to time the text
                ' pass separately.
                ElapsedTime = Now() - BeginTime


                If DebugOtherEventsProcessTime Then
                    SyncLock SyncLocks.WriteToDebugDataFileDatalock
                        WriteToDebugOutputFile("SavedDataGridContents csv".PadRight(DEBUGPADDINGLENGTH) & ElapsedTime.TotalMilliseconds.ToString(DEBUGTIMEFORMAT).PadLeft(10) & "ms from " & Format(BeginTime.ToUniversalTime, FULLDATETIMESTAMP) & " to " & Format(Now.ToUniversalTime, FULLDATETIMESTAMP) & " UTC", False)
                    End SyncLock
                End If


                Application.DoEvents()

                BeginTime = Now()

                TotalLineLength = 0

                For DC = 0 To DataGridColumns.Length - 1
                    ' The widths are summed once here to size the full-width border line.
                    TotalLineLength = TotalLineLength + DataGridColumns(DC).DisplayLength
                Next

                DataGridHeader = "| Sorted Column = "

                ' Finds the display text of the column currently sorted. If no entry matches, the
                ' header shows only the direction. A trailing digit in the name is added in
                ' brackets, so a column named Freq2 gives 'text(2)'.
                For CP = 0 To ActiveFrequencyArray.Length - 1 Step 1
                    If ActiveFrequencyArray(CP).ColumnName = CurrentSortedColumnName Then

                        DataGridHeader = DataGridHeader & "'" & ActiveFrequencyArray(CP).ColumnText

                        If IsNumeric(Strings.Right(CurrentSortedColumnName, 1)) Then
                            DataGridHeader = DataGridHeader & "(" & Strings.Right(CurrentSortedColumnName, 1) & ")"
                        End If

                        DataGridHeader = DataGridHeader & "' "

                        Exit For

                    End If
                Next

                ' Any direction other than Descending is reported as Ascending.
                If CurrentSortedDirection = ComponentModel.ListSortDirection.Descending Then
                    DataGridHeader = DataGridHeader & "Descending"
                Else
                    DataGridHeader = DataGridHeader & "Ascending"
                End If

                DataGridHeaderLine = "|"
                ' Adds one dash per gap between columns so the border matches a data row. For
                ' example, widths 5 and 8 give 5+8+2-1 = 14 dashes, or 16 characters with both
                ' bars, the same as "|" plus 5, "|", 8, "|".
                DataGridHeaderLine = DataGridHeaderLine & StrDup(TotalLineLength + DataGridColumns.Length - 1, "-")
                DataGridHeaderLine = DataGridHeaderLine & "|"

                ' Pads the sort description so its closing bar lines up with the border; a longer one
                ' is left whole.
                DataGridHeader = DataGridHeader.PadRight(Len(DataGridHeaderLine) - 1)
                DataGridHeader = DataGridHeader & "|"


                SortedColumnArrow = ""
                SortedColumnArrow = "|"
                For DC = 0 To DataGridColumns.Length - 1

                    SortedColumnArrow = SortedColumnArrow & StrDup(DataGridColumns(DC).DisplayLength, "-")
                    SortedColumnArrow = SortedColumnArrow & "|"

                Next

                SortedColumnArrow = SortedColumnArrow & "|"


                DataGridFileWriter = My.Computer.FileSystem.OpenTextFileWriter(DataGridFileName, True, System.Text.Encoding.Default)
                ' Reads back the file just closed, so each line has exactly the fields and order
                ' that DataGridColumns describes.
                CSVReader = My.Computer.FileSystem.OpenTextFileReader(CSVFileName, System.Text.Encoding.Default)

                DataGridFileWriter.WriteLine(DataGridHeaderLine)
                DataGridFileWriter.WriteLine(DataGridHeader)

                While Not CSVReader.EndOfStream

                    Try
                        ' Trim removes only spaces, so empty fields at the ends, which are marked
                        ' by tabs, survive. A read error is reported and the loop goes on with the
                        ' next line.
                        CSVLine = Trim(CSVReader.ReadLine)
                    Catch ex As Exception
                        Dim ErrStr As String = ""
                        ErrStr = "CurrentLine|" & CSVLine
                        ErrorDisplay.SetErrorMessage(ex.Message)
                        ErrorDisplay.SetErrorValues(ErrStr)
                        ErrorDisplay.SetOriginatingCode("SaveDataGrid - ReadLine")
                        ErrorDisplay.ProcessErrorMessage(True, "", True)
                    End Try

                    ' The separator line is not copied to the report. The check below writes it as
                    ' the border under the header instead.
                    If CSVLine <> EXCELSEPARATOR Then

                        CurrentLine = ""

                        CurrentLineArray = Split(CSVLine, vbTab)

                        For I = 0 To CurrentLineArray.Length - 1

                            ' Only 4- or 5-character numeric fields are right-aligned. With width
                            ' 6, "1234" becomes "  1234", while "AB12" and a 3-digit "123" are
                            ' left-aligned.
                            If Len(CurrentLineArray(I)) = 4 Or Len(CurrentLineArray(I)) = 5 Then

                                If IsNumeric(CurrentLineArray(I)) Then
                                    CurrentLine = CurrentLine & "|" & CurrentLineArray(I).PadLeft(DataGridColumns(I).DisplayLength)
                                Else
                                    CurrentLine = CurrentLine & "|" & CurrentLineArray(I).PadRight(DataGridColumns(I).DisplayLength)
                                End If
                            Else
                                CurrentLine = CurrentLine & "|" & CurrentLineArray(I).PadRight(DataGridColumns(I).DisplayLength)
                            End If

                        Next

                        DataGridFileWriter.WriteLine(CurrentLine & "|")

                    End If

                    ' Because the marker is the first line of the file, the table starts with a
                    ' border, the sort line, a second border, then the titles and the rows.
                    If CSVLine = EXCELSEPARATOR Then
                        DataGridFileWriter.WriteLine(DataGridHeaderLine)
                    End If

                End While

                ' Closes the table with a bottom border after the last row.
                DataGridFileWriter.WriteLine(DataGridHeaderLine)

                DataGridFileWriter.Close()
                CSVReader.Close()

            Catch ex As Exception
                ' What was written so far is kept, and the files are released before the error is
                ' shown.
                If CSVWriter IsNot Nothing Then CSVWriter.Close()
                If DataGridFileWriter IsNot Nothing Then DataGridFileWriter.Close()
                If CSVReader IsNot Nothing Then CSVReader.Close()
                Dim ErrStr As String = ""
                ErrorDisplay.SetErrorMessage(ex.Message)
                ErrorDisplay.SetErrorValues(ErrStr)
                ErrorDisplay.SetOriginatingCode("SaveDataGrid")
                ErrorDisplay.ProcessErrorMessage(True, "", True)
            End Try

        End SyncLock


        ' This point is reached even after an error, so the timing, status text and timer below
        ' also run when the save failed.
        ElapsedTime = Now() - BeginTime


        If DebugOtherEventsProcessTime Then
            SyncLock SyncLocks.WriteToDebugDataFileDatalock
                WriteToDebugOutputFile("SavedDataGridContents txt".PadRight(DEBUGPADDINGLENGTH) & ElapsedTime.TotalMilliseconds.ToString(DEBUGTIMEFORMAT).PadLeft(10) & "ms from " & Format(BeginTime.ToUniversalTime, FULLDATETIMESTAMP) & " to " & Format(Now.ToUniversalTime, FULLDATETIMESTAMP) & " UTC", False)
            End SyncLock
        End If


        StatusToolStripLabel.Text = "Data Grid saved"

        ' Tells DisplayTimer_Tick to run its countdown that clears the status message.
        DisplayProgress = DisplayProgressEnum.DISPLAYPROGRESSREMOVESTATUSMESSAGE

        DisplayToolStripProgressBar.Visible = False
        ' With a Maximum of 10 and a one-second interval, the message stays about 11 seconds: ten
        ' ticks raise Value from 0 to 10 and the eleventh clears it.
        DisplayToolStripProgressBar.Maximum = 10
        DisplayToolStripProgressBar.Value = 0

        DisplayTimer.Interval = 1000
        DisplayTimer.Enabled = True
        Application.DoEvents()


    End Sub
    ''' <summary>
    ''' The handler turns the timer off on entry and back on at the end, so a tick never overlaps
    ''' the previous one. An exception leaves the timer off.
    ''' </summary>
    Private Sub DisplayTimer_Tick(sender As Object, e As EventArgs) Handles DisplayTimer.Tick

        Try

            DisplayTimer.Enabled = False

            Select Case DisplayProgress

                Case DisplayProgressEnum.DISPLAYPROGRESSREMOVESTATUSMESSAGE
                    ' Once Value reaches 10 the handler exits with the timer still disabled, which
                    ' ends the countdown.
                    If DisplayToolStripProgressBar.Value = 10 Then
                        DisplayToolStripProgressBar.Visible = False
                        StatusToolStripLabel.Text = ""
                        DisplayProgress = DisplayProgressEnum.DISPLAYPROGESSNOTASSIGNED
                        DisplayTimer.Enabled = False
                        Application.DoEvents()
                        Exit Sub
                    Else
                        DisplayToolStripProgressBar.Value = DisplayToolStripProgressBar.Value + 1
                    End If

            End Select

            ' States other than the countdown just re-arm the timer without changing anything.
            DisplayTimer.Enabled = True

        Catch ex As Exception
            Dim ErrStr As String = ""
            ErrorDisplay.SetErrorMessage(ex.Message)
            ErrorDisplay.SetErrorValues(ErrStr)
            ErrorDisplay.SetOriginatingCode("DisplayTimer_Tick")
            ErrorDisplay.ProcessErrorMessage(True, "", True)
        End Try

    End Sub

    ''' <summary>
    ''' Updates whichever table the grid is showing, chosen by the DisplayDataGridFormat setting,
    ''' and commits the edits only if a row changed.
    ''' </summary>
    Private Sub CheckHomeSquitters()

        Dim CurrentTime As DateTime = #12:00:00 AM#
        Dim I As Integer
        Dim TableLine As Object
        Dim ChangeMade As Boolean = False

        Try

            ' Local times are recalculated only when they are shown and time-zone data is loaded.
            If DisplayGroundStationLocalTimes Then
                If HFDLGroundStationTimeZones.Length > 0 Then
                    CalculateGroundStationsLocalTimes()
                End If

            End If


            If My.Settings.DisplayDataGridFormat = DISPLAYDATAGRIDFORMATBYGROUNDSTATIONTEXT Then

                For Each TableLine In DisplayDataTableByGroundStation.Rows

                    ' Rows are late-bound, so a DBNull flag or time throws here, which ends the
                    ' scan. The error is only written to the debug file.
                    If TableLine("HomeSquitter") Then

                        CurrentTime = TableLine("SORTReceivedSQAt")

                        ' SORTReceivedSQAt is compared with UTC now, so it must hold UTC. The
                        ' timeout is in minutes: with 5, a gap of 301 seconds expires the row but
                        ' 300 does not.
                        If DateDiff(DateInterval.Second, CurrentTime, DateTime.Now.ToUniversalTime) > (My.Settings.HomeSquitterTimeout * 60) Then
                            TableLine("HomeSquitter") = False

                            ' Sets the sort status to the index of the first empty status entry.
                            ' If the array has none, SORTStatus and Status keep their old values.
                            For I = 0 To GroundStationStatusArray.Length - 1

                                If GroundStationStatusArray(I) = "" Then
                                    TableLine("SORTStatus") = I
                                    TableLine("Status") = ""
                                    Exit For
                                End If

                            Next

                            ChangeMade = True

                            SyncLock SyncLocks.WriteToDebugDataFileDatalock
                                WriteToDebugOutputFile(CStr(TableLine("GroundStationName") & " squitter timed-out after " & My.Settings.HomeSquitterTimeout & " minutes at ").PadRight(DEBUGPADDINGLENGTH) & Format(Now.ToUniversalTime, FULLDATETIMESTAMP) & " UTC", False)
                            End SyncLock
                        End If
                    End If
                Next

                ' AcceptChanges marks the edited rows as unchanged, and it is skipped when nothing
                ' expired.
                If ChangeMade Then
                    DisplayDataTableByGroundStation.AcceptChanges()
                End If

            Else

                ' Follows the same expiry rules as the ground-station branch, applied to the table
                ' grouped by frequency.
                For Each TableLine In DisplayDataTableByFrequency.Rows

                    If TableLine("HomeSquitter") Then

                        CurrentTime = TableLine("SORTReceivedSQAt")

                        If DateDiff(DateInterval.Second, CurrentTime, DateTime.Now.ToUniversalTime) > (My.Settings.HomeSquitterTimeout * 60) Then
                            TableLine("HomeSquitter") = False

                            For I = 0 To GroundStationStatusArray.Length - 1

                                If GroundStationStatusArray(I) = "" Then
                                    TableLine("SORTStatus") = I
                                    TableLine("Status") = ""
                                    Exit For
                                End If

                            Next

                            ChangeMade = True

                            SyncLock SyncLocks.WriteToDebugDataFileDatalock
                                WriteToDebugOutputFile(CStr(TableLine("GroundStationName") & " squitter timed-out after " & My.Settings.HomeSquitterTimeout & " minutes at ").PadRight(DEBUGPADDINGLENGTH) & Format(Now.ToUniversalTime, FULLDATETIMESTAMP) & " UTC", False)
                            End SyncLock
                        End If
                    End If
                Next

                If ChangeMade Then
                    DisplayDataTableByFrequency.AcceptChanges()
                End If

            End If

        Catch ex As Exception

            ' Errors are only logged to the debug file. Nothing is shown to the user, unlike
            ' SaveDataGrid.
            SyncLock SyncLocks.WriteToDebugDataFileDatalock
                WriteToDebugOutputFile("CheckHomeSquitters Error - " & ex.Message & vbNewLine & Format(Now.ToUniversalTime, FULLDATETIMESTAMP) & " UTC", False)
            End SyncLock

        End Try

    End Sub

End Class
