''' <summary>
''' Lets the user choose the HFDL active frequencies database file and stores that choice, along
''' with the form's position and width, in application settings. Load shows the stored filename in a
''' label, or NOTASSIGNED when none is stored. The browse button replaces the label text, and Save
''' copies the label text back to settings. The change flag links these steps: browsing sets it,
''' Load and Save clear it, and FormClosing warns that changes were discarded if it is still set.
''' </summary>
Public Class OptionsFilesAndFoldersDatabasesForm

    ''' <summary>
    ''' Fixed height. Load, Resize and Save all use it, so the stored height is never used.
    ''' </summary>
    Const OPTIONSFILESANDFOLDERSDATABASESFORMHEIGHT As Int16 = 271
    Const OPTIONSFILESANDFOLDERSDATABASESFORMWIDTH As Int16 = 239

    ''' <summary>
    ''' Set only by the browse button. While it is set, Save writes the filename and closing reports
    ''' the changes as discarded.
    ''' </summary>
    Dim FilesAndFoldersDatabasesChangeMade As Boolean = False

    Private Sub OptionsFilesAndFoldersDatabasesForm_Load(
        sender As Object,
        e As EventArgs) Handles Me.Load

        Dim FilesAndFoldersSettings As FormSettingsModule.FormSettingsStructure

        ' Set HFDLActiveFrequenciesDatabaseFilenameLabel.Text
        If Len(My.Settings.HFDLActiveFrequenciesDatabaseFilename) > 0 Then
            HFDLActiveFrequenciesDatabaseFilenameLabel.Text = My.Settings.HFDLActiveFrequenciesDatabaseFilename
        Else
            HFDLActiveFrequenciesDatabaseFilenameLabel.Text = NOTASSIGNED
        End If

        ' Set the form's size and location
        FilesAndFoldersSettings = FormSettingsModule.GetFormSettings(My.Settings.OptionsFileAndFoldersDatabasesFormSettings)
        ' An X of zero means no position was saved, so Windows places the form. FormY is not
        ' checked on its own.
        If FilesAndFoldersSettings.FormX <> 0 Then
            Me.StartPosition = FormStartPosition.Manual
            Me.Left = FilesAndFoldersSettings.FormX
            Me.Top = FilesAndFoldersSettings.FormY
            Me.Height = OPTIONSFILESANDFOLDERSDATABASESFORMHEIGHT
            ' Else leave at default settings
        End If

        ' Clamps the width to a minimum. For example, a stored width of 200 gives 239, and a
        ' stored width of 300 stays 300.
        If FilesAndFoldersSettings.FormWidth < OPTIONSFILESANDFOLDERSDATABASESFORMWIDTH Then
            Me.Width = OPTIONSFILESANDFOLDERSDATABASESFORMWIDTH
        Else
            Me.Width = FilesAndFoldersSettings.FormWidth
        End If

        FilesAndFoldersDatabasesChangeMade = False
    End Sub

    Private Sub OptionsFilesAndFoldersDatabasesForm_FormClosing(
        sender As Object,
        e As FormClosingEventArgs) Handles Me.FormClosing

        ' Save clears the flag before closing, so this message appears only when the form is
        ' closed after browsing without saving.
        If FilesAndFoldersDatabasesChangeMade Then
            MsgBox("Changes discarded",
                   vbInformation,
                   APPLICATIONNAMEANDVERSION)
        End If

        ' Runs on every close path, Save and Cancel included, so the main form is always
        ' re-enabled.
        MainForm.Enabled = True
        Call MainForm.Activate()

    End Sub

    Private Sub OptionsFilesAndFoldersDatabasesForm_Resize(
        sender As Object,
        e As EventArgs) Handles Me.Resize

        ' Resetting the height here makes the form resizable in width only.
        Me.Height = OPTIONSFILESANDFOLDERSDATABASESFORMHEIGHT
        ' Ignore any width changes, as the user can't do anything about it,
        ' the labels and buttons can do with being made wider, but there is
        ' no standard width

    End Sub

    Private Sub FilesAndFoldersDatabasesSaveButton_Click(
        sender As Object,
        e As EventArgs) Handles FilesAndFoldersDatabasesSaveButton.Click

        ' Save the options changed in settings

        If FilesAndFoldersDatabasesChangeMade Then

            ' HFDL Active Frequencies Database Filename
            If HFDLActiveFrequenciesDatabaseFilenameLabel.Text = NOTASSIGNED Then
                ' The placeholder text is stored as an empty string, which Load turns back into
                ' NOTASSIGNED.
                My.Settings.HFDLActiveFrequenciesDatabaseFilename = ""
            Else
                My.Settings.HFDLActiveFrequenciesDatabaseFilename = HFDLActiveFrequenciesDatabaseFilenameLabel.Text
            End If

        End If

        ' Save the form's size and location
        If Me.WindowState = FormWindowState.Normal Then
            ' Geometry is stored only in the Normal state, so minimized or maximized bounds are
            ' not saved.
            My.Settings.OptionsFileAndFoldersDatabasesFormSettings =
                FormSettingsModule.SetFormSettings(
                    Me.Left,
                    Me.Top,
                    OPTIONSFILESANDFOLDERSDATABASESFORMHEIGHT,
                    Me.Width)
        End If
        ' Runs even when no filename changed, so the position and width are still kept.
        My.Settings.Save()
        FilesAndFoldersDatabasesChangeMade = False

        Me.Close()

    End Sub

    Private Sub FilesAndFoldersDatabasesCancelButton_Click(
        sender As Object,
        e As EventArgs) Handles FilesAndFoldersDatabasesCancelButton.Click

        Me.Close()

    End Sub

    Private Sub HFDLActiveFrequenciesDatabaseFilenameButton_Click(
        sender As Object,
        e As EventArgs) Handles HFDLActiveFrequenciesDatabaseFilenameButton.Click

        ' The flag is set before the dialog opens, so cancelling the dialog still counts as a
        ' change.
        FilesAndFoldersDatabasesChangeMade = True

        ' HFDL Active Frequencies Database Filename

        Dim HFDLActiveFrequenciesDatabaseFolder As String = ""
        Dim HFDLActiveFrequenciesDatabaseFilename As String = ""

        Dim OpenHFDLActiveFrequenciesDatabaseDialog As New OpenFileDialog

        HFDLActiveFrequenciesDatabaseFolder = Environment.GetFolderPath(Environment.SpecialFolder.MyComputer)
        With OpenHFDLActiveFrequenciesDatabaseDialog
            .Title = "Select HFDL Active Frequencies Database"
            .InitialDirectory = HFDLActiveFrequenciesDatabaseFolder
            .FileName = HFDLActiveFrequenciesDatabaseFilename
            .Filter = "sqb files (*.sqb)|*.sqb|All files (*.*)|*.*"
            .RestoreDirectory = True
            ' On OK the label takes the selected full path, and the method returns early after
            ' disposing the dialog.
            If .ShowDialog() = DialogResult.OK Then
                HFDLActiveFrequenciesDatabaseFilenameLabel.Text = .FileName
                .Dispose()
                Exit Sub
            End If
        End With
        OpenHFDLActiveFrequenciesDatabaseDialog.Dispose()

        MsgBox("HFDL Active Frequencies Database sqb file not selected",
               vbExclamation,
               APPLICATIONNAMEANDVERSION)
        ' Cancelling the dialog clears any earlier choice. If the user then saves, an empty
        ' filename is stored.
        HFDLActiveFrequenciesDatabaseFilenameLabel.Text = NOTASSIGNED

    End Sub

End Class
