' Lets the user choose the folder for log files and keeps it in My.Settings, along with this
' window's position and width. Load shows the stored folder and restores the window. The folder
' button updates the label and marks a change, and Save writes the settings and closes. Closing by
' any route re-enables and activates the main form. NOTASSIGNED in the label stands for an empty
' stored folder name.
Option Explicit On
Option Strict On
Option Infer Off

Public Class OptionsLogFilesForm

    Private Const OPTIONSLOGFILESFORMHEIGHT As Integer = 415
    Private Const OPTIONSLOGFILESFORMWIDTH As Integer = 273

    Private OptionsLogFilesChangeMade As Boolean = False

    Private FormLoaded As Boolean = False


    Private Sub OptionsLogFiles_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' While the application is running, the folder cannot be changed or saved, so only cancel
        ' remains usable.
        If ApplicationStatus = ApplicationStatusEnum.APPLICATIONSTATUSRUNNING Then

            LogFileFolderLabel.Enabled = False
            LogFileFolderButton.Enabled = False
            OptionsLogsSaveButton.Enabled = False

        End If

        If Len(My.Settings.WriteToLogOutputFolderName) > 0 Then
            LogFileFolderLabel.Text = My.Settings.WriteToLogOutputFolderName
        Else
            LogFileFolderLabel.Text = NOTASSIGNED
        End If

        Dim LogFilesFormSettings As FormSettingsStructure

        LogFilesFormSettings = GetFormSettings(My.Settings.OptionsLogFilesFormSettings)

        ' Height is always forced back to the designed value.
        If LogFilesFormSettings.FormX <> 0 Then   ' otherwise form is minimized or in some other state

            Me.StartPosition = FormStartPosition.Manual
            Me.Left = LogFilesFormSettings.FormX
            Me.Top = LogFilesFormSettings.FormY
            Me.Height = OPTIONSLOGFILESFORMHEIGHT
        End If

        ' Example: a saved width of 200 becomes 273, while 300 is kept.
        If LogFilesFormSettings.FormWidth < OPTIONSLOGFILESFORMWIDTH Then    ' don't allow form to shrink smaller than it was designed for
            Me.Width = OPTIONSLOGFILESFORMWIDTH
        Else
            Me.Width = LogFilesFormSettings.FormWidth
        End If


        ' Cleared here so that nothing done during load counts as a change.
        OptionsLogFilesChangeMade = False

        FormLoaded = True

    End Sub

    Private Sub OptionsLogFiles_FormClosing(sender As System.Object, e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing

        ' Save clears the flag before closing, so this message appears only when the form is
        ' closed without saving after a folder pick.
        If OptionsLogFilesChangeMade Then
            MsgBox("Changes discarded", vbInformation, APPLICATIONNAMEANDVERSION)
        End If

        MainForm.Enabled = True
        MainForm.Activate()

    End Sub

    Private Sub OptionsLogsCancelButton_Click(sender As Object, e As EventArgs) Handles OptionsLogsCancelButton.Click
        Me.Close()
    End Sub

    Private Sub OptionsLogsSaveButton_Click(sender As Object, e As EventArgs) Handles OptionsLogsSaveButton.Click

        ' The placeholder is stored as an empty string, matching the Len check in load.
        If LogFileFolderLabel.Text = NOTASSIGNED Then
            My.Settings.WriteToLogOutputFolderName = ""

        Else
            My.Settings.WriteToLogOutputFolderName = LogFileFolderLabel.Text
        End If

        ' Minimized or maximized bounds are never saved over the normal-state position.
        If Me.WindowState = FormWindowState.Normal Then   ' save size

            My.Settings.OptionsLogFilesFormSettings = SetFormSettings(Me.Left, Me.Top, OPTIONSLOGFILESFORMHEIGHT, Me.Width)
        End If

        My.Settings.Save()

        OptionsLogFilesChangeMade = False

        Me.Close()

    End Sub

    ''' <summary>
    ''' Shares the folder button's Click with LogFileFolderButton_Click.
    ''' </summary>
    Private Sub FormChanged(sender As Object, e As EventArgs) Handles LogFileFolderButton.Click
        If FormLoaded Then
            OptionsLogFilesChangeMade = True
        End If
    End Sub


    Private Sub LogFileFolderButton_Click(sender As Object, e As EventArgs) Handles LogFileFolderButton.Click

        Dim FolderBrowser As New FolderBrowserDialog

        FolderBrowser.Description = "Point to Folder to contain output log files"
        FolderBrowser.ShowNewFolderButton = False
        FolderBrowser.RootFolder = Environment.SpecialFolder.Desktop
        FolderBrowser.SelectedPath = Environment.GetFolderPath(Environment.SpecialFolder.MyComputer)

        If FolderBrowser.ShowDialog = Windows.Forms.DialogResult.OK Then
            LogFileFolderLabel.Text = FolderBrowser.SelectedPath

        Else
            ' After a cancelled dialog, the label reverts to the stored folder, or to the
            ' placeholder if none is stored, dropping any earlier unsaved pick.
            If Len(My.Settings.WriteToLogOutputFolderName) > 0 Then
                LogFileFolderLabel.Text = My.Settings.WriteToLogOutputFolderName
                MsgBox("New log file folder not selected", vbExclamation, APPLICATIONNAMEANDVERSION)
            Else
                MsgBox("Log file folder not selected", vbExclamation, APPLICATIONNAMEANDVERSION)
                LogFileFolderLabel.Text = NOTASSIGNED
            End If
        End If
        FolderBrowser.Dispose()
    End Sub


End Class
