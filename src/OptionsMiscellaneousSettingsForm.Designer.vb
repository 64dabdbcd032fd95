<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class OptionsMiscellaneousSettingsForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.MiscellaneousSettingsSaveButton = New System.Windows.Forms.Button()
        Me.MiscellaneousSettingsCancelButton = New System.Windows.Forms.Button()
        Me.ActiveDataGridGroupBox = New System.Windows.Forms.GroupBox()
        Me.DisplayFullGroundStationNameCheckBox = New System.Windows.Forms.CheckBox()
        Me.DisplayFormatPanel = New System.Windows.Forms.Panel()
        Me.DisplayByFrequencyRadioButton = New System.Windows.Forms.RadioButton()
        Me.DisplayByGroundStationRadioButton = New System.Windows.Forms.RadioButton()
        Me.GroundStationTimeoutNumericUpDown = New System.Windows.Forms.NumericUpDown()
        Me.HomeSquitterTimeoutNumericUpDown = New System.Windows.Forms.NumericUpDown()
        Me.GroundStationTimeoutLabel = New System.Windows.Forms.Label()
        Me.HomeSquitterTimeoutLabel = New System.Windows.Forms.Label()
        Me.DateTimeGroupBox = New System.Windows.Forms.GroupBox()
        Me.DisplayDateAndTimeRadioButton = New System.Windows.Forms.RadioButton()
        Me.DisplayTimeRadioButton = New System.Windows.Forms.RadioButton()
        Me.DisplayDayAndTimeRadioButton = New System.Windows.Forms.RadioButton()
        Me.PromptOnExitCheckBox = New System.Windows.Forms.CheckBox()
        Me.SaveDatabaseOnExitCheckBox = New System.Windows.Forms.CheckBox()
        Me.InputPortNumberLabel = New System.Windows.Forms.Label()
        Me.InputPortNumberTextBox = New System.Windows.Forms.TextBox()
        Me.DisplayDateColumnsCheckBox = New System.Windows.Forms.CheckBox()
        Me.ActiveDataGridGroupBox.SuspendLayout()
        Me.DisplayFormatPanel.SuspendLayout()
        CType(Me.GroundStationTimeoutNumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.HomeSquitterTimeoutNumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.DateTimeGroupBox.SuspendLayout()
        Me.SuspendLayout()
        '
        'MiscellaneousSettingsSaveButton
        '
        Me.MiscellaneousSettingsSaveButton.Location = New System.Drawing.Point(110, 253)
        Me.MiscellaneousSettingsSaveButton.Name = "MiscellaneousSettingsSaveButton"
        Me.MiscellaneousSettingsSaveButton.Size = New System.Drawing.Size(75, 23)
        Me.MiscellaneousSettingsSaveButton.TabIndex = 0
        Me.MiscellaneousSettingsSaveButton.Text = "Save"
        Me.MiscellaneousSettingsSaveButton.UseVisualStyleBackColor = True
        '
        'MiscellaneousSettingsCancelButton
        '
        Me.MiscellaneousSettingsCancelButton.Location = New System.Drawing.Point(213, 253)
        Me.MiscellaneousSettingsCancelButton.Name = "MiscellaneousSettingsCancelButton"
        Me.MiscellaneousSettingsCancelButton.Size = New System.Drawing.Size(75, 23)
        Me.MiscellaneousSettingsCancelButton.TabIndex = 1
        Me.MiscellaneousSettingsCancelButton.Text = "Cancel"
        Me.MiscellaneousSettingsCancelButton.UseVisualStyleBackColor = True
        '
        'ActiveDataGridGroupBox
        '
        Me.ActiveDataGridGroupBox.Controls.Add(Me.DisplayDateColumnsCheckBox)
        Me.ActiveDataGridGroupBox.Controls.Add(Me.DisplayFullGroundStationNameCheckBox)
        Me.ActiveDataGridGroupBox.Controls.Add(Me.DisplayFormatPanel)
        Me.ActiveDataGridGroupBox.Controls.Add(Me.GroundStationTimeoutNumericUpDown)
        Me.ActiveDataGridGroupBox.Controls.Add(Me.HomeSquitterTimeoutNumericUpDown)
        Me.ActiveDataGridGroupBox.Controls.Add(Me.GroundStationTimeoutLabel)
        Me.ActiveDataGridGroupBox.Controls.Add(Me.HomeSquitterTimeoutLabel)
        Me.ActiveDataGridGroupBox.Controls.Add(Me.DateTimeGroupBox)
        Me.ActiveDataGridGroupBox.Location = New System.Drawing.Point(12, 46)
        Me.ActiveDataGridGroupBox.Name = "ActiveDataGridGroupBox"
        Me.ActiveDataGridGroupBox.Size = New System.Drawing.Size(397, 178)
        Me.ActiveDataGridGroupBox.TabIndex = 37
        Me.ActiveDataGridGroupBox.TabStop = False
        Me.ActiveDataGridGroupBox.Text = "Active Frequency Data Grid"
        '
        'DisplayFullGroundStationNameCheckBox
        '
        Me.DisplayFullGroundStationNameCheckBox.AutoSize = True
        Me.DisplayFullGroundStationNameCheckBox.Location = New System.Drawing.Point(21, 132)
        Me.DisplayFullGroundStationNameCheckBox.Name = "DisplayFullGroundStationNameCheckBox"
        Me.DisplayFullGroundStationNameCheckBox.Size = New System.Drawing.Size(184, 17)
        Me.DisplayFullGroundStationNameCheckBox.TabIndex = 9
        Me.DisplayFullGroundStationNameCheckBox.Text = "Display Full Ground Station Name"
        Me.DisplayFullGroundStationNameCheckBox.UseVisualStyleBackColor = True
        '
        'DisplayFormatPanel
        '
        Me.DisplayFormatPanel.Controls.Add(Me.DisplayByFrequencyRadioButton)
        Me.DisplayFormatPanel.Controls.Add(Me.DisplayByGroundStationRadioButton)
        Me.DisplayFormatPanel.Location = New System.Drawing.Point(183, 12)
        Me.DisplayFormatPanel.Name = "DisplayFormatPanel"
        Me.DisplayFormatPanel.Size = New System.Drawing.Size(200, 62)
        Me.DisplayFormatPanel.TabIndex = 8
        '
        'DisplayByFrequencyRadioButton
        '
        Me.DisplayByFrequencyRadioButton.AutoSize = True
        Me.DisplayByFrequencyRadioButton.Location = New System.Drawing.Point(8, 30)
        Me.DisplayByFrequencyRadioButton.Name = "DisplayByFrequencyRadioButton"
        Me.DisplayByFrequencyRadioButton.Size = New System.Drawing.Size(126, 17)
        Me.DisplayByFrequencyRadioButton.TabIndex = 1
        Me.DisplayByFrequencyRadioButton.TabStop = True
        Me.DisplayByFrequencyRadioButton.Text = "Display by Frequency"
        Me.DisplayByFrequencyRadioButton.UseVisualStyleBackColor = True
        '
        'DisplayByGroundStationRadioButton
        '
        Me.DisplayByGroundStationRadioButton.AutoSize = True
        Me.DisplayByGroundStationRadioButton.Location = New System.Drawing.Point(8, 7)
        Me.DisplayByGroundStationRadioButton.Name = "DisplayByGroundStationRadioButton"
        Me.DisplayByGroundStationRadioButton.Size = New System.Drawing.Size(147, 17)
        Me.DisplayByGroundStationRadioButton.TabIndex = 0
        Me.DisplayByGroundStationRadioButton.TabStop = True
        Me.DisplayByGroundStationRadioButton.Text = "Display by Ground Station"
        Me.DisplayByGroundStationRadioButton.UseVisualStyleBackColor = True
        '
        'GroundStationTimeoutNumericUpDown
        '
        Me.GroundStationTimeoutNumericUpDown.Location = New System.Drawing.Point(332, 109)
        Me.GroundStationTimeoutNumericUpDown.Name = "GroundStationTimeoutNumericUpDown"
        Me.GroundStationTimeoutNumericUpDown.Size = New System.Drawing.Size(40, 20)
        Me.GroundStationTimeoutNumericUpDown.TabIndex = 7
        '
        'HomeSquitterTimeoutNumericUpDown
        '
        Me.HomeSquitterTimeoutNumericUpDown.Location = New System.Drawing.Point(332, 85)
        Me.HomeSquitterTimeoutNumericUpDown.Name = "HomeSquitterTimeoutNumericUpDown"
        Me.HomeSquitterTimeoutNumericUpDown.Size = New System.Drawing.Size(40, 20)
        Me.HomeSquitterTimeoutNumericUpDown.TabIndex = 6
        '
        'GroundStationTimeoutLabel
        '
        Me.GroundStationTimeoutLabel.AutoSize = True
        Me.GroundStationTimeoutLabel.Location = New System.Drawing.Point(181, 111)
        Me.GroundStationTimeoutLabel.Name = "GroundStationTimeoutLabel"
        Me.GroundStationTimeoutLabel.Size = New System.Drawing.Size(149, 13)
        Me.GroundStationTimeoutLabel.TabIndex = 5
        Me.GroundStationTimeoutLabel.Text = "Ground Station Timeout (mins)"
        '
        'HomeSquitterTimeoutLabel
        '
        Me.HomeSquitterTimeoutLabel.AutoSize = True
        Me.HomeSquitterTimeoutLabel.Location = New System.Drawing.Point(181, 87)
        Me.HomeSquitterTimeoutLabel.Name = "HomeSquitterTimeoutLabel"
        Me.HomeSquitterTimeoutLabel.Size = New System.Drawing.Size(145, 13)
        Me.HomeSquitterTimeoutLabel.TabIndex = 4
        Me.HomeSquitterTimeoutLabel.Text = "Home Squitter Timeout (mins)"
        '
        'DateTimeGroupBox
        '
        Me.DateTimeGroupBox.Controls.Add(Me.DisplayDateAndTimeRadioButton)
        Me.DateTimeGroupBox.Controls.Add(Me.DisplayTimeRadioButton)
        Me.DateTimeGroupBox.Controls.Add(Me.DisplayDayAndTimeRadioButton)
        Me.DateTimeGroupBox.Location = New System.Drawing.Point(6, 26)
        Me.DateTimeGroupBox.Name = "DateTimeGroupBox"
        Me.DateTimeGroupBox.Size = New System.Drawing.Size(153, 93)
        Me.DateTimeGroupBox.TabIndex = 1
        Me.DateTimeGroupBox.TabStop = False
        Me.DateTimeGroupBox.Text = "Display Date Time format"
        '
        'DisplayDateAndTimeRadioButton
        '
        Me.DisplayDateAndTimeRadioButton.AutoSize = True
        Me.DisplayDateAndTimeRadioButton.Location = New System.Drawing.Point(15, 19)
        Me.DisplayDateAndTimeRadioButton.Name = "DisplayDateAndTimeRadioButton"
        Me.DisplayDateAndTimeRadioButton.Size = New System.Drawing.Size(132, 17)
        Me.DisplayDateAndTimeRadioButton.TabIndex = 3
        Me.DisplayDateAndTimeRadioButton.TabStop = True
        Me.DisplayDateAndTimeRadioButton.Text = "Display Date and Time"
        Me.DisplayDateAndTimeRadioButton.UseVisualStyleBackColor = True
        '
        'DisplayTimeRadioButton
        '
        Me.DisplayTimeRadioButton.AutoSize = True
        Me.DisplayTimeRadioButton.Location = New System.Drawing.Point(15, 65)
        Me.DisplayTimeRadioButton.Name = "DisplayTimeRadioButton"
        Me.DisplayTimeRadioButton.Size = New System.Drawing.Size(109, 17)
        Me.DisplayTimeRadioButton.TabIndex = 2
        Me.DisplayTimeRadioButton.TabStop = True
        Me.DisplayTimeRadioButton.Text = "Display Time Only"
        Me.DisplayTimeRadioButton.UseVisualStyleBackColor = True
        '
        'DisplayDayAndTimeRadioButton
        '
        Me.DisplayDayAndTimeRadioButton.AutoSize = True
        Me.DisplayDayAndTimeRadioButton.Location = New System.Drawing.Point(15, 42)
        Me.DisplayDayAndTimeRadioButton.Name = "DisplayDayAndTimeRadioButton"
        Me.DisplayDayAndTimeRadioButton.Size = New System.Drawing.Size(128, 17)
        Me.DisplayDayAndTimeRadioButton.TabIndex = 0
        Me.DisplayDayAndTimeRadioButton.TabStop = True
        Me.DisplayDayAndTimeRadioButton.Text = "Display Day and Time"
        Me.DisplayDayAndTimeRadioButton.UseVisualStyleBackColor = True
        '
        'PromptOnExitCheckBox
        '
        Me.PromptOnExitCheckBox.AutoSize = True
        Me.PromptOnExitCheckBox.Location = New System.Drawing.Point(244, 230)
        Me.PromptOnExitCheckBox.Name = "PromptOnExitCheckBox"
        Me.PromptOnExitCheckBox.Size = New System.Drawing.Size(94, 17)
        Me.PromptOnExitCheckBox.TabIndex = 40
        Me.PromptOnExitCheckBox.Text = "Prompt on Exit"
        Me.PromptOnExitCheckBox.UseVisualStyleBackColor = True
        '
        'SaveDatabaseOnExitCheckBox
        '
        Me.SaveDatabaseOnExitCheckBox.AutoSize = True
        Me.SaveDatabaseOnExitCheckBox.Location = New System.Drawing.Point(34, 230)
        Me.SaveDatabaseOnExitCheckBox.Name = "SaveDatabaseOnExitCheckBox"
        Me.SaveDatabaseOnExitCheckBox.Size = New System.Drawing.Size(135, 17)
        Me.SaveDatabaseOnExitCheckBox.TabIndex = 41
        Me.SaveDatabaseOnExitCheckBox.Text = "Save Database on Exit"
        Me.SaveDatabaseOnExitCheckBox.UseVisualStyleBackColor = True
        '
        'InputPortNumberLabel
        '
        Me.InputPortNumberLabel.AutoSize = True
        Me.InputPortNumberLabel.Location = New System.Drawing.Point(85, 14)
        Me.InputPortNumberLabel.Name = "InputPortNumberLabel"
        Me.InputPortNumberLabel.Size = New System.Drawing.Size(70, 13)
        Me.InputPortNumberLabel.TabIndex = 43
        Me.InputPortNumberLabel.Text = "Input Port No"
        '
        'InputPortNumberTextBox
        '
        Me.InputPortNumberTextBox.Location = New System.Drawing.Point(161, 11)
        Me.InputPortNumberTextBox.Name = "InputPortNumberTextBox"
        Me.InputPortNumberTextBox.Size = New System.Drawing.Size(100, 20)
        Me.InputPortNumberTextBox.TabIndex = 44
        '
        'DisplayDateColumnsCheckBox
        '
        Me.DisplayDateColumnsCheckBox.AutoSize = True
        Me.DisplayDateColumnsCheckBox.Location = New System.Drawing.Point(21, 155)
        Me.DisplayDateColumnsCheckBox.Name = "DisplayDateColumnsCheckBox"
        Me.DisplayDateColumnsCheckBox.Size = New System.Drawing.Size(129, 17)
        Me.DisplayDateColumnsCheckBox.TabIndex = 10
        Me.DisplayDateColumnsCheckBox.Text = "Display Date Columns"
        Me.DisplayDateColumnsCheckBox.UseVisualStyleBackColor = True
        '
        'OptionsMiscellaneousSettingsForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(421, 286)
        Me.Controls.Add(Me.InputPortNumberTextBox)
        Me.Controls.Add(Me.InputPortNumberLabel)
        Me.Controls.Add(Me.SaveDatabaseOnExitCheckBox)
        Me.Controls.Add(Me.PromptOnExitCheckBox)
        Me.Controls.Add(Me.ActiveDataGridGroupBox)
        Me.Controls.Add(Me.MiscellaneousSettingsCancelButton)
        Me.Controls.Add(Me.MiscellaneousSettingsSaveButton)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "OptionsMiscellaneousSettingsForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Miscellaneous Settings"
        Me.ActiveDataGridGroupBox.ResumeLayout(False)
        Me.ActiveDataGridGroupBox.PerformLayout()
        Me.DisplayFormatPanel.ResumeLayout(False)
        Me.DisplayFormatPanel.PerformLayout()
        CType(Me.GroundStationTimeoutNumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.HomeSquitterTimeoutNumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me.DateTimeGroupBox.ResumeLayout(False)
        Me.DateTimeGroupBox.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents MiscellaneousSettingsSaveButton As Button
    Friend WithEvents MiscellaneousSettingsCancelButton As Button
    Friend WithEvents ActiveDataGridGroupBox As GroupBox
    Friend WithEvents DateTimeGroupBox As GroupBox
    Friend WithEvents DisplayDayAndTimeRadioButton As RadioButton
    Friend WithEvents PromptOnExitCheckBox As CheckBox
    Friend WithEvents SaveDatabaseOnExitCheckBox As CheckBox
    Friend WithEvents InputPortNumberLabel As Label
    Friend WithEvents InputPortNumberTextBox As TextBox
    Private WithEvents DisplayTimeRadioButton As RadioButton
    Friend WithEvents DisplayDateAndTimeRadioButton As RadioButton
    Friend WithEvents GroundStationTimeoutNumericUpDown As NumericUpDown
    Friend WithEvents HomeSquitterTimeoutNumericUpDown As NumericUpDown
    Friend WithEvents GroundStationTimeoutLabel As Label
    Friend WithEvents HomeSquitterTimeoutLabel As Label
    Friend WithEvents DisplayFormatPanel As Panel
    Friend WithEvents DisplayByFrequencyRadioButton As RadioButton
    Friend WithEvents DisplayByGroundStationRadioButton As RadioButton
    Friend WithEvents DisplayFullGroundStationNameCheckBox As CheckBox
    Friend WithEvents DisplayDateColumnsCheckBox As CheckBox
End Class
