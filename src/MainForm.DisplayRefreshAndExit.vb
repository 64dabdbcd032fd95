' Sets up and repaints the active-frequency grid, runs the background worker that monitors
' frequency data, and handles shutdown. The worker thread runs MonitorHFDLActiveFrequenciesData
' and reports progress codes back to the UI thread. Code 50 rebuilds the grid under
' DatatableDataLock, and code 99 shows the alert form. A refresh copies one of two source tables
' into DisplayDataTable, re-sorts and rebinds it, then recolours the rows and restores the scroll
' position. On exit the worker is cancelled and awaited before the window bounds are saved and the
' process ends.
Imports System.ComponentModel

Partial Public Class MainForm
  Inherits System.Windows.Forms.Form

  ''' <summary>
  ''' Copies name, header, visibility and width from ActiveFrequencyArray onto each grid column by
  ''' position, so the array needs at least ColumnCount entries in column order. It then restores
  ''' saved widths and applies the format rules. ActiveFrequencyDataGridLoaded is set only if every
  ''' step succeeds; any exception is reported and the flag keeps its earlier value.
  ''' </summary>
  Private Sub LoadActiveFrequencyDataGridSettings()

    Try

      For ColumnNumber = 0 To ActiveFrequencyDataGrid.ColumnCount - 1

        ActiveFrequencyDataGrid.Columns.Item(ColumnNumber).Visible = False
        ActiveFrequencyDataGrid.Columns.Item(ColumnNumber).SortMode = DataGridViewColumnSortMode.Programmatic
        ActiveFrequencyDataGrid.Columns.Item(ColumnNumber).Name = ActiveFrequencyArray(ColumnNumber).ColumnName
        ActiveFrequencyDataGrid.Columns.Item(ColumnNumber).HeaderText = ActiveFrequencyArray(ColumnNumber).ColumnText
        ' Resetting DisplayIndex to the column position puts the columns back in array order.
        ActiveFrequencyDataGrid.Columns.Item(ColumnNumber).DisplayIndex = ColumnNumber
        ActiveFrequencyDataGrid.Columns.Item(ColumnNumber).Visible = ActiveFrequencyArray(ColumnNumber).Visible
        ActiveFrequencyDataGrid.Columns.Item(ColumnNumber).Width = ActiveFrequencyArray(ColumnNumber).DefaultWidth

        ' This overrides only the array's Visible flag; the by-frequency rule further down still
        ' hides frequency slots 2 and above.
        If DisplayAllColumns = True Then
          ActiveFrequencyDataGrid.Columns.Item(ColumnNumber).Visible = True
        End If

      Next

      ' These lookups by name depend on the names assigned in the loop above. An unknown name
      ' throws and is handled by the catch.
      ActiveFrequencyDataGrid.Columns.Item("ReceivedSQAt").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

      ' Names are built from the slot number: with MAXNUMBEROFFREQUENCIES = 3 this aligns
      ' Frequency1..Frequency3 and ReceivedAt1..ReceivedAt3 to the right.
      For Count = 1 To MAXNUMBEROFFREQUENCIES
        ActiveFrequencyDataGrid.Columns.Item("Frequency" & Count).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        ActiveFrequencyDataGrid.Columns.Item("ReceivedAt" & Count).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
      Next Count

      ' An empty setting is passed to SaveActiveFrequencyDataGridColumnsWidths before the split,
      ' so the split reads the setting as it stands after that call.
      If Len(My.Settings.DataGridColumnWidths) = 0 Then
        SaveActiveFrequencyDataGridColumnsWidths()
      End If

      Dim ColumnWidths() = Split(My.Settings.DataGridColumnWidths, ",")

      ' Split of a list with one entry per column gives UBound = ColumnCount - 1; for 12 columns
      ' that means 11 commas and UBound 11. Any other count means the stored list does not match
      ' the grid, so it is not applied and SaveActiveFrequencyDataGridColumnsWidths is called
      ' instead.
      If UBound(ColumnWidths) <> ActiveFrequencyDataGrid.ColumnCount - 1 Then
        SaveActiveFrequencyDataGridColumnsWidths()
      Else
        For ColumnNumber = 0 To ActiveFrequencyDataGrid.ColumnCount - 1
          ' CInt throws on a non-numeric entry, and the catch reports it; widths already applied
          ' to earlier columns stay as they are.
          ActiveFrequencyDataGrid.Columns.Item(ColumnNumber).Width = CInt(ColumnWidths(ColumnNumber))
        Next ColumnNumber
      End If

      ' In by-frequency format only the first frequency slot and its received time stay visible.
      If My.Settings.DisplayDataGridFormat = DISPLAYDATAGRIDFORMATBYFREQUENCYTEXT Then
        For Count = 2 To MAXNUMBEROFFREQUENCIES
          ActiveFrequencyDataGrid.Columns.Item("Frequency" & Count).Visible = False
          ActiveFrequencyDataGrid.Columns.Item("ReceivedAt" & Count).Visible = False
        Next Count
      End If

      ActiveFrequencyDataGridLoaded = True
    Catch ex As Exception
      Dim ErrorValues = ""

      ErrorDisplay.SetErrorMessage(ex.Message)
      ErrorDisplay.SetErrorValues(ErrorValues)
      ErrorDisplay.SetOriginatingCode("LoadActiveFrequencyDataGridSettings")
      ErrorDisplay.ProcessErrorMessage(True, "", True)
    End Try
  End Sub

  ''' <summary>
  ''' Rebuilds DisplayDataTable from the source table for the current format, reapplies a two-key
  ''' sort, and rebinds once. It then sets fonts and colours and returns the view to its previous
  ''' top row. Its caller holds DatatableDataLock for the whole refresh.
  ''' </summary>
  Private Sub RefreshActiveFrequencyDisplay()

    ' The top visible row is saved before rebinding so the view can be put back where the user
    ' left it.
    Dim ScrollRowIndex As Integer = 0
    Dim StartProcessTime As Date = Nothing
    Dim ProcessTime As TimeSpan = Nothing
    Dim LogMessage As String = ""

    Try
      StartProcessTime = Now

      ' Clear followed by Merge replaces the display rows with a copy of the selected source
      ' table's rows.
      DisplayDataTable.Clear()

      If My.Settings.DisplayDataGridFormat = DISPLAYDATAGRIDFORMATBYGROUNDSTATIONTEXT Then
        DisplayDataTable.Merge(DisplayDataTableByGroundStation)
        CheckHomeSquitters()
        CheckGroundStationTimeOut(False)
      Else
        DisplayDataTable.Merge(DisplayDataTableByFrequency)
        CheckHomeSquitters()
        CheckFrequencyTimeOut(False)
      End If

      DisplayDataTable.AcceptChanges()

      If ActiveFrequencyDataGrid.RowCount > 0 Then
        ScrollRowIndex = ActiveFrequencyDataGrid.FirstDisplayedScrollingRowIndex
      End If

      Try

        ' The sort uses the current column first and the previous column as a tie-breaker. For
        ' example, Frequency1 descending after GroundStation ascending gives "Frequency1 DESC,
        ' GroundStation ASC".
        If CurrentSortedDirection = ListSortDirection.Ascending Then
          ActiveFrequencyBindingSource.Sort = CurrentSortedColumnName & " ASC"
        Else
          ActiveFrequencyBindingSource.Sort = CurrentSortedColumnName & " DESC"
        End If

        If PreviousSortedDirection = ListSortDirection.Ascending Then
          ActiveFrequencyBindingSource.Sort += ", " & PreviousSortedColumnName & " ASC"
        Else
          ActiveFrequencyBindingSource.Sort += ", " & PreviousSortedColumnName & " DESC"
        End If

        LogMessage = LogMessage & "AircraftBindingSource.Sort = " & ActiveFrequencyBindingSource.Sort & vbNewLine

      Catch ex As Exception
        ' Each inner catch exits only when this debug flag is on. With the flag off, the error is
        ' passed over and the refresh carries on with the next step.
        If DebugRefreshActiveFrequencyDisplay = True Then
          SyncLock SyncLocks.WriteToDebugDataFileDatalock
            WriteToDebugOutputFile("RefreshActiveFrequencyDisplay - Error 1 - " & ex.Message & vbCrLf & LogMessage & Format(Now.ToUniversalTime, FULLDATETIMESTAMPWITHLEADINGSPACE) & " UTC", False)
          End SyncLock
          Exit Sub
        End If
      End Try

      ActiveFrequencyDataGrid.ClearSelection()

      Try
        ' List-change events are switched on only for this ResetBindings call. The grid is redrawn
        ' once from the rebuilt table and gets no notifications while the table changes between
        ' refreshes.
        ActiveFrequencyBindingSource.RaiseListChangedEvents = True
        ActiveFrequencyBindingSource.ResetBindings(False)
        ActiveFrequencyBindingSource.RaiseListChangedEvents = False
      Catch ex As Exception
        If DebugRefreshActiveFrequencyDisplay = True Then
          SyncLock SyncLocks.WriteToDebugDataFileDatalock
            WriteToDebugOutputFile("RefreshActiveFrequencyDisplay - Error 2 - " & ex.Message & vbCrLf & LogMessage & Format(Now.ToUniversalTime, FULLDATETIMESTAMPWITHLEADINGSPACE) & " UTC", False)
          End SyncLock
          Exit Sub
        End If
      End Try

      ' Selection is cleared again after each step that can reselect a row, such as the rebind or
      ' the sort glyph update.
      ActiveFrequencyDataGrid.ClearSelection()

      Try
        DisplayGlyph(CurrentSortedDirection, CurrentSortedColumnIndex)
      Catch ex As Exception

        If DebugRefreshActiveFrequencyDisplay = True Then
          SyncLock SyncLocks.WriteToDebugDataFileDatalock
            WriteToDebugOutputFile("RefreshActiveFrequencyDisplay - Error 3 - " & ex.Message & vbCrLf & LogMessage & Format(Now.ToUniversalTime, FULLDATETIMESTAMPWITHLEADINGSPACE) & " UTC", False)
          End SyncLock
          Exit Sub
        End If
      End Try

      ActiveFrequencyDataGrid.ClearSelection()

      If ActiveFrequencyDataGrid.RowCount > 0 Then
        Try
          ActiveFrequencyDataGrid.Font = My.Settings.DataGridFont
          ActiveFrequencyDataGrid.DefaultCellStyle.Font = My.Settings.DataGridFont
          ActiveFrequencyDataGrid.ColumnHeadersDefaultCellStyle.Font = My.Settings.DataGridFont
          ' Header and row height are the font height plus 9 pixels; a font 15 pixels high gives
          ' 24-pixel rows.
          ActiveFrequencyDataGrid.ColumnHeadersHeight = My.Settings.DataGridFont.Height + 9
          ActiveFrequencyDataGrid.GridColor = My.Settings.ColourLineColour
          ActiveFrequencyDataGrid.BackgroundColor = My.Settings.ColourBackgroundColour
          ActiveFrequencyDataGrid.ClearSelection()

          For RowCount = 0 To ActiveFrequencyDataGrid.RowCount - 1
            Try
              ActiveFrequencyDataGrid.Rows.Item(RowCount).Height = My.Settings.DataGridFont.Height + 9
              ActiveFrequencyDataGrid.Rows.Item(RowCount).DefaultCellStyle.BackColor = My.Settings.ColourBackgroundColour
              ActiveFrequencyDataGrid.Rows.Item(RowCount).DefaultCellStyle.ForeColor = My.Settings.ColourTextColour
              ' Selection colours match the normal colours, so the grid's own highlight is
              ' invisible. Selected rows are marked by the colouring pass below instead.
              ActiveFrequencyDataGrid.Rows.Item(RowCount).DefaultCellStyle.SelectionBackColor = My.Settings.ColourBackgroundColour
              ActiveFrequencyDataGrid.Rows.Item(RowCount).DefaultCellStyle.SelectionForeColor = My.Settings.ColourTextColour
            Catch ex As Exception
              If DebugRefreshActiveFrequencyDisplay = True Then
                SyncLock SyncLocks.WriteToDebugDataFileDatalock
                  WriteToDebugOutputFile("RefreshActiveFrequencyDisplay - Error 4 - " & ex.Message & vbCrLf & LogMessage & Format(Now.ToUniversalTime, FULLDATETIMESTAMPWITHLEADINGSPACE) & " UTC", False)
                End SyncLock
                Exit Sub
              End If
            End Try
          Next RowCount

          ActiveFrequencyDataGrid.ColumnHeadersDefaultCellStyle.BackColor = My.Settings.ColourBackgroundColour
          ActiveFrequencyDataGrid.ColumnHeadersDefaultCellStyle.ForeColor = My.Settings.ColourTextColour

        Catch ex As Exception
          If DebugRefreshActiveFrequencyDisplay = True Then
            SyncLock SyncLocks.WriteToDebugDataFileDatalock
              WriteToDebugOutputFile("RefreshActiveFrequencyDisplay - Error 5 - " & ex.Message & vbCrLf & LogMessage & Format(Now.ToUniversalTime, FULLDATETIMESTAMPWITHLEADINGSPACE) & " UTC", False)
            End SyncLock
          End If
        End Try
      End If

      Try
        ' Precedence: home squitter beats time-out for the row colour. A Selected row takes the
        ' selected colour, but its DisplayGroundStationName cell keeps the home-squitter or
        ' time-out colour so that state stays visible.
        For Rowcount = 0 To ActiveFrequencyDataGrid.Rows.Count - 1

          If ActiveFrequencyDataGrid.Rows.Item(Rowcount).Cells("HomeSquitter").Value Then
            ActiveFrequencyDataGrid.Rows.Item(Rowcount).DefaultCellStyle.BackColor = My.Settings.ColourHomeSquitterColour
          ElseIf ActiveFrequencyDataGrid.Rows.Item(Rowcount).Cells("TimeOut").Value Then
            ActiveFrequencyDataGrid.Rows.Item(Rowcount).DefaultCellStyle.BackColor = My.Settings.ColourGroundStationTimeoutColour
          End If

          If ActiveFrequencyDataGrid.Rows.Item(Rowcount).Cells("Selected").Value Then
            ActiveFrequencyDataGrid.Rows.Item(Rowcount).DefaultCellStyle.BackColor = My.Settings.ColourSelectedColour
            If ActiveFrequencyDataGrid.Rows.Item(Rowcount).Cells("HomeSquitter").Value Or ActiveFrequencyDataGrid.Rows.Item(Rowcount).Cells("TimeOut").Value Then
              If ActiveFrequencyDataGrid.Rows.Item(Rowcount).Cells("HomeSquitter").Value Then
                ActiveFrequencyDataGrid.Rows.Item(Rowcount).Cells("DisplayGroundStationName").Style.BackColor = My.Settings.ColourHomeSquitterColour
              Else
                ActiveFrequencyDataGrid.Rows.Item(Rowcount).Cells("DisplayGroundStationName").Style.BackColor = My.Settings.ColourGroundStationTimeoutColour
              End If
            End If
          End If

        Next Rowcount

        ' The saved top row is clamped to the new last row. If row 40 was on top and only 30 rows
        ' remain, row 29 is shown.
        If ScrollRowIndex > ActiveFrequencyDataGrid.RowCount - 1 Then
          ActiveFrequencyDataGrid.FirstDisplayedScrollingRowIndex = ActiveFrequencyDataGrid.RowCount - 1
        Else
          ActiveFrequencyDataGrid.FirstDisplayedScrollingRowIndex = ScrollRowIndex
        End If

      Catch ex As Exception
        If DebugRefreshActiveFrequencyDisplay = True Then

          SyncLock SyncLocks.WriteToDebugDataFileDatalock
            WriteToDebugOutputFile("RefreshActiveFrequencyDisplay - Error 6 - " & ex.Message & vbCrLf & LogMessage & Format(Now.ToUniversalTime, FULLDATETIMESTAMPWITHLEADINGSPACE) & " UTC", False)
          End SyncLock
          Exit Sub
        End If
      End Try

      ProcessTime = Now - StartProcessTime

      ' Elapsed time is written only when process-time debugging is enabled.
      If DebugOtherEventsProcessTime = True Then
        SyncLock SyncLocks.WriteToDebugDataFileDatalock
          WriteToDebugOutputFile("RefreshActiveFrequencyDisplay process time".PadRight(DEBUGPADDINGLENGTH) & ProcessTime.TotalMilliseconds.ToString(DEBUGTIMEFORMAT).PadLeft(10) & "ms from " & Format(StartProcessTime.ToUniversalTime, FULLDATETIMESTAMP) & " To " & Format(Now.ToUniversalTime, FULLDATETIMESTAMP) & " UTC", False)
        End SyncLock
      End If

    Catch ex As Exception
      If DebugRefreshActiveFrequencyDisplay = True Then
        SyncLock SyncLocks.WriteToDebugDataFileDatalock
          WriteToDebugOutputFile("RefreshActiveFrequencyDisplay - Error 9 - " & ex.Message & vbCrLf & LogMessage & Format(Now.ToUniversalTime, FULLDATETIMESTAMPWITHLEADINGSPACE) & " UTC", False)
        End SyncLock
        Exit Sub
      End If
    End Try
  End Sub

  ''' <summary>
  ''' Each start creates a new worker with progress reporting and cancellation, attaches the three
  ''' handlers and runs it. The completed handler detaches them again.
  ''' </summary>
  Public Sub StartMonitorReadHFDLActiveFrequenciesDataBackgroundWorker()

    ReadHFDLActiveFrequenciesDataBackgroundWorker = New BackgroundWorker With {.WorkerReportsProgress = True, .WorkerSupportsCancellation = True}
    AddHandler ReadHFDLActiveFrequenciesDataBackgroundWorker.DoWork, AddressOf ReadHFDLActiveFrequenciesDataBackgroundWorker_DoWork
    AddHandler ReadHFDLActiveFrequenciesDataBackgroundWorker.ProgressChanged, AddressOf ReadHFDLActiveFrequenciesDataBackgroundWorker_ProgressChanged
    AddHandler ReadHFDLActiveFrequenciesDataBackgroundWorker.RunWorkerCompleted, AddressOf ReadHFDLActiveFrequenciesDataBackgroundWorker_RunWorkerCompleted
    ReadHFDLActiveFrequenciesDataBackgroundWorker.RunWorkerAsync()

  End Sub

  ''' <summary>
  ''' Runs on a worker thread; exceptions from the monitoring loop are reported here instead of
  ''' surfacing through RunWorkerCompleted.
  ''' </summary>
  Private Sub ReadHFDLActiveFrequenciesDataBackgroundWorker_DoWork(sender As Object, e As DoWorkEventArgs)

    Try
      MonitorHFDLActiveFrequenciesData()
    Catch ex As Exception
      Dim ErrorValues = ""

      ErrorDisplay.SetErrorMessage(ex.Message)
      ErrorDisplay.SetErrorValues(ErrorValues)
      ErrorDisplay.SetOriginatingCode("ReadHFDLActiveFrequenciesDataBackgroundWorker_DoWork")
      ErrorDisplay.ProcessErrorMessage(True, "", True)
    End Try

  End Sub

  ''' <summary>
  ''' Runs on the UI thread and maps progress codes to actions: 10 clears the status label, 50
  ''' refreshes the grid, 99 shows an alert, and any other code is logged.
  ''' </summary>
  Private Sub ReadHFDLActiveFrequenciesDataBackgroundWorker_ProgressChanged(sender As Object, e As ProgressChangedEventArgs)

    Try
      Select Case e.ProgressPercentage

        Case 10
          UserMessageToolStripLabel.Text = ""

        Case 50
          For RowCount = 0 To ActiveFrequencyDataGrid.RowCount - 1
            ActiveFrequencyDataGrid.Rows.Item(RowCount).ReadOnly = True
          Next RowCount

          ' Holding DatatableDataLock keeps other code that takes this lock off the display and
          ' source tables while the refresh reads them.
          SyncLock SyncLocks.DatatableDataLock
            RefreshActiveFrequencyDisplay()
          End SyncLock

        Case 99
          Try
            ' UserState holds at least three fields separated by Chr(RS): the body, the table name
            ' and extra text. Fewer fields throw and are reported, and the alert is still shown
            ' below.
            Dim MessageLines() = Split(CStr(e.UserState), Chr(RS))

            ' Field 1 sits between the two fixed alert texts in the label; fields 0 and 2 go into
            ' the text box with a blank line between them.
            My.Forms.AlertForm.AlertLabel.Text = ALERTTEXT1 & MessageLines(1) & ALERTTEXT2
            My.Forms.AlertForm.AlertRichTextBox.Text = MessageLines(0) & vbNewLine & vbNewLine & MessageLines(2)

            ' If an alert window is already open, it is restored, activated and the handler
            ' returns, so Show and DoEvents below are skipped for it.
            For I = 0 To System.Windows.Forms.Application.OpenForms.Count - 1
              If InStr(System.Windows.Forms.Application.OpenForms.Item(I).Text, "System Table Alert") <> 0 Then
                If System.Windows.Forms.Application.OpenForms.Item(I).WindowState <> FormWindowState.Normal Then
                  System.Windows.Forms.Application.OpenForms.Item(I).WindowState = FormWindowState.Normal
                End If
                System.Windows.Forms.Application.OpenForms.Item(I).Activate()
                Exit Sub
              End If
            Next I
          Catch ex As Exception

            Dim ErrorValues = ""

            ErrorDisplay.SetErrorMessage(ex.Message)
            ErrorDisplay.SetErrorValues(ErrorValues)
            ErrorDisplay.SetOriginatingCode("ReadHFDLActiveFrequenciesDataBackgroundWorker_ProgressChanged")
            ErrorDisplay.ProcessErrorMessage(True, "", True)
          End Try

          ' DoEvents lets the alert paint straight away.
          My.Forms.AlertForm.Show()
          System.Windows.Forms.Application.DoEvents()

        Case Else
          SyncLock SyncLocks.WriteToDebugDataFileDatalock
            WriteToDebugOutputFile("ReadHFDLActiveFrequenciesDataBackgroundWorker_ProgressChanged - Invalid % " & e.ProgressPercentage, False)
          End SyncLock
      End Select

    Catch ex As Exception
      ' Unlike the refresh errors, this log entry is written whatever the debug flags are.
      SyncLock SyncLocks.WriteToDebugDataFileDatalock
        WriteToDebugOutputFile("ReadHFDLActiveFrequenciesDataBackgroundWorker_ProgressChanged - " & ex.Message & vbNewLine & Format(Now.ToUniversalTime, FULLDATETIMESTAMPWITHLEADINGSPACE) & " UTC", False)
      End SyncLock
    End Try

  End Sub

  Private Sub ReadHFDLActiveFrequenciesDataBackgroundWorker_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs)

    ' Detaching the handlers ensures a later start, which builds a new worker, does not leave
    ' handlers on the old one.
    RemoveHandler ReadHFDLActiveFrequenciesDataBackgroundWorker.DoWork, AddressOf ReadHFDLActiveFrequenciesDataBackgroundWorker_DoWork
    RemoveHandler ReadHFDLActiveFrequenciesDataBackgroundWorker.ProgressChanged, AddressOf ReadHFDLActiveFrequenciesDataBackgroundWorker_ProgressChanged
    RemoveHandler ReadHFDLActiveFrequenciesDataBackgroundWorker.RunWorkerCompleted, AddressOf ReadHFDLActiveFrequenciesDataBackgroundWorker_RunWorkerCompleted

    BackgroundWorkerHFDLActiveFrequenciesRunning = False

  End Sub

  Protected Sub OnDataGridViewScroll(sender As Object, e As ScrollEventArgs)

#Disable Warning IDE0060 ' Remove unused parameter
  End Sub
#Enable Warning IDE0060 ' Remove unused parameter

  ''' <summary>
  ''' Closing is always cancelled here. ExitApplication ends the process itself, so answering No
  ''' leaves the window open.
  ''' </summary>
  Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

    e.Cancel = True

    ExitApplication()

  End Sub

  Private Sub ExitApplication()

    If My.Settings.PromptOnExit Then

      If MsgBox("Do you want to Exit?", vbYesNo, APPLICATIONNAMEANDVERSION) = vbNo Then
        Exit Sub
      End If
    End If

    ' Pumps pending messages so the dialog is gone from the screen before the wait begins.
    System.Windows.Forms.Application.DoEvents()

    Try
      ' CancelAsync only sets CancellationPending; the monitoring loop must check it. IsBusy is
      ' cleared through the completion posted to the UI thread, so the DoEvents pumping is what
      ' lets this loop finish. If the worker was never created, the call throws and the wait is
      ' skipped.
      ReadHFDLActiveFrequenciesDataBackgroundWorker.CancelAsync()

      While ReadHFDLActiveFrequenciesDataBackgroundWorker.IsBusy
        System.Windows.Forms.Application.DoEvents()
        Sleep(10)
      End While
    Catch ex As Exception
    End Try

    ' Bounds are saved only in the Normal state, so minimized or maximized sizes are never stored.
    If WindowState = FormWindowState.Normal Then
      My.Settings.MainFormSettings = SetFormSettings(Left, Top, Height, Width)
      My.Settings.Save()
    End If

    End

  End Sub

  ''' <summary>
  ''' The main form stays disabled while the colours and fonts form is shown; SelectedForm records
  ''' which options form is open.
  ''' </summary>
  Private Sub OptionsColoursAndFontsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OptionsColoursAndFontsToolStripMenuItem.Click
    SelectedForm = DisplayFormEnum.SELECTEDFORMOPTIONSCOLOURSFONTS
    Enabled = False
    My.Forms.OptionsColoursFontsForm.Visible = True
    My.Forms.OptionsColoursFontsForm.Activate()
  End Sub

End Class
