' Shows live message counters and ground-station local times, refreshed every 200 ms by a timer.
' It restores and saves its window bounds through My.Settings. On closing it clears the
' StatisticsFormDisplayed flag.
Imports System.Windows.Forms

Public Class StatisticsForm

    Private Sub StatisticsForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

        ' Saves bounds only in the Normal state, so minimized or maximized geometry never replaces
        ' the restore position.
        If Me.WindowState = FormWindowState.Normal Then
            My.Settings.StatisticsFormSettings = SetFormSettings(Me.Left, Me.Top, Me.Height, Me.Width)
        End If
        My.Settings.Save()
        ' Clears the shared flag so other code knows the window is no longer open.
        StatisticsFormDisplayed = False
    End Sub

    Private Sub StatisticsForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Me.Text = "Statistics"

        Dim FS As FormSettingsStructure = GetFormSettings(My.Settings.StatisticsFormSettings)

        ' A zero left coordinate is treated as "no saved settings", so the default start position
        ' is kept.
        If FS.FormX <> 0 Then
            Me.StartPosition = FormStartPosition.Manual
            Me.Left = FS.FormX
            Me.Top = FS.FormY
            Me.Height = FS.FormHeight
            Me.Width = FS.FormWidth
        End If
        DisplayStatisticsTimer.Interval = 200
        DisplayStatisticsTimer.Enabled = True


    End Sub

    Private Sub DisplayStatisticsTimer_Tick(sender As Object, e As EventArgs) Handles DisplayStatisticsTimer.Tick

        ' The timer stays off while labels update and DoEvents runs, so a queued tick cannot
        ' re-enter this handler.
        DisplayStatisticsTimer.Enabled = False

        dumphfdlMessageLabel.Text = "dumphfdl Squitter Messages = " & dumphfdlCounter
        PCHFDLMessageLabel.Text = "PC-HFDL Squitter Messages = " & PCHFDLCounter
        MultiPSKMessageLabel.Text = "MultiPSK Squitter Messages = " & MultiPSKCounter
        LocalTimeLabel.Text = GroundStationLocalTimes

        Application.DoEvents()

        DisplayStatisticsTimer.Enabled = True

    End Sub
End Class
