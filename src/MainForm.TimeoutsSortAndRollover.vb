Option Explicit On
Imports System.ComponentModel

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private Sub CheckGroundStationTimeOut(Optional ResetColour As Boolean = False)

        Dim CurrentUTCTime As Date = Nothing
        Dim DataChanged As Boolean = False

        Try

            ' Reset Ground Station timeouts, status and colour before making active updates or timeouts
            If ResetColour Then

                For Each GroundStationRow In DisplayDataTableByGroundStation.Rows

                    ' Reset home Ground Station to Active, set colour to black and status to ""
                    If Not GroundStationRow("HomeSquitter") Then
                        GroundStationRow("Timeout") = False
                        ' SORTStatus stores the position of the status text in
                        ' GroundStationStatusArray, so sorting on it follows the array order. If
                        ' the array has no empty entry, Status and SORTStatus are left unchanged.
                        For StatusPosition = 0 To GroundStationStatusArray.Length - 1
                            If GroundStationStatusArray(StatusPosition) = "" Then
                                GroundStationRow("SORTStatus") = StatusPosition
                                GroundStationRow("Status") = ""
                                Exit For
                            End If
                        Next
                    End If

                Next

                ' Commits the reset so these edits are not left as pending row changes.
                ' DataChanged then causes a second AcceptChanges after the timeout scan.
                DisplayDataTableByGroundStation.AcceptChanges()

                DataChanged = True

            End If


            For Each GroundStationRow In DisplayDataTableByGroundStation.Rows

                ' Home squitter rows never time out here, and rows already timed out are skipped.
                ' In this method a timed-out row only becomes active again through the ResetColour
                ' pass.
                If Not GroundStationRow("HomeSquitter") AndAlso Not GroundStationRow("TimeOut") Then

                    ' Check if received data has timed out
                    ' Home Ground Station does not get timed out or have any status
                    If GroundStationRow("SORTReceivedSQAt") IsNot DBNull.Value Then

                        CurrentUTCTime = CDate(GroundStationRow("SORTReceivedSQAt"))

                        ' Note data is timed-out as soon as it stops squitting due to being powered off
                        If DateDiff(DateInterval.Second, CurrentUTCTime, Date.Now.ToUniversalTime(), FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) > My.Settings.GroundStationTimeout * 60 Then

                            GroundStationRow("Timeout") = True
                            ' If the array has no "Timeout" entry, Timeout is still set but Status
                            ' and SORTStatus keep their old values.
                            For StatusPosition = 0 To GroundStationStatusArray.Length - 1
                                If GroundStationStatusArray(StatusPosition) = GROUNDSTATIONSTATUSTIMEOUTTEXT Then
                                    GroundStationRow("SORTStatus") = StatusPosition
                                    GroundStationRow("Status") = GROUNDSTATIONSTATUSTIMEOUTTEXT
                                    Exit For
                                End If
                            Next

                            DataChanged = True

                            SyncLock SyncLocks.WriteToDebugDataFileDatalock
                                WriteToDebugOutputFile(CStr(GroundStationRow("GroundStationName") & " data timed-out after " & My.Settings.GroundStationTimeout & " minutes at ").PadRight(DEBUGPADDINGLENGTH) & Format(Now.ToUniversalTime(), FULLDATETIMESTAMP) & " UTC", False)
                                ' Skips the reset below so the row stays timed out. Leaving the
                                ' SyncLock block this way still releases the lock.
                                Continue For
                            End SyncLock
                        End If

                        ' Only rows not yet timed out reach here, so this just restates the active
                        ' state.
                        GroundStationRow("Timeout") = False

                    End If

                End If

            Next

            ' An exception stops the scan part way. Rows already edited keep their new values, but
            ' this commit is skipped.
            If DataChanged Then DisplayDataTableByGroundStation.AcceptChanges()

        Catch ex As Exception

            ' Log any errors
            SyncLock SyncLocks.WriteToDebugDataFileDatalock
                WriteToDebugOutputFile("CheckGroundStationTimeOut Error - " & ex.Message & vbNewLine & Format(Now.ToUniversalTime(), FULLDATETIMESTAMPWITHLEADINGSPACE) & " UTC", False)
            End SyncLock

        End Try

    End Sub

    Private Sub CheckFrequencyTimeOut(Optional ResetColour As Boolean = False)

        Dim CurrentUTCTime As Date = Nothing
        Dim DataChanged As Boolean = False

        Try

            ' Reset frequency timeouts, status and colour before making active updates or timeouts
            If ResetColour Then

                For Each FrequencyRow In DisplayDataTableByFrequency.Rows

                    ' Reset home Ground Station to Active, set colour to black and status to ""
                    If Not FrequencyRow("HomeSquitter") Then
                        FrequencyRow("Timeout") = False
                        For StatusPosition = 0 To GroundStationStatusArray.Length - 1
                            If GroundStationStatusArray(StatusPosition) = "" Then
                                FrequencyRow("SORTStatus") = StatusPosition
                                FrequencyRow("Status") = ""
                                Exit For
                            End If
                        Next
                    End If

                Next

                DisplayDataTableByFrequency.AcceptChanges()

                DataChanged = True

            End If


            For Each FrequencyRow In DisplayDataTableByFrequency.Rows

                ' Unlike the ground station check, HomeSquitter rows are not excluded here, so a
                ' home frequency can still time out.
                If Not FrequencyRow("TimeOut") Then

                    ' Check if received data has timed out
                    If FrequencyRow("SORTReceivedSQAt") IsNot DBNull.Value Then

                        CurrentUTCTime = CDate(FrequencyRow("SORTReceivedSQAt"))

                        ' Uses the ground station timeout setting for frequencies as well, with
                        ' the same strict greater-than test in seconds.
                        If DateDiff(DateInterval.Second, CurrentUTCTime, Date.Now.ToUniversalTime(), FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) > My.Settings.GroundStationTimeout * 60 Then
                            FrequencyRow("Timeout") = True
                            For StatusPosition = 0 To GroundStationStatusArray.Length - 1
                                If GroundStationStatusArray(StatusPosition) = GROUNDSTATIONSTATUSTIMEOUTTEXT Then
                                    FrequencyRow("SORTStatus") = StatusPosition
                                    FrequencyRow("Status") = GROUNDSTATIONSTATUSTIMEOUTTEXT
                                    Exit For
                                End If
                            Next

                            DataChanged = True

                            SyncLock SyncLocks.WriteToDebugDataFileDatalock
                                WriteToDebugOutputFile(CStr(FrequencyRow("GroundStationName") & " frequency " & CStr(FrequencyRow("Frequency1")) & " data timed-out after " & My.Settings.GroundStationTimeout & " minutes at ").PadRight(DEBUGPADDINGLENGTH) & Format(Now.ToUniversalTime(), FULLDATETIMESTAMP) & " UTC", False)
                                Continue For
                            End SyncLock

                        End If

                        FrequencyRow("Timeout") = False

                    End If

                End If

            Next

            If DataChanged Then DisplayDataTableByFrequency.AcceptChanges()

        Catch ex As Exception

            ' Log any errors
            SyncLock SyncLocks.WriteToDebugDataFileDatalock
                WriteToDebugOutputFile("CheckFrequencyTimeOut Error - " & ex.Message & vbNewLine & Format(Now.ToUniversalTime(), FULLDATETIMESTAMPWITHLEADINGSPACE) & " UTC", False)
            End SyncLock

        End Try

    End Sub

    Private Sub ActiveFrequencyDataGrid_ColumnHeaderMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles ActiveFrequencyDataGrid.ColumnHeaderMouseClick

        Try

            Dim ColumnName As String = ""
            ' ActiveFrequencyArray is indexed by this same grid column index, so it must hold one
            ' entry per grid column in the same order.
            ColumnName = ActiveFrequencyDataGrid.Columns(e.ColumnIndex).Name

            ' Check whether this column is currently sorted, if it is then change sort direction else save current sort column and change the sort column and direction
            If CurrentSortedColumnName = ColumnName Or CurrentSortedColumnName = SORTCOLUMNNAMEPREFIX & ColumnName Then
                If CurrentSortedDirection = ListSortDirection.Ascending Then
                    CurrentSortedDirection = ListSortDirection.Descending
                Else
                    CurrentSortedDirection = ListSortDirection.Ascending
                End If

            Else
                ' Save previous sorting
                PreviousSortedColumnIndex = CurrentSortedColumnIndex
                PreviousSortedColumnName = CurrentSortedColumnName
                PreviousSortedDirection = CurrentSortedDirection

                ' Switching to a new column keeps the previous sort in the Previous fields and
                ' always starts the new column ascending.
                CurrentSortedColumnName = ColumnName
                CurrentSortedDirection = ListSortDirection.Ascending
                ' The index stays the grid column index even when the name is switched to the SORT
                ' version.
                CurrentSortedColumnIndex = e.ColumnIndex

                ' Change the sort field of this datagrid column being sorted to its SORT version if it has one
                If ActiveFrequencyArray(e.ColumnIndex).ContainsSortColumn Then CurrentSortedColumnName = SORTCOLUMNNAMEPREFIX & ColumnName
            End If

            ' Holds the same lock as the refresh timer, so a click refresh cannot interleave with
            ' a timed refresh or other table writers.
            SyncLock SyncLocks.DatatableDataLock

                RefreshActiveFrequencyDisplay()

            End SyncLock

        Catch ex As Exception

            Dim valuestring As String = ""

            valuestring = "e.ColumnIndex" & "|" & e.ColumnIndex

            ErrorDisplay.SetErrorMessage(ex.Message)
            ErrorDisplay.SetErrorValues(valuestring)
            ErrorDisplay.SetOriginatingCode("AircraftDataGridColumnHeaderMouseClick")
            ErrorDisplay.ProcessErrorMessage(True, "", True)


        End Try

    End Sub

    Private Sub DisplayGlyph(inSortDirection As ListSortDirection, inColumn As Integer)
        ' Clears every header first so only one column shows a sort arrow. inColumn must be a
        ' valid grid column index.
        For ColumnReset = 0 To ActiveFrequencyDataGrid.ColumnCount - 1
            ActiveFrequencyDataGrid.Columns(ColumnReset).HeaderCell.SortGlyphDirection = SortOrder.None
        Next
        If inSortDirection = ListSortDirection.Ascending Then
            ActiveFrequencyDataGrid.Columns(inColumn).HeaderCell.SortGlyphDirection = SortOrder.Ascending
        Else
            ActiveFrequencyDataGrid.Columns(inColumn).HeaderCell.SortGlyphDirection = SortOrder.Descending
        End If
    End Sub

    ''' <summary>
    ''' Check if UTC midnight rollover has happened, and if so, open new Debug, Bad data and HFDL received logfiles for writing 
    ''' </summary>
    Private Sub CheckMidnightRollover()

        Try

            ' get current GMT date
            CurrentLogDateTime = Now.ToUniversalTime()

            ' If the application has only just started, set the current log file day to today
            If CurrentLogFileDay = 0 Then

                ' Debug and main Log file setup
                CurrentLogFileDay = DateAndTime.Day(CurrentLogDateTime)

                ' WriteToDebugOutput output file
                SyncLock SyncLocks.WriteToDebugDataFileDatalock

                    ' The filename is set before the header line is written so that the header
                    ' lands in the new day's file.
                    HFDLActiveFrequenciesDebugFilename = My.Settings.WriteToLogOutputFolderName & "\" & HFDLACTIVEFREQUENCIESDEBUGFILENAMETEXT & "_" & Format(Now.ToUniversalTime(), APPDATEFORMAT) & ".txt"

                    WriteToDebugOutputFile("Created at HFDLActiveFrequencies application start @ " & Format(Now.ToUniversalTime(), APPDATEANDTIMEFORMATWITHSPACE) & " using " & APPLICATIONNAMEANDVERSION, False)

                End SyncLock

                SyncLock SyncLocks.WriteToBadDataFileDatalock

                    ' WriteToBadDataOutput output file
                    HFDLActiveFrequenciesBadDataFilename = My.Settings.WriteToLogOutputFolderName & "\" & HFDLACTIVEFREQUENCIESBADDATAFILENAMETEXT & "_" & Format(Now.ToUniversalTime(), APPDATEFORMAT) & ".txt"

                    WriteToBadDataOutputFile("Created at HFDLActiveFrequencies application start @ " & Format(Now.ToUniversalTime(), APPDATEANDTIMEFORMATWITHSPACE) & " using " & APPLICATIONNAMEANDVERSION, False)

                    ' The received and active log names are set under the bad data lock, so code
                    ' that reads them must take that lock.
                    HFDLReceivedFrequenciesLogFilename = My.Settings.WriteToLogOutputFolderName & "\" & HFDLRECEIVEDFREQUENCIESLOGFILENAMETEXT & "_" & Format(Now.ToUniversalTime(), APPDATEFORMAT) & ".txt"

                    ' Create main log files
                    HFDLActiveFrequenciesLogFilename = My.Settings.WriteToLogOutputFolderName & "\" & HFDLACTIVEFREQUENCIESLOGFILENAMETEXT & "_" & Format(Now.ToUniversalTime(), APPDATEFORMAT) & ".txt"

                End SyncLock

            Else

                ' If midnight rollover has happened then set new current day
                If CurrentLogFileDay <> DateAndTime.Day(CurrentLogDateTime) Then

                    ' Assume GMT midnight rollover has happened in a different day
                    CurrentLogFileDay = DateAndTime.Day(CurrentLogDateTime)

                    ' Reset current log filenames with new YYMMDD
                    ' Debug and main Log file setup

                    ' WriteToDebugOutput output file
                    SyncLock SyncLocks.WriteToDebugDataFileDatalock

                        ' The filename is set before the header line is written so that the header
                        ' lands in the new day's file.
                        HFDLActiveFrequenciesDebugFilename = My.Settings.WriteToLogOutputFolderName & "\" & HFDLACTIVEFREQUENCIESDEBUGFILENAMETEXT & "_" & Format(Now.ToUniversalTime(), APPDATEFORMAT) & ".txt"

                        WriteToDebugOutputFile("Created at " & Format(Now.ToUniversalTime(), APPDATEANDTIMEFORMATWITHSPACE) & " using " & APPLICATIONNAMEANDVERSION, False)

                    End SyncLock

                    SyncLock SyncLocks.WriteToBadDataFileDatalock

                        ' WriteToBadDataOutput output file
                        HFDLActiveFrequenciesBadDataFilename = My.Settings.WriteToLogOutputFolderName & "\" & HFDLACTIVEFREQUENCIESBADDATAFILENAMETEXT & "_" & Format(Now.ToUniversalTime(), APPDATEFORMAT) & ".txt"

                        WriteToBadDataOutputFile("Created at " & Format(Now.ToUniversalTime(), APPDATEANDTIMEFORMATWITHSPACE) & " using " & APPLICATIONNAMEANDVERSION, False)

                        ' The received and active log names are set under the bad data lock, so
                        ' code that reads them must take that lock.
                        HFDLReceivedFrequenciesLogFilename = My.Settings.WriteToLogOutputFolderName & "\" & HFDLRECEIVEDFREQUENCIESLOGFILENAMETEXT & "_" & Format(Now.ToUniversalTime(), APPDATEFORMAT) & ".txt"

                        ' Create main log files
                        HFDLActiveFrequenciesLogFilename = My.Settings.WriteToLogOutputFolderName & "\" & HFDLACTIVEFREQUENCIESLOGFILENAMETEXT & "_" & Format(Now.ToUniversalTime(), APPDATEFORMAT) & ".txt"

                    End SyncLock

                End If

            End If

        Catch ex As Exception

            ' Suppress errors

            SyncLock SyncLocks.WriteToDebugDataFileDatalock
                ' Errors are only logged, so a failed rollover is attempted again on the next
                ' timer tick.
                WriteToDebugOutputFile("Error CurrentLogFileDay=" & CurrentLogFileDay & " " & Format(Now.ToUniversalTime(), APPDATEANDTIMEFORMATWITHSPACE), False)
            End SyncLock

        End Try

    End Sub

    ''' <summary>
    ''' Timer to regularly check for GMT midnight rollover and open a new Debug, bad data and HFDL received logfiles
    ''' </summary>
    Private Sub MidnightRolloverTimer_Tick(sender As Object, e As EventArgs) Handles MidnightRolloverTimer.Tick

        ' Check if UTC day and log files need rolling over
        CheckMidnightRollover()

    End Sub

    Private Sub RefreshActiveFrequencyDisplayTimer_Tick(sender As Object, e As EventArgs) Handles RefreshActiveFrequencyDisplayTimer.Tick

        ' Stopping the timer here and restarting it at the end counts the next interval from the
        ' end of this refresh rather than from the previous tick.
        RefreshActiveFrequencyDisplayTimer.Enabled = False

        ' The title clock is updated only on these ticks, so it lags real time by up to one
        ' interval.
        Me.Text = APPLICATIONNAMEANDVERSION & " © dradatro 2025 (" & Format(Now.ToUniversalTime(), APPDATEANDTIMEFORMATWITHSPACE) & " UTC)"

        ' Refresh the display
        SyncLock SyncLocks.DatatableDataLock

            RefreshActiveFrequencyDisplay()

        End SyncLock

        RefreshActiveFrequencyDisplayTimer.Enabled = True

    End Sub

End Class
