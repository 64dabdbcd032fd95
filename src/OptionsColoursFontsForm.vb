''' <summary>
''' Lets the user choose the data grid's colours and font, previews each choice on sample text
''' boxes, and writes them to My.Settings only when Save is pressed. Load fills the samples from the
''' stored settings and puts the form back where it was. Each Set button passes a sample box's
''' colour or font property ByRef to GetRequiredColour or GetRequiredFont, and a confirmed choice
''' raises ColoursFontsChangesMade. Save reads the values back from the same sample properties.
''' FormClosing runs on every way out: it shows a discard notice if that flag is still set and
''' re-enables the main form.
''' </summary>
Public Class OptionsColoursFontsForm

    ''' <summary>
    ''' The form is set to this fixed size on every load, and these constants, not the current size,
    ''' are what gets saved, so a resize by the user is never kept.
    ''' </summary>
    Const OPTIONSCOLOURSFONTSFORMHEIGHT As Integer = 297
    Const OPTIONSCOLOURSFONTSFORMWIDTH As Integer = 395

    ''' <summary>
    ''' Set true only when Load reaches its end without an exception.
    ''' </summary>
    Dim ColoursFontsFormLoaded As Boolean = False
    ''' <summary>
    ''' Raised by every confirmed dialog choice and by Reset to Default; cleared by Load and by a
    ''' completed Save. It decides both whether Save writes the colour settings and whether closing
    ''' reports discarded changes.
    ''' </summary>
    Dim ColoursFontsChangesMade As Boolean = False
    Dim ErrorDisplay As New ErrorDisplayClass

    Private Sub OptionsColoursFontsForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try

            Dim ColoursFormSettings As FormSettingsModule.FormSettingsStructure

            ' Set before any settings are read, so a failure later in Load is reported with the
            ' application name.
            MainModule.ErrorDisplay.SetApplicationNameAndVersion(APPLICATIONNAMEANDVERSION)

            'load colours from settings

            LineColourTextBox.Text = "-------------"
            ' The line sample shows dashes on a fixed white background, so only its ForeColor
            ' carries a setting, and Save reads the line colour from that ForeColor.
            LineColourTextBox.BackColor = Color.White
            LineColourTextBox.ForeColor = My.Settings.ColourLineColour

            ' The background sample has no text, and only its BackColor is used.
            BackgroundColourTextBox.BackColor = My.Settings.ColourBackgroundColour

            ' The text sample combines the stored background, text colour and grid font, and its
            ' Font property is where the chosen grid font is held until Save.
            TextColourTextBox.Text = "SAMPLE"
            TextColourTextBox.BackColor = My.Settings.ColourBackgroundColour
            TextColourTextBox.Font = My.Settings.DataGridFont
            TextColourTextBox.ForeColor = My.Settings.ColourTextColour

            SelectedColourTextBox.Text = "SAMPLE"
            SelectedColourTextBox.BackColor = My.Settings.ColourSelectedColour
            ' The selected, home squitter and ground station samples each draw the stored text
            ' colour on their own background colour, so the user can judge contrast.
            SelectedColourTextBox.ForeColor = My.Settings.ColourTextColour

            HomeSquitterColourTextBox.Text = "SAMPLE"
            HomeSquitterColourTextBox.BackColor = My.Settings.ColourHomeSquitterColour
            HomeSquitterColourTextBox.ForeColor = My.Settings.ColourTextColour

            GroundStationTimeoutColourTextBox.Text = "SAMPLE"
            GroundStationTimeoutColourTextBox.BackColor = My.Settings.ColourGroundStationTimeoutColour
            GroundStationTimeoutColourTextBox.ForeColor = My.Settings.ColourTextColour
            'check if form has been moved

            ColoursFormSettings = FormSettingsModule.GetFormSettings(My.Settings.OptionsColoursFontsFormSettings)

            ' A saved X of exactly 0 is treated the same as no saved settings, and the default
            ' start position is then kept.
            If Not (ColoursFormSettings.FormX = 0) Then

                'move form back to where it was last closed

                Me.StartPosition = FormStartPosition.Manual
                Me.Left = ColoursFormSettings.FormX
                Me.Top = ColoursFormSettings.FormY

            End If

            'resize back to default

            Me.Height = OPTIONSCOLOURSFONTSFORMHEIGHT
            Me.Width = OPTIONSCOLOURSFONTSFORMWIDTH

            'set flags

            ColoursFontsFormLoaded = True
            ' Filling the controls above does not raise this flag, but it is cleared here so a
            ' freshly opened form closes without the discard message.
            ColoursFontsChangesMade = False

        Catch ex As Exception

            Dim ErrorString As String = ""

            MainModule.ErrorDisplay.SetErrorMessage(ex.Message)
            MainModule.ErrorDisplay.SetErrorValues(ErrorString)
            MainModule.ErrorDisplay.SetOriginatingCode("OptionsColoursFontsForm_Load")

            MainModule.ErrorDisplay.ProcessErrorMessage(True, "", True)

        End Try

    End Sub

    Private Sub ColoursForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

        ' This handler runs for Cancel, the window close box and Save alike. Save clears the flag
        ' just before it calls Close, so the message appears only when changes were not saved.
        If ColoursFontsChangesMade Then MsgBox("Changes discarded", MsgBoxStyle.Information, APPLICATIONNAMEANDVERSION)

        'reenable main form for input

        My.Forms.MainForm.Enabled = True
        My.Forms.MainForm.Activate()

    End Sub

    ''' <summary>
    ''' Shows a font dialog starting from RequiredFont and replaces it only on OK. Result is set to
    ''' OK or Cancel, but if an exception is caught Result keeps the caller's value, which the
    ''' callers start at None, so no change is flagged.
    ''' </summary>
    Private Sub GetRequiredFont(ByRef RequiredFont As Font, ByRef Result As DialogResult)

        Dim FontDlg As New FontDialog

        Try

            ' Colour is picked through the separate colour buttons, so the font dialog offers font
            ' only.
            FontDlg.ShowColor = False
            FontDlg.Font = RequiredFont

            If FontDlg.ShowDialog = Windows.Forms.DialogResult.OK Then

                RequiredFont = FontDlg.Font

                Result = Windows.Forms.DialogResult.OK

            Else
                Result = Windows.Forms.DialogResult.Cancel
            End If

        Catch ex As Exception

            Dim ErrorString As String = ""

            MainModule.ErrorDisplay.SetErrorMessage(ex.Message)
            MainModule.ErrorDisplay.SetErrorValues(ErrorString)
            MainModule.ErrorDisplay.SetOriginatingCode("ColoursForm_GetRequiredFont")

            MainModule.ErrorDisplay.ProcessErrorMessage(True, "", True)

        End Try
        ' Placed after the Try block so the dialog is disposed whether or not an exception was
        ' caught.
        FontDlg.Dispose()

    End Sub

    ''' <summary>
    ''' Same pattern as GetRequiredFont: RequiredColour changes only on OK, and Result stays at the
    ''' caller's value if an exception is caught.
    ''' </summary>
    Private Sub GetRequiredColour(ByRef RequiredColour As Color, ByRef Result As DialogResult)

        Dim ColDlg As New ColorDialog

        Try

            ColDlg.AnyColor = True
            ColDlg.AllowFullOpen = True
            ColDlg.Color = RequiredColour
            ' The dialog opens on the basic palette, and AllowFullOpen still lets the user expand
            ' it to pick custom colours.
            ColDlg.FullOpen = False

            If ColDlg.ShowDialog = Windows.Forms.DialogResult.OK Then

                RequiredColour = ColDlg.Color
                Result = Windows.Forms.DialogResult.OK

            Else
                Result = Windows.Forms.DialogResult.Cancel
            End If

        Catch ex As Exception

            Dim ErrorString As String = ""

            MainModule.ErrorDisplay.SetErrorMessage(ex.Message)
            MainModule.ErrorDisplay.SetErrorValues(ErrorString)
            MainModule.ErrorDisplay.SetOriginatingCode("ColoursForm_GetRequiredColour")

            MainModule.ErrorDisplay.ProcessErrorMessage(True, "", True)

        End Try
        ColDlg.Dispose()

    End Sub

    Private Sub ColoursSaveButton_Click(sender As Object, e As EventArgs) Handles ColoursSaveButton.Click

        Try

            'load local settings with text and background colours and save

            If (TextColourTextBox.ForeColor = BackgroundColourTextBox.BackColor) Or (TextColourTextBox.ForeColor = SelectedColourTextBox.BackColor) Then
                ' Saving stops here without writing anything or closing the form, so the user can
                ' correct the colour. For example, choosing white for both text and background
                ' hits this branch.
                MsgBox("The text colour and the background colour are the same." + vbCrLf + _
                       "You won't see anything!", MsgBoxStyle.Exclamation, APPLICATIONNAMEANDVERSION)
                Exit Sub
            End If

            ' Colours and font are written only when a choice was confirmed, but the form position
            ' and My.Settings.Save below run on every save that passes the check above.
            If ColoursFontsChangesMade Then

                My.Settings.ColourLineColour = LineColourTextBox.ForeColor
                My.Settings.ColourBackgroundColour = BackgroundColourTextBox.BackColor
                My.Settings.ColourTextColour = TextColourTextBox.ForeColor
                My.Settings.ColourSelectedColour = SelectedColourTextBox.BackColor
                My.Settings.ColourHomeSquitterColour = HomeSquitterColourTextBox.BackColor
                My.Settings.ColourGroundStationTimeoutColour = GroundStationTimeoutColourTextBox.BackColor

                My.Settings.DataGridFont = TextColourTextBox.Font

            End If

            'Save form size and location - but only if the user hasn't done something mad like minimising the form and moving it off the screen!

            If Me.WindowState = FormWindowState.Normal Then 'means form hasn't been tampered with

                ' Minimised or maximised windows report positions that are not a normal placement,
                ' so the position is saved only in the Normal state.
                My.Settings.OptionsColoursFontsFormSettings = FormSettingsModule.SetFormSettings(Me.Left, Me.Top, OPTIONSCOLOURSFONTSFORMHEIGHT, OPTIONSCOLOURSFONTSFORMWIDTH)

            End If

            My.Settings.Save()
            ' Cleared before Close so that FormClosing does not report the just-saved changes as
            ' discarded.
            ColoursFontsChangesMade = False

            Me.Close()

        Catch ex As Exception

            Dim ErrorString As String = ""

            MainModule.ErrorDisplay.SetErrorMessage(ex.Message)
            MainModule.ErrorDisplay.SetErrorValues(ErrorString)
            MainModule.ErrorDisplay.SetOriginatingCode("ColoursForm_ColoursSaveButton_Click")

            MainModule.ErrorDisplay.ProcessErrorMessage(True, "", True)

        End Try

    End Sub

    Private Sub ColoursCancelButton_Click(sender As Object, e As EventArgs) Handles ColoursCancelButton.Click

        ' Closing goes through FormClosing, which reports unsaved changes. The samples are simply
        ' dropped, because My.Settings has not been touched.
        Me.Close()

    End Sub

    Private Sub LineColourSetButton_Click(sender As Object, e As EventArgs) Handles LineColourSetButton.Click

        Dim Result As DialogResult = Windows.Forms.DialogResult.None

        Try

            ' VB copies a property passed ByRef into a temporary and writes it back after the
            ' call, so the sample box takes the chosen colour without the helper knowing about
            ' controls. On cancel the same value is written back.
            GetRequiredColour(LineColourTextBox.ForeColor, Result)

            If Result = Windows.Forms.DialogResult.OK Then ColoursFontsChangesMade = True

        Catch ex As Exception

            Dim ErrorString As String = ""

            MainModule.ErrorDisplay.SetErrorMessage(ex.Message)
            MainModule.ErrorDisplay.SetErrorValues(ErrorString)
            MainModule.ErrorDisplay.SetOriginatingCode("ColoursForm_LineColourSetButton_Click")

            MainModule.ErrorDisplay.ProcessErrorMessage(True, "", True)

        End Try

    End Sub

    Private Sub BackgroundColourSetButton_Click(sender As Object, e As EventArgs) Handles BackgroundColourSetButton.Click

        Dim Result As DialogResult = Windows.Forms.DialogResult.None

        Try

            GetRequiredColour(BackgroundColourTextBox.BackColor, Result)

            If Result = Windows.Forms.DialogResult.OK Then
                ' The text sample is also given the new background, so it keeps previewing text on
                ' the background the grid will use.
                TextColourTextBox.BackColor = BackgroundColourTextBox.BackColor
                ColoursFontsChangesMade = True
            End If

        Catch ex As Exception

            Dim ErrorString As String = ""

            MainModule.ErrorDisplay.SetErrorMessage(ex.Message)
            MainModule.ErrorDisplay.SetErrorValues(ErrorString)
            MainModule.ErrorDisplay.SetOriginatingCode("ColoursForm_BackgroundColourSetButton_Click")

            MainModule.ErrorDisplay.ProcessErrorMessage(True, "", True)

        End Try

    End Sub

    Private Sub TextColourSetButton_Click(sender As Object, e As EventArgs) Handles TextColourSetButton.Click

        Dim Result As DialogResult = Windows.Forms.DialogResult.None

        Try

            GetRequiredColour(TextColourTextBox.ForeColor, Result)

            If Result = Windows.Forms.DialogResult.OK Then
                ' The new text colour is copied to the selected sample's foreground. The saved
                ' text colour is always taken from TextColourTextBox.ForeColor.
                SelectedColourTextBox.ForeColor = TextColourTextBox.ForeColor
                ColoursFontsChangesMade = True
            End If

        Catch ex As Exception

            Dim ErrorString As String = ""

            MainModule.ErrorDisplay.SetErrorMessage(ex.Message)
            MainModule.ErrorDisplay.SetErrorValues(ErrorString)
            MainModule.ErrorDisplay.SetOriginatingCode("ColoursForm_TextColourSetButton_Click")

            MainModule.ErrorDisplay.ProcessErrorMessage(True, "", True)

        End Try

    End Sub

    Private Sub SelectedColourButton_Click(sender As Object, e As EventArgs) Handles SelectedColourButton.Click

        Dim Result As DialogResult = Windows.Forms.DialogResult.None

        Try

            ' The selected colour is held in this sample's BackColor, which Save writes to
            ' ColourSelectedColour.
            GetRequiredColour(SelectedColourTextBox.BackColor, Result)

            If Result = Windows.Forms.DialogResult.OK Then ColoursFontsChangesMade = True

        Catch ex As Exception

            Dim ErrorString As String = ""

            MainModule.ErrorDisplay.SetErrorMessage(ex.Message)
            MainModule.ErrorDisplay.SetErrorValues(ErrorString)
            MainModule.ErrorDisplay.SetOriginatingCode("ColoursForm_SelectedColourButton_Click")

            MainModule.ErrorDisplay.ProcessErrorMessage(True, "", True)

        End Try

    End Sub

    Private Sub HomeSquitterButton_Click(sender As Object, e As EventArgs) Handles HomeSquitterButton.Click

        Dim Result As DialogResult = Windows.Forms.DialogResult.None

        Try

            ' The home squitter colour is held in this sample's BackColor, and Save stores it
            ' unchanged.
            GetRequiredColour(HomeSquitterColourTextBox.BackColor, Result)

            If Result = Windows.Forms.DialogResult.OK Then ColoursFontsChangesMade = True

        Catch ex As Exception

            Dim ErrorString As String = ""

            MainModule.ErrorDisplay.SetErrorMessage(ex.Message)
            MainModule.ErrorDisplay.SetErrorValues(ErrorString)
            MainModule.ErrorDisplay.SetOriginatingCode("ColoursForm_SelectedColourButton_Click")

            MainModule.ErrorDisplay.ProcessErrorMessage(True, "", True)

        End Try

    End Sub

    Private Sub GroundStationTimeoutButton_Click(sender As Object, e As EventArgs) Handles GroundStationTimeoutButton.Click

        Dim Result As DialogResult = Windows.Forms.DialogResult.None

        Try

            ' Held in this sample's BackColor and stored by Save as
            ' ColourGroundStationTimeoutColour.
            GetRequiredColour(GroundStationTimeoutColourTextBox.BackColor, Result)

            If Result = Windows.Forms.DialogResult.OK Then ColoursFontsChangesMade = True

        Catch ex As Exception

            Dim ErrorString As String = ""

            MainModule.ErrorDisplay.SetErrorMessage(ex.Message)
            MainModule.ErrorDisplay.SetErrorValues(ErrorString)
            MainModule.ErrorDisplay.SetOriginatingCode("ColoursForm_SelectedColourButton_Click")

            MainModule.ErrorDisplay.ProcessErrorMessage(True, "", True)

        End Try

    End Sub

    Private Sub DatagridFontButton_Click(sender As Object, e As EventArgs) Handles DatagridFontButton.Click

        Dim Result As DialogResult = Windows.Forms.DialogResult.None

        Try

            ' The font is held on the text sample, so the preview updates straight away and Save
            ' copies it to DataGridFont.
            GetRequiredFont(TextColourTextBox.Font, Result)

            If Result = Windows.Forms.DialogResult.OK Then ColoursFontsChangesMade = True

        Catch ex As Exception

            Dim ErrorString As String = ""

            MainModule.ErrorDisplay.SetErrorMessage(ex.Message)
            MainModule.ErrorDisplay.SetErrorValues(ErrorString)
            MainModule.ErrorDisplay.SetOriginatingCode("ColoursForm_DatagridFontButton_Click")

            MainModule.ErrorDisplay.ProcessErrorMessage(True, "", True)

        End Try

    End Sub

    Private Sub ResetToDefaultButton_Click(sender As Object, e As EventArgs) Handles ResetToDefaultButton.Click

        Try

            ' Only the samples are reset here, and nothing is stored until Save. The background
            ' default is applied both to its own sample and behind the text sample, matching the
            ' pairing Load sets up.
            LineColourTextBox.ForeColor = MainModule.DefaultDataGridLineColour
            BackgroundColourTextBox.BackColor = MainModule.DefaultDataGridBackgroundColour
            TextColourTextBox.ForeColor = MainModule.DefaultDataGridTextColour
            TextColourTextBox.BackColor = MainModule.DefaultDataGridBackgroundColour
            ' The other samples show the text colour too, as Load sets them.
            SelectedColourTextBox.ForeColor = MainModule.DefaultDataGridTextColour
            HomeSquitterColourTextBox.ForeColor = MainModule.DefaultDataGridTextColour
            GroundStationTimeoutColourTextBox.ForeColor = MainModule.DefaultDataGridTextColour
            SelectedColourTextBox.BackColor = MainModule.DefaultDataGridSelectedColour
            HomeSquitterColourTextBox.BackColor = MainModule.DefaultDataGridHomeSquitterColour
            GroundStationTimeoutColourTextBox.BackColor = MainModule.DefaultDataGridGroundStationTimeOutColour
            TextColourTextBox.Font = MainModule.DefaultDataGridFont

            ' Raised so that Save writes the defaults, and so that closing without saving reports
            ' them as discarded.
            ColoursFontsChangesMade = True

        Catch ex As Exception

            Dim ErrorString As String = ""

            MainModule.ErrorDisplay.SetErrorMessage(ex.Message)
            MainModule.ErrorDisplay.SetErrorValues(ErrorString)
            MainModule.ErrorDisplay.SetOriginatingCode("ColoursForm_ResetToDefaultButton_Click")

            MainModule.ErrorDisplay.ProcessErrorMessage(True, "", True)

        End Try

    End Sub

End Class
