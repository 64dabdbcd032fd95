Imports System.IO

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region " OPTIONS MENU "

    ' OPTIONS MENU

    ' ***************************************************************************************************************************************************
    '
    ' Options Menu 
    '
    ' ***************************************************************************************************************************************************

    ''' <summary>
    ''' OptionsMiscellaneousSettingsToolStripMenuItem handler - makes OptionsMiscellaneousSettingsForm visible
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub OptionsMiscellaneousSettingsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OptionsMiscellaneousSettingsToolStripMenuItem.Click

        ' Setting Me.Enabled to False raises EnabledChanged, but that handler acts only when
        ' Enabled becomes True again, after the dialog re-enables this form.
        SelectedForm = MainModule.DisplayFormEnum.SELECTEDFORMOPTIONSMISCELLANEOUSSETTINGS

        ' disable mainform so options form has focus
        Me.Enabled = False

        ' make the options monitoring settings form visible
        OptionsMiscellaneousSettingsForm.Visible = True
        ' Activate is called after Visible because the disabled main form cannot keep focus.
        OptionsMiscellaneousSettingsForm.Activate()

    End Sub


    ''' <summary>
    '''  OptionsLogFilesToolStripMenuItem handler - makes OptionsLogFilesForm visible
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub OptionsLogFilesToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OptionsLogFilesToolStripMenuItem.Click

        ' SelectedForm is set before disabling, as in the other option handlers.
        SelectedForm = MainModule.DisplayFormEnum.SELECTEDFORMOPTIONSLOGFILES

        ' disable mainform so options form has focus
        Me.Enabled = False

        ' make the options log file settings form visible
        OptionsLogFilesForm.Visible = True
        OptionsLogFilesForm.Activate()

    End Sub


    ''' <summary>
    ''' OptionsFilesAndFoldersDatabasesToolStripMenuItem handler - makes OptionsFilesAndFoldersDatabasesForm visible
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub OptionsFilesAndFoldersDatabasesToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OptionsFilesAndFoldersDatabasesToolStripMenuItem.Click

        ' SelectedForm is set before disabling, as in the other option handlers.
        SelectedForm = MainModule.DisplayFormEnum.SELECTEDFORMOPTIONSFILESANDFOLDERSDATABASES

        ' disable mainform so options form has focus
        Me.Enabled = False

        ' make the options files and folder settings form visible
        OptionsFilesAndFoldersDatabasesForm.Visible = True
        OptionsFilesAndFoldersDatabasesForm.Activate()

    End Sub


    ''' <summary>
    ''' OptionsFilesAndFoldersOtherToolStripMenuItem handler - makes OptionsFilesAndFoldersOthersForm vidible 
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub OptionsFilesAndFoldersOthersToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OptionsFilesAndFoldersOthersToolStripMenuItem.Click

        ' SelectedForm is set before disabling, as in the other option handlers.
        SelectedForm = MainModule.DisplayFormEnum.SELECTEDFORMOPTIONSFILESANDFOLDERSOTHERS

        ' disable mainform so options form has focus
        Me.Enabled = False

        ' make the options files and folder settings form visible
        OptionsFilesAndFoldersOthersForm.Visible = True
        OptionsFilesAndFoldersOthersForm.Activate()

    End Sub


    ''' <summary>
    ''' Handles changes needed based on changes in the options forms - at the moment most of them do not need any more processing.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub MainForm_EnabledChanged(sender As Object, e As EventArgs) Handles Me.EnabledChanged

        ' execute any messages in the queue
        Application.DoEvents()

        ' if new columns width required, changes as in main form load
        ' if new format selected, changes passively dependent on it not controlled here
        ' if new columns made visible / invisible, changes for columns based on display format in Options
        ' if new date format selected, changes described in Options
        ' if new ground station format selected, changes described in Options
        ' if refresh required, changes describedin options
        ' if show only four decimal displayed required, has no relevance
        ' if new transmitted times required, has no relevanece
        ' if new station or frequency selected, has no relevance 

        ' react only if disable has just been set to false, which it is set to true
        If Me.Enabled Then

            ' Only the cases below react; closing the log files or database folders dialog leaves
            ' the grid as it is.
            Select Case SelectedForm

                Case MainModule.DisplayFormEnum.SELECTEDFORMOPTIONSCOLOURSFONTS


                    ' update the grid and ACARS message column display to show selected colour/font
                    SyncLock MainModule.SyncLocks.DatatableDataLock
                        ' RefreshActiveFrequencyDisplay is always called while holding
                        ' DatatableDataLock.
                        RefreshActiveFrequencyDisplay()
                    End SyncLock

                ' During initialisation the startup sequence loads the form, so nothing is done
                ' here.
                Case MainModule.DisplayFormEnum.SELECTEDFORMOPTIONSFILESANDFOLDERSOTHERS

                    ' if the application status is running, we are just changing it not inititalising the CurrentConfiguration (the 1st form hides)
                    If MainModule.ApplicationStatus = MainModule.ApplicationStatusEnum.APPLICATIONSTATUSINITIALISATION Then

                        ' LoadMainForm to populate the combos correctly
                        Exit Select

                    End If

                    ' if new system files required
                    If OptionsFilesAndFoldersOthersForm.GetNewSystemTableRequired = True Then

                        ' load system table - main form needs to be loaded first
                        LoadHFDLSystemTable(My.Settings.HFDLSystemTableFilename)
                        ' The system table is loaded before LoadMainForm rebuilds the grid.
                        LoadMainForm()

                    End If

                ' As above, startup handles loading while the application is initialising.
                Case MainModule.DisplayFormEnum.SELECTEDFORMOPTIONSMISCELLANEOUSSETTINGS

                    ' if the application status is running, we are just changing it not inititalising the CurrentConfiguration (the 1st form hides)
                    If MainModule.ApplicationStatus = MainModule.ApplicationStatusEnum.APPLICATIONSTATUSINITIALISATION Then

                        ' main load form will call LoadMainForm correctly
                        Exit Select

                    End If

                    ' if date to be changed
                    If OptionsMiscellaneousSettingsForm.GetChangeDateColumns = True Then

                        ' now set the columns visible and invisible based on DataGridDisplayDateColumns, dependent on DispayDatagridFormat
                        ' dependent on SQ columns being put last in the setup of the two datatables for display
                        Dim ActiveFrequencyColumnName As String = "ReceivedAt"
                        ' Only names that start with "ReceivedAt" are touched, so ReceivedAt1 to
                        ' ReceivedAt4 qualify and ReceivedSQAt never does. By ground station every
                        ' ReceivedAtN column follows DataGridDisplayDateColumns; by frequency only
                        ' names ending in "1" do and the others keep their current visibility.
                        For ColumnNumber = 0 To ActiveFrequencyDataGrid.Columns.Count - 1

                            ' if column is an HFDL column
                            If Microsoft.VisualBasic.Left(ActiveFrequencyDataGrid.Columns(ColumnNumber).Name, Len(ActiveFrequencyColumnName)) = ActiveFrequencyColumnName Then

                                ' if displayed by Ground Station
                                If My.Settings.DisplayDataGridFormat = DISPLAYDATAGRIDFORMATBYGROUNDSTATIONTEXT Then
                                    If My.Settings.DataGridDisplayDateColumns = True Then
                                        ActiveFrequencyDataGrid.Columns(ColumnNumber).Visible = True
                                    Else
                                        ActiveFrequencyDataGrid.Columns(ColumnNumber).Visible = False
                                    End If
                                Else
                                    ' if no the 1's eg 1 not 5  for non HFDL 
                                    If Microsoft.VisualBasic.Right(ActiveFrequencyDataGrid.Columns(ColumnNumber).Name, 1) = "1" Then
                                        If My.Settings.DataGridDisplayDateColumns = True Then
                                            ActiveFrequencyDataGrid.Columns(ColumnNumber).Visible = True
                                        Else
                                            ActiveFrequencyDataGrid.Columns(ColumnNumber).Visible = False
                                        End If
                                    End If
                                End If
                            End If
                        Next

                    End If

                    ' if ground station name to be changed
                    If OptionsMiscellaneousSettingsForm.GetDisplayGroundStationNames = True Then

                        ' as we swap between full and short names we don't know what happened before so remove all the names anyway if just set to short names
                        Dim RowNumber As Integer
                        Dim SystemTableEntry() As String = {}

                        ' The listener writes these rows under the same lock.
                        SyncLock MainModule.SyncLocks.DatatableDataLock
                            ' if ground station names need shortening
                            If My.Settings.DisplayFullGroundStationNames = True Then

                                ' in both tables (although we only display one of them)
                                If My.Settings.DisplayDataGridFormat = DISPLAYDATAGRIDFORMATBYGROUNDSTATIONTEXT Then
                                    ' Only the table for the current display format is updated. A row
                                    ' with no matching SystemTable entry keeps its current display
                                    ' name.
                                    For Each DataRow In DisplayDataTableByGroundStation.Rows

                                        ' loop through the SystemTable to find the matching groundstation name and add the country name
                                        For RowNumber = 0 To SystemTable.Length - 1
                                            ' Each SystemTable entry needs at least three
                                            ' comma-separated fields: field 1 is matched against
                                            ' GroundStationName and field 2 is appended. For
                                            ' "x,Name,Country" the display name becomes "Name,
                                            ' Country".
                                            SystemTableEntry = Split(SystemTable(RowNumber), ",")
                                            If DataRow("GroundStationName") = SystemTableEntry(1) Then
                                                DataRow("DisplayGroundStationName") = SystemTableEntry(1) + ", " + SystemTableEntry(2)
                                                Exit For
                                            End If
                                        Next
                                    Next
                                Else
                                    For Each DataRow In DisplayDataTableByFrequency.Rows

                                        ' loop through the SystemTable to find the matching groundstation name and add the country name
                                        For RowNumber = 0 To SystemTable.Length - 1
                                            SystemTableEntry = Split(SystemTable(RowNumber), ",")
                                            If DataRow("GroundStationName") = SystemTableEntry(1) Then
                                                DataRow("DisplayGroundStationName") = SystemTableEntry(1) + ", " + SystemTableEntry(2)
                                                Exit For
                                            End If
                                        Next
                                    Next
                                End If
                            Else
                                If My.Settings.DisplayDataGridFormat = DISPLAYDATAGRIDFORMATBYGROUNDSTATIONTEXT Then
                                    For Each DataRow In DisplayDataTableByGroundStation.Rows
                                        ' Short names copy the plain GroundStationName back, which
                                        ' removes any country added earlier.
                                        DataRow("DisplayGroundStationName") = DataRow("GroundStationName")
                                    Next
                                Else
                                    For Each DataRow In DisplayDataTableByFrequency.Rows
                                        DataRow("DisplayGroundStationName") = DataRow("GroundStationName")
                                    Next
                                End If
                            End If
                        End SyncLock

                        ' update the grid look based on any colour/font changes
                        SyncLock MainModule.SyncLocks.DatatableDataLock
                            RefreshActiveFrequencyDisplay()
                        End SyncLock

                    End If

                    ' if date format required
                    If OptionsMiscellaneousSettingsForm.GetNewDateFormatRequired = True Then

                        ' swap the columns back to non formatted dates by reassigning them all from the unformatted columns
                        ' doesn't matter which of the variants (SQ or none) are used as they are today
                        ' Format received dates
                        Dim ReceivedFormat As String = ""
                        ' Precedence is date-and-time, then day-and-time, then time. "dd\/HH:mm"
                        ' shows day of month, a slash, then 24-hour time, e.g. 07/14:05.
                        If My.Settings.DataGridDisplayDateAndTime = True Then
                            ReceivedFormat = APPDATEANDTIMEFORMATWITHSPACE
                        ElseIf My.Settings.DataGridDisplayDayAndTime = True Then
                            ReceivedFormat = "dd\/HH:mm"
                        ElseIf My.Settings.DataGridDisplayTime = True Then
                            ReceivedFormat = TIMEFORMATHOURSMINS
                        Else
                            ' The loops below still run after this message, with ReceivedFormat
                            ' unchanged.
                            MsgBox("NO DATE FORMAT")
                        End If
                        ' The listener writes these rows under the same lock.
                        SyncLock MainModule.SyncLocks.DatatableDataLock
                            ' if display by ground station grid
                            If My.Settings.DisplayDataGridFormat = DISPLAYDATAGRIDFORMATBYGROUNDSTATIONTEXT Then
                                ' Display strings are rebuilt from the SORT* columns, never from
                                ' themselves, so switching formats repeatedly does not compound. A
                                ' null SORT value leaves its display column as it was.
                                For Each MessagesRow In DisplayDataTableByGroundStation.Rows
                                    If MessagesRow("SORTReceivedSQAt") IsNot DBNull.Value Then
                                        MessagesRow("ReceivedSQAt") = Format(MessagesRow("SORTReceivedSQAt"), ReceivedFormat)
                                    End If
                                    For i = 1 To MAXNUMBEROFFREQUENCIES
                                        If MessagesRow("SORTReceivedAt" & i) IsNot DBNull.Value Then
                                            MessagesRow("ReceivedAt" & i) = Format(MessagesRow("SORTReceivedAt" & i), ReceivedFormat)
                                        End If
                                    Next
                                Next

                            Else
                                For Each MessagesRow In DisplayDataTableByFrequency.Rows
                                    If MessagesRow("SORTReceivedSQAt") IsNot DBNull.Value Then
                                        MessagesRow("ReceivedSQAt") = Format(MessagesRow("SORTReceivedSQAt"), ReceivedFormat)
                                    End If
                                    For i = 1 To MAXNUMBEROFFREQUENCIES
                                        If MessagesRow("SORTReceivedAt" & i) IsNot DBNull.Value Then
                                            MessagesRow("ReceivedAt" & i) = Format(MessagesRow("SORTReceivedAt" & i), ReceivedFormat)
                                        End If
                                    Next
                                Next
                            End If
                        End SyncLock


                        ' update the grid look based on any colour/font changes
                        SyncLock MainModule.SyncLocks.DatatableDataLock
                            RefreshActiveFrequencyDisplay()
                        End SyncLock

                    End If

                    ' LoadMainForm rebuilds the columns and the displayed table for the chosen
                    ' format.
                    If OptionsMiscellaneousSettingsForm.GetNewDisplayFormatRequired = True Then


                        ' set up dislay format columns and reload DataTabledisplay based on selection between groundstation viewer
                        ' and frequency viewer for all combinations groundstation/frequency - 
                        LoadMainForm()

                    End If

                    If OptionsMiscellaneousSettingsForm.GetRefreshRequired = True Then

                        ' update the grid look based on any display format colour/font changes
                        SyncLock MainModule.SyncLocks.DatatableDataLock
                            RefreshActiveFrequencyDisplay()
                        End SyncLock

                    End If

            End Select

            ' execute any messages in the queue
            Application.DoEvents()

        End If

    End Sub

#End Region

#Region "ACTIVEFREQUENCY DATAGRID HANDLERS"

    ' ***************************************************************************************************************************************************
    '
    ' ActiveFrequency Data Grid Handlers
    '
    ' ***************************************************************************************************************************************************

    ''' <summary>
    ''' ActiveFrequencyDataGrid_DataError handler - just cancel error as it is dealt with in the datagridmouse event handler, to display the error
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub ActiveFrequencyDataGrid_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles ActiveFrequencyDataGrid.DataError

        ' Setting e.Cancel and e.ThrowException below keeps DataGridView from raising the error
        ' itself. The error is only logged and flagged.
        Dim Message As String

        ' Every debug file write in this handler takes WriteToDebugDataFileDatalock.
        SyncLock (MainModule.SyncLocks.WriteToDebugDataFileDatalock)
            WriteToDebugOutputFile("ActiveFrequencyDataGrid_DataError @ " + Format(Now.ToUniversalTime, FULLDATETIMESTAMP) + " UTC", False)
        End SyncLock

        ' cancel data grid error or it keeps popping up
        e.Cancel = True

        SyncLock (MainModule.SyncLocks.WriteToDebugDataFileDatalock)
            WriteToDebugOutputFile("ActiveFrequencyDataGrid_DataError - after e.Cancel @ " + Format(Now.ToUniversalTime, FULLDATETIMESTAMP) + " UTC", False)
        End SyncLock

        Message = ""
        ' The Context name is followed by the extra text with no separator, e.g. Commit gives
        ' "Error happened CommitCommit error". A combined flags value matches none of the single
        ' checks below.
        Message = "Error happened " + e.Context.ToString()
        If e.Context = DataGridViewDataErrorContexts.Commit Then
            Message = Message + "Commit error"
        End If
        If e.Context = DataGridViewDataErrorContexts.CurrentCellChange Then
            Message = Message + "Cell change"
        End If
        If e.Context = DataGridViewDataErrorContexts.Parsing Then
            Message = Message + "parsing error"
        End If
        If e.Context = DataGridViewDataErrorContexts.LeaveControl Then
            Message = Message + "leave control error"
        End If
        ' Uses the grid row index directly as a DisplayDataTable position, so grid row order must
        ' match the table order.
        Message += " Row = " + CStr(e.RowIndex) + " GroundStation = " & DisplayDataTable.Rows(e.RowIndex)("GroundStationName") & " Column = " & e.ColumnIndex & " " & DisplayDataTable.Rows(e.RowIndex)(e.ColumnIndex)
        SyncLock (MainModule.SyncLocks.WriteToDebugDataFileDatalock)
            WriteToDebugOutputFile("ActiveFrequencyDataGrid_DataError - " + Message + vbNewLine + " after ThrowException @ " + Format(Now.ToUniversalTime, FULLDATETIMESTAMP) + " UTC", False)
        End SyncLock

        ' throw exception to join mousedown event to
        e.ThrowException = False

        ' set captured error for display when mouse down required
        DataGridDataError = True

        SyncLock (MainModule.SyncLocks.WriteToDebugDataFileDatalock)
            WriteToDebugOutputFile("ActiveFrequencyDataGrid_DataError - after ThrowException @ " + Format(Now.ToUniversalTime, FULLDATETIMESTAMP) + " UTC", False)
        End SyncLock

    End Sub

    ''' <summary>
    ''' ActiveFrequencyDataGrid_MouseDown handler
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub ActiveFrequencyDataGrid_MouseDown(sender As Object, e As MouseEventArgs) Handles ActiveFrequencyDataGrid.MouseDown

        Dim ActiveFrequencyHitTestInfo As System.Windows.Forms.DataGridView.HitTestInfo = Nothing
        Dim DataRows() As DataRow = Nothing

        Dim SelectedRowGroundStationId As Integer = 0
        Dim SelectedRowFrequency As Integer = 0
        Dim ActiveFrequencyRow As Integer = 0
        Dim ActiveFrequencyRowGroundStationId As Integer = 0
        Dim ActiveFrequencyRowFrequency As Integer = 0

        Try

            ' get the event location
            ActiveFrequencyHitTestInfo = ActiveFrequencyDataGrid.HitTest(e.X, e.Y)

            ' if the event location is a cell, get the HFDLEfficacy data and place it in the station
            If ActiveFrequencyHitTestInfo.RowIndex >= 0 And ActiveFrequencyHitTestInfo.Type = DataGridViewHitTestType.Cell Then

                ' The lock covers the grid reads and the table edits together, so the old row is
                ' cleared and the new row marked as one step.
                SyncLock MainModule.SyncLocks.DatatableDataLock

                    ' save the row index for later setting of the row selected 
                    ActiveFrequencyRow = ActiveFrequencyHitTestInfo.RowIndex

                    ' save the ground station for this selected row
                    ActiveFrequencyRowGroundStationId = CInt(ActiveFrequencyDataGrid.Rows(ActiveFrequencyHitTestInfo.RowIndex).Cells("HFDLGndStnId").Value)
                    ' A null Frequency1 is treated as 0, both here and for the previously selected
                    ' row.
                    If ActiveFrequencyDataGrid.Rows(ActiveFrequencyHitTestInfo.RowIndex).Cells("Frequency1").Value IsNot DBNull.Value Then
                        ActiveFrequencyRowFrequency = ActiveFrequencyDataGrid.Rows(ActiveFrequencyHitTestInfo.RowIndex).Cells("Frequency1").Value
                    Else
                        ActiveFrequencyRowFrequency = 0
                    End If


                    If My.Settings.DisplayDataGridFormat = DISPLAYDATAGRIDFORMATBYGROUNDSTATIONTEXT Then

                        ' find the current selected row if any and get its ground station
                        DataRows = DisplayDataTableByGroundStation.Select("Selected = True")

                        ' if a row selected found
                        If DataRows.Length > 0 Then
                            ' save the row ground station
                            SelectedRowGroundStationId = CInt(DataRows(0)("HFDLGndStnId"))
                            If DataRows(0)("Frequency1") IsNot DBNull.Value Then
                                SelectedRowFrequency = CInt(DataRows(0)("Frequency1"))
                            Else
                                SelectedRowFrequency = 0
                            End If
                            ' unselect any selected row 
                            DataRows(0)("Selected") = False
                        End If

                    Else

                        ' find the current selected row if any and get its ground station
                        DataRows = DisplayDataTableByFrequency.Select("Selected = True")

                        ' if a row selected found
                        If DataRows.Length > 0 Then
                            ' save the row ground station
                            SelectedRowGroundStationId = CInt(DataRows(0)("HFDLGndStnId"))
                            If DataRows(0)("Frequency1") IsNot DBNull.Value Then
                                SelectedRowFrequency = CInt(DataRows(0)("Frequency1"))
                            Else
                                SelectedRowFrequency = 0
                            End If
                            ' unselect any selected row
                            DataRows(0)("Selected") = False
                        End If
                    End If

                    ' if the event location has a different ground station, select its row in the database
                    If ActiveFrequencyRowGroundStationId <> SelectedRowGroundStationId Or ActiveFrequencyRowFrequency <> SelectedRowFrequency Then

                        If My.Settings.DisplayDataGridFormat = DISPLAYDATAGRIDFORMATBYGROUNDSTATIONTEXT Then
                            ' set the selected row value
                            ActiveFrequencyDataGrid.Rows(ActiveFrequencyRow).Cells("Selected").Value = True

                            ' get the correct row and set to selected.
                            DataRows = DisplayDataTableByGroundStation.Select("HFDLGndStnId = " & ActiveFrequencyRowGroundStationId)
                            ' DataRows(0) needs at least one match. With none, the index error
                            ' goes to the Catch below and is reported through ErrorDisplay.
                            DataRows(0)("Selected") = True
                        Else

                            ' set the selected row value
                            ActiveFrequencyDataGrid.Rows(ActiveFrequencyRow).Cells("Selected").Value = True

                            ' get the correct row and set to selected.
                            If ActiveFrequencyRowFrequency = 0 Then
                                ' With no Frequency1 the row is found by station id alone, and the
                                ' first match is marked.
                                DataRows = DisplayDataTableByFrequency.Select("HFDLGndStnId = " & ActiveFrequencyRowGroundStationId)
                                DataRows(0)("Selected") = True
                            Else
                                ' Both values are Integers, so the filter needs no quoting.
                                DataRows = DisplayDataTableByFrequency.Select("HFDLGndStnId = " & ActiveFrequencyRowGroundStationId & " And Frequency1 = " & ActiveFrequencyRowFrequency)
                                DataRows(0)("Selected") = True
                            End If

                        End If

                    End If

                End SyncLock

            End If

        Catch ex As Exception

            ' do a message string just incase exception is null
            Dim Message As String = ""

            ' set up error message
            ErrorDisplay.SetErrorMessage(ex.Message)
            ErrorDisplay.SetErrorValues(Message)
            ErrorDisplay.SetOriginatingCode("ActiveFrequencyDataGrid_MouseDown")
            ErrorDisplay.ProcessErrorMessage(True, "", True)

        End Try

    End Sub


    ''' <summary>
    ''' ActiveFrequencyDataGrid_MouseUp handler - unselect all rows, as if app has focus selecting a row will select its database row.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub ActiveFrequencyDataGrid_MouseUp(sender As Object, e As MouseEventArgs) Handles ActiveFrequencyDataGrid.MouseUp

        ' update the grid look based on any colour/font changes
        SyncLock MainModule.SyncLocks.DatatableDataLock
            ' The refresh runs first, and then the grid's own selection highlight is cleared, so
            ' only the Selected column marks the chosen row.
            RefreshActiveFrequencyDisplay()
        End SyncLock

        ' clear all selections as they are done by the row selector
        ActiveFrequencyDataGrid.ClearSelection()

    End Sub

    ''' <summary>
    ''' ActiveFrequencyDataGrid_ColumnWidthChanged handler
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub ActiveFrequencyDataGrid_ColumnWidthChanged(sender As Object, e As DataGridViewColumnEventArgs) Handles ActiveFrequencyDataGrid.ColumnWidthChanged

        ' save it
        SaveActiveFrequencyDataGridColumnsWidths()

    End Sub

    ''' <summary>
    ''' SaveActiveFrequencyDataGridColumnsWidths - set the column widths list and save it in the settings
    ''' </summary>
    Private Sub SaveActiveFrequencyDataGridColumnsWidths()

        ' Widths are joined in column index order with commas, e.g. columns of 60, 120 and 45 give
        ' "60,120,45". The saved list lines up only with the same column set and order.
        Dim NewDataGridColumnWidths As String = ""

        ' if the DataGrid has been loaded
        If ActiveFrequencyDataGridLoaded Then

            ' set the column widths list to be saved to configuration
            For ColumnNumber = 0 To ActiveFrequencyDataGrid.ColumnCount - 1
                ' The grid must have at least one column here; otherwise the trim below is given a
                ' length of -1, which Left rejects.
                NewDataGridColumnWidths = NewDataGridColumnWidths + CStr(ActiveFrequencyDataGrid.Columns.Item(ColumnNumber).Width) + ","
            Next
            ' chop off last "," and set value so will be saved
            My.Settings.DataGridColumnWidths = Microsoft.VisualBasic.Left(NewDataGridColumnWidths, Len(NewDataGridColumnWidths) - 1)

            ' save this in user config
            My.Settings.Save()

        End If

    End Sub

    ''' <summary>
    ''' SaveDataGridToolStripMenuItem_Click handler - just call the save routine
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub SaveDataGridToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SaveDataGridToolStripMenuItem.Click

        SaveDataGrid()

    End Sub

#End Region

End Class
