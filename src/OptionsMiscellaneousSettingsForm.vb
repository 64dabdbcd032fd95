' A settings dialog that loads the program's miscellaneous options from My.Settings into its
' controls and saves them back. Load fills the controls and keeps each original value in an
' Existing field. Save checks the port number, writes every setting, and compares the new values
' with those Existing fields to raise change flags. After the form closes, the caller reads those
' flags through the Get functions. Load clears the flags, so they stay False when the user
' cancels.
Option Explicit On
Option Strict On

Public Class OptionsMiscellaneousSettingsForm

    ''' <summary>
    ''' Set by FormChanged when the user edits a control, and cleared by a successful save.
    ''' FormClosing reads it to decide whether to warn that changes were discarded.
    ''' </summary>
    Private OptionsMiscellaneousSettingsChangeMade As Boolean = False
    ''' <summary>
    ''' Stays False until Load has finished. Load assigns control values, which raises change
    ''' events, and this flag keeps FormChanged from counting those as user edits.
    ''' </summary>
    Private OptionsMiscellaneousSettingsFormLoaded As Boolean = False

    ''' <summary>
    ''' The Existing fields hold the values read at load time. Save compares against them so that
    ''' only real changes raise the flags below.
    ''' </summary>
    Private ExistingPortNumber As Integer = 0

    Private ExistingDisplayDateColumns As Boolean = False
    Private ExistingDisplayDateAndTime As Boolean = False
    Private ExistingDisplayDayAndTime As Boolean = False
    Private ExistingDisplayTime As Boolean = False
    Private ExistingDisplayHomeFrequencies As Boolean = False
    Private ExistingDisplayFormat As String = ""
    Private ExistingDisplayFullGroundStationNames As Boolean = False

    Private ExistingHomeSquitterTimeout As Integer = 0
    Private ExistingGroundStationTimeout As Integer = 0

    ''' <summary>
    ''' Result flags for the caller, exposed through the Get functions. Only the save handler sets
    ''' them to True.
    ''' </summary>
    Private NewDateFormatRequired As Boolean = False
    Private NewDisplayFormatRequired As Boolean = False

    Private RefreshRequired As Boolean = False
    Private DisplayGroundStationNames As Boolean = False
    Private ChangeDateColumns As Boolean = False

    ''' <summary>
    ''' True when the date-columns checkbox differs from its value at load. It does not hold the new
    ''' checkbox value itself.
    ''' </summary>
    Public Function GetChangeDateColumns() As Boolean

        Return ChangeDateColumns

    End Function

    Public Function GetNewDateFormatRequired() As Boolean

        Return NewDateFormatRequired

    End Function

    Public Function GetNewDisplayFormatRequired() As Boolean

        Return NewDisplayFormatRequired

    End Function

    Public Function GetRefreshRequired() As Boolean

        Return RefreshRequired

    End Function

    ''' <summary>
    ''' Reports whether the full-ground-station-names option changed. It does not report that
    ''' option's value.
    ''' </summary>
    Public Function GetDisplayGroundStationNames() As Boolean

        Return DisplayGroundStationNames

    End Function

    Private Sub OptionsMiscellaneousSettingsForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        NewDateFormatRequired = False
        NewDisplayFormatRequired = False
        RefreshRequired = False
        DisplayGroundStationNames = False
        ChangeDateColumns = False

        ' A stored port of zero or less counts as unassigned. The textbox shows NOTASSIGNED, which
        ' later fails the numeric check in Save.
        If My.Settings.InputPortNumber > 0 Then
            InputPortNumberTextBox.Text = CStr(My.Settings.InputPortNumber)
            ExistingPortNumber = My.Settings.InputPortNumber
        Else
            InputPortNumberTextBox.Text = NOTASSIGNED
            ExistingPortNumber = 0
        End If

        ' If the stored format matches neither text, no button is checked and
        ' ExistingDisplayFormat stays empty. Save then stores the by-frequency format, which
        ' differs from the empty snapshot, so NewDisplayFormatRequired becomes True.
        If My.Settings.DisplayDataGridFormat = DISPLAYDATAGRIDFORMATBYGROUNDSTATIONTEXT Then
            DisplayByGroundStationRadioButton.Checked = True
            ExistingDisplayFormat = DISPLAYDATAGRIDFORMATBYGROUNDSTATIONTEXT
        ElseIf My.Settings.DisplayDataGridFormat = DISPLAYDATAGRIDFORMATBYFREQUENCYTEXT Then
            DisplayByFrequencyRadioButton.Checked = True
            ExistingDisplayFormat = DISPLAYDATAGRIDFORMATBYFREQUENCYTEXT
        End If

        ' Makes sure at least one time format is selected, defaulting to date and time. This
        ' default is saved at once, even if the dialog is later cancelled.
        If My.Settings.DataGridDisplayDateAndTime = False And My.Settings.DataGridDisplayDayAndTime = False And My.Settings.DataGridDisplayTime = False Then
            My.Settings.DataGridDisplayDateAndTime = True
            My.Settings.Save()
        End If

        If My.Settings.DataGridDisplayDateAndTime = True Then
            DisplayDateAndTimeRadioButton.Checked = True
        End If

        If My.Settings.DataGridDisplayDayAndTime = True Then
            DisplayDayAndTimeRadioButton.Checked = True
        End If

        If My.Settings.DataGridDisplayTime = True Then
            DisplayTimeRadioButton.Checked = True
        End If

        ExistingDisplayDateAndTime = My.Settings.DataGridDisplayDateAndTime
        ExistingDisplayDayAndTime = My.Settings.DataGridDisplayDayAndTime
        ExistingDisplayTime = My.Settings.DataGridDisplayTime

        DisplayDateColumnsCheckBox.Checked = My.Settings.DataGridDisplayDateColumns
        ExistingDisplayDateColumns = My.Settings.DataGridDisplayDateColumns

        DisplayFullGroundStationNameCheckBox.Checked = My.Settings.DisplayFullGroundStationNames
        ExistingDisplayFullGroundStationNames = My.Settings.DisplayFullGroundStationNames

        ' The range must be set before Value. A stored timeout outside 1 to 99 makes the Value
        ' assignment throw ArgumentOutOfRangeException.
        HomeSquitterTimeoutNumericUpDown.Minimum = 1
        HomeSquitterTimeoutNumericUpDown.Maximum = 99
        HomeSquitterTimeoutNumericUpDown.Value = My.Settings.HomeSquitterTimeout
        ExistingHomeSquitterTimeout = My.Settings.HomeSquitterTimeout

        GroundStationTimeoutNumericUpDown.Minimum = 1
        GroundStationTimeoutNumericUpDown.Maximum = 99
        GroundStationTimeoutNumericUpDown.Value = My.Settings.GroundStationTimeout
        ExistingGroundStationTimeout = My.Settings.GroundStationTimeout

        PromptOnExitCheckBox.Checked = My.Settings.PromptOnExit
        SaveDatabaseOnExitCheckBox.Checked = My.Settings.SaveDatabaseOnExit

        ' While the application is running, the port and display format cannot be edited. The
        ' disabled controls keep their loaded values, so Save writes them back unchanged.
        If ApplicationStatus = ApplicationStatusEnum.APPLICATIONSTATUSRUNNING Then
            InputPortNumberLabel.Enabled = False
            InputPortNumberTextBox.Enabled = False
            DisplayFormatPanel.Enabled = False
        End If

        Dim FormSettings As FormSettingsModule.FormSettingsStructure = GetFormSettings(My.Settings.OptionsMiscellaneousSettingsFormSettings)

        ' An X of zero means no saved position, so the default start position stays in effect.
        If FormSettings.FormX <> 0 Then
            StartPosition = FormStartPosition.Manual
            Left = FormSettings.FormX
            Top = FormSettings.FormY
        End If

        OptionsMiscellaneousSettingsChangeMade = False
        ' Set last, so change events raised by the assignments above were ignored.
        OptionsMiscellaneousSettingsFormLoaded = True

    End Sub

    ''' <summary>
    ''' Any invalid port exits before anything is written and leaves the dialog open for correction.
    ''' </summary>
    Private Sub MiscellaneousSettingsSaveButton_Click(sender As Object, e As EventArgs) Handles MiscellaneousSettingsSaveButton.Click

        If IsNumeric(InputPortNumberTextBox.Text) = True Then
            ' The rounded value is range-checked. For example, "65535.4" rounds to 65535 and
            ' passes, while "0.4" rounds to 0 and is rejected.
            If Math.Round(CDbl(InputPortNumberTextBox.Text)) > 0 AndAlso Math.Round(CDbl(InputPortNumberTextBox.Text)) <= 65535 Then
                My.Settings.InputPortNumber = CInt(InputPortNumberTextBox.Text)
            Else
                MsgBox("Input Port Number must be from 1 to 65535", vbOKOnly Or vbExclamation, APPLICATIONNAMEANDVERSION)
                Exit Sub
            End If
            My.Settings.InputPortNumber = CInt(InputPortNumberTextBox.Text)
        Else
            MsgBox("Input Port Number must be numeric", vbOKOnly Or vbExclamation, APPLICATIONNAMEANDVERSION)
            Exit Sub
        End If

        ' NumericUpDown.Value is Decimal and is compared with the Integer snapshot. A refresh is
        ' flagged only when a timeout actually changed.
        If HomeSquitterTimeoutNumericUpDown.Value <> ExistingHomeSquitterTimeout Then
            My.Settings.HomeSquitterTimeout = CInt(HomeSquitterTimeoutNumericUpDown.Value)
            RefreshRequired = True
        End If

        If GroundStationTimeoutNumericUpDown.Value <> ExistingGroundStationTimeout Then
            My.Settings.GroundStationTimeout = CInt(GroundStationTimeoutNumericUpDown.Value)
            RefreshRequired = True
        End If

        My.Settings.PromptOnExit = PromptOnExitCheckBox.Checked
        My.Settings.SaveDatabaseOnExit = SaveDatabaseOnExitCheckBox.Checked

        ' Only a change from the loaded value updates the setting and raises the flag.
        If ExistingDisplayFullGroundStationNames <> DisplayFullGroundStationNameCheckBox.Checked Then
            My.Settings.DisplayFullGroundStationNames = DisplayFullGroundStationNameCheckBox.Checked
            DisplayGroundStationNames = True
        End If

        ' Any state other than by-ground-station is saved as by-frequency. The flag compares the
        ' stored text with the snapshot taken at load.
        If DisplayByGroundStationRadioButton.Checked = True Then
            My.Settings.DisplayDataGridFormat = DISPLAYDATAGRIDFORMATBYGROUNDSTATIONTEXT
            If My.Settings.DisplayDataGridFormat <> ExistingDisplayFormat Then
                NewDisplayFormatRequired = True
            End If
        Else
            My.Settings.DisplayDataGridFormat = DISPLAYDATAGRIDFORMATBYFREQUENCYTEXT
            If My.Settings.DisplayDataGridFormat <> ExistingDisplayFormat Then
                NewDisplayFormatRequired = True
            End If
        End If

        My.Settings.DataGridDisplayDateColumns = DisplayDateColumnsCheckBox.Checked

        If ExistingDisplayDateColumns <> DisplayDateColumnsCheckBox.Checked Then
            ChangeDateColumns = True
        End If

        My.Settings.DataGridDisplayDateAndTime = DisplayDateAndTimeRadioButton.Checked
        My.Settings.DataGridDisplayDayAndTime = DisplayDayAndTimeRadioButton.Checked
        My.Settings.DataGridDisplayTime = DisplayTimeRadioButton.Checked

        ' The position is stored only in the normal window state, because Left and Top are not the
        ' restorable position when minimized or maximized. The two size arguments are passed as 0.
        If WindowState = FormWindowState.Normal Then
            My.Settings.OptionsMiscellaneousSettingsFormSettings = SetFormSettings(Left, Top, 0, 0)
        End If

        My.Settings.Save()

        SyncLock (SyncLocks.DatatableDataLock)
            ' The comparison with the snapshot is made while holding SyncLocks.DatatableDataLock.
            If ExistingDisplayDateAndTime <> DisplayDateAndTimeRadioButton.Checked Or ExistingDisplayDayAndTime <> DisplayDayAndTimeRadioButton.Checked Or ExistingDisplayTime <> DisplayTimeRadioButton.Checked Then
                NewDateFormatRequired = True
            End If
        End SyncLock

        ' Cleared before Close so that FormClosing does not report saved changes as discarded.
        OptionsMiscellaneousSettingsChangeMade = False

        Close()

    End Sub

    Private Sub MiscellaneousSettingsCancelButton_Click(sender As Object, e As EventArgs) Handles MiscellaneousSettingsCancelButton.Click

        Close()

    End Sub

    ''' <summary>
    ''' Runs whichever way the form closes: Save, Cancel, or the window's close box. MainForm is
    ''' always re-enabled and activated here.
    ''' </summary>
    Private Sub OptionsMiscellaneousSettingsForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing

        If OptionsMiscellaneousSettingsChangeMade = True Then
            MsgBox("Changes discarded", vbOKOnly Or vbInformation, APPLICATIONNAMEANDVERSION)
        End If

        MainForm.Enabled = True
        MainForm.Activate()

    End Sub

    ''' <summary>
    ''' One handler for every editable control. It marks the form as changed only after Load has
    ''' completed.
    ''' </summary>
    Private Sub FormChanged(sender As Object, e As EventArgs) Handles _
        DisplayDayAndTimeRadioButton.CheckedChanged, _
        PromptOnExitCheckBox.CheckedChanged, _
        SaveDatabaseOnExitCheckBox.CheckedChanged, _
        InputPortNumberTextBox.TextChanged, _
        DisplayTimeRadioButton.CheckedChanged, _
        DisplayDateAndTimeRadioButton.CheckedChanged, _
        GroundStationTimeoutNumericUpDown.ValueChanged, _
        HomeSquitterTimeoutNumericUpDown.ValueChanged, _
        DisplayByFrequencyRadioButton.CheckedChanged, _
        DisplayByGroundStationRadioButton.CheckedChanged, _
        DisplayFullGroundStationNameCheckBox.CheckedChanged, _
        DisplayDateColumnsCheckBox.CheckedChanged

        If OptionsMiscellaneousSettingsFormLoaded = True Then
            OptionsMiscellaneousSettingsChangeMade = True
        End If

    End Sub

End Class
