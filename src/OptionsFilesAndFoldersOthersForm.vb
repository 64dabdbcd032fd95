Imports System.Text

Public Class OptionsFilesAndFoldersOthersForm
    ' Routine to animate the transfer of options to HFDL Active Frequencies

    Const OPTIONSFILESANDFOLDERSOTHERSFORMHEIGHT As Short = 182
    Const OPTIONSFILESANDFOLDERSOTHERSFORMWIDTH As Short = 231

    Private FilesAndFoldersOthersChangeMade As Boolean = False
    ''' <summary>
    ''' Holds the label text, placeholder included, so Save can compare it with the label directly.
    ''' </summary>
    Private ExistingSystemTableFilename As String = ""
    Private NewSystemTableRequired As Boolean = False

    ''' <summary>
    ''' True only after Save stores a different, assigned filename.
    ''' </summary>
    Public Function GetNewSystemTableRequired() As Boolean
        Return NewSystemTableRequired
    End Function

    Private Sub OptionsFilesAndFoldersOthersForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' If the application is running, then some Filename buttons are disabled

        If ApplicationStatus = ApplicationStatusEnum.APPLICATIONSTATUSRUNNING Then
            HFDLSystemTableFilenameButton.Enabled = False
            HFDLSystemTableFilenameLabel.Enabled = False
            FilesAndFoldersOthersSaveButton.Enabled = False
        End If

        ' Populate the label for HFDL System Table Filename

        If Len(My.Settings.HFDLSystemTableFilename) > 0 Then
            HFDLSystemTableFilenameLabel.Text = My.Settings.HFDLSystemTableFilename
        Else
            HFDLSystemTableFilenameLabel.Text = NOTASSIGNED
        End If
        ' Save the initial value
        ExistingSystemTableFilename = HFDLSystemTableFilenameLabel.Text

        ' Retrieve and apply form settings
        Dim OptionsFilesAndFoldersOthersFormSettings As New FormSettingsModule.FormSettingsStructure
        OptionsFilesAndFoldersOthersFormSettings = FormSettingsModule.GetFormSettings(My.Settings.OptionsFileAndFoldersOthersFormSettings)
        ' A FormX of zero counts as no saved settings, so a window saved exactly at the left edge
        ' reopens centred instead.
        If OptionsFilesAndFoldersOthersFormSettings.FormX <> 0 Then

            ' OptionsFilesAndFoldersOthersFormSettings is not empty so set size and location
            Me.StartPosition = FormStartPosition.Manual
            Me.Left = OptionsFilesAndFoldersOthersFormSettings.FormX
            Me.Top = OptionsFilesAndFoldersOthersFormSettings.FormY
            Me.Height = OPTIONSFILESANDFOLDERSOTHERSFORMHEIGHT
        End If
        ' Widths below the minimum are raised to it, so an empty settings record with a width of 0
        ' gives 231.
        If OptionsFilesAndFoldersOthersFormSettings.FormWidth < OPTIONSFILESANDFOLDERSOTHERSFORMWIDTH Then
            Me.Width = OPTIONSFILESANDFOLDERSOTHERSFORMWIDTH
        Else
            Me.Width = OptionsFilesAndFoldersOthersFormSettings.FormWidth
        End If

        ' If the application is running, then the System Table Filename button is disabled
        '   as the change can only be effected when the application is run

        If ApplicationStatus = ApplicationStatusEnum.APPLICATIONSTATUSRUNNING Then
            HFDLSystemTableFilenameButton.Enabled = False
        End If

        ' Initialise settings changes flag
        FilesAndFoldersOthersChangeMade = False
    End Sub

    Private Sub OptionsFilesAndFoldersOthersForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing

        ' Check if any changes have been made and if any have, advise that they'll be discarded

        If FilesAndFoldersOthersChangeMade Then
            ' Save clears the flag before closing, so this shows only when the browse button was
            ' used and the form then closed without saving, even if the dialog was cancelled.
            MsgBox("Changes discarded", vbOKOnly + vbInformation, APPLICATIONNAMEANDVERSION)
        End If
        ' Enable the Main Form and activate it
        MainForm.Enabled = True
        MainForm.Activate()
    End Sub

    Private Sub OptionsFilesAndFoldersOthersForm_Resize(sender As Object, e As EventArgs) Handles MyBase.Resize
        ' Only the width can be resized; every resize snaps the height back to the fixed value.
        Me.Height = OPTIONSFILESANDFOLDERSOTHERSFORMHEIGHT

    End Sub

    Private Sub FilesAndFoldersOthersSaveButton_Click(sender As Object, e As EventArgs) Handles FilesAndFoldersOthersSaveButton.Click

        ' Update settings if HFDL System Table Filename differs from existing value

        If HFDLSystemTableFilenameLabel.Text = ExistingSystemTableFilename Then
            ' Setting hasn't changed
        Else
            ' The placeholder text means no table, so it is stored as an empty setting. Picking an
            ' invalid file after a valid one therefore clears the setting on Save.
            If HFDLSystemTableFilenameLabel.Text = NOTASSIGNED Then
                My.Settings.HFDLSystemTableFilename = ""
            Else
                My.Settings.HFDLSystemTableFilename = HFDLSystemTableFilenameLabel.Text
                ' Set only when a real new filename is saved; clearing the table does not request
                ' a reload.
                NewSystemTableRequired = True
            End If
        End If

        ' Save Settings upon shut-down of form, that is to remember size and location

        If Me.WindowState = FormWindowState.Normal Then
            ' Bounds are stored only in the Normal state, so minimized or maximized sizes are
            ' never saved, and the stored height is always the constant.
            My.Settings.OptionsFileAndFoldersOthersFormSettings = SetFormSettings(Me.Left, Me.Top, OPTIONSFILESANDFOLDERSOTHERSFORMHEIGHT, Me.Width)

        End If

        My.Settings.Save()

        ' Indicate that no changes have been made
        FilesAndFoldersOthersChangeMade = False

        ' Close the form
        Me.Close()

    End Sub

    Private Sub FilesAndFoldersOthersCancelButton_Click(sender As Object, e As EventArgs) Handles FilesAndFoldersOthersCancelButton.Click
        Me.Close()
    End Sub

    Private Sub HFDLSystemTableFilenameButton_Click(sender As Object, e As EventArgs) Handles HFDLSystemTableFilenameButton.Click

        ' Ensure the setting is changed
        FilesAndFoldersOthersChangeMade = True
        MsgBox("Either select a " & vbNewLine _
                    & "dumphfdl system table called 'system.conf' or a" & vbNewLine _
                    & "PC-HFDL system table called similar to 'SystemTable 52 (hex 34).txt'")
        Dim dlg1 As New OpenFileDialog
        ' MyComputer has no file system path, so the dialog opens at its default location.
        Dim CurrentDirectory As String = Environment.GetFolderPath(Environment.SpecialFolder.MyComputer)

        dlg1.Title = "Select HFDL System Table"
        dlg1.InitialDirectory = CurrentDirectory
        dlg1.FileName = ""
        dlg1.Filter = "All files (*.*)|*.*"
        dlg1.RestoreDirectory = True

        If dlg1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then

            HFDLSystemTableFilenameLabel.Text = dlg1.FileName

            ' Test if this is a valid system table - typically the location indicator file

            If ValidSystemTableSelected(HFDLSystemTableFilenameLabel.Text) Then
                ' valid system table selected
            Else
                MsgBox(HFDLSystemTableFilenameLabel.Text & " is not a valid system table", +vbOKOnly + vbExclamation, APPLICATIONNAMEANDVERSION)
                HFDLSystemTableFilenameLabel.Text = NOTASSIGNED
            End If
        Else
            ' Advise that nothing has been selected in the Dialog box
            ' First check if there is an HFDL System Table assigned to the Label

            If Len(My.Settings.HFDLSystemTableFilename) > 0 Then
                'HFDL System Table Filename has been successfully chosen/changed
                MsgBox("New HFDL System Table not selected", +vbOKOnly + vbExclamation, APPLICATIONNAMEANDVERSION)
            Else
                MsgBox("HFDL System Table not selected", +vbOKOnly + vbExclamation, APPLICATIONNAMEANDVERSION)
                ' With an existing setting, a cancelled dialog leaves the label as it was.
                HFDLSystemTableFilenameLabel.Text = NOTASSIGNED
            End If
        End If
        dlg1.Dispose()

    End Sub
    ''' <summary>
    ''' Returns True at the first line containing "Latitude " or "lat = ", matched case-sensitively.
    ''' An empty file, one without either text, or one that cannot be read returns False.
    ''' </summary>
    Private Function ValidSystemTableSelected(inFilename As String) As Boolean
        ' Function to test is a valid system table has been selected

        Dim SystemTableFileReader As System.IO.StreamReader = Nothing
        Try
            ' Encoding.Default is the system ANSI code page.
            SystemTableFileReader = New System.IO.StreamReader(inFilename, System.Text.Encoding.Default)
            While SystemTableFileReader.EndOfStream = False

                Dim SystemTableLine As String = SystemTableFileReader.ReadLine
                If InStr(SystemTableLine, SYSTEMTABLEPCHFDLLATITUDETEXT) > 0 Then
                    'is a HFDL_Active_Frequencies or PC-HFDL system table
                    SystemTableFileReader.Close()
                    Return True
                End If
                If InStr(SystemTableLine, SYSTEMTABLEDUMPHFDLLATITUDETEXT) > 0 Then
                    ' is a system.conf located in the root directory of the dumphfdl folder
                    SystemTableFileReader.Close()
                    Return True
                End If

            End While
            SystemTableFileReader.Close()
            Return False
        Catch ex As Exception
            ' A file that cannot be opened or read is not taken as a system table.
            If SystemTableFileReader IsNot Nothing Then SystemTableFileReader.Close()
            Return False
        End Try
    End Function


End Class
