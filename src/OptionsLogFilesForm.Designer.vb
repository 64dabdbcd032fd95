<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class OptionsLogFilesForm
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
        Me.OptionsLogsSaveButton = New System.Windows.Forms.Button()
        Me.OptionsLogsCancelButton = New System.Windows.Forms.Button()
        Me.LogFileFolderLabel = New System.Windows.Forms.Label()
        Me.LogFileFolderButton = New System.Windows.Forms.Button()
        Me.LogPositionsCheckBox = New System.Windows.Forms.CheckBox()
        Me.LogAcarsMessagesPanel = New System.Windows.Forms.Panel()
        Me.LogAcarsAirmasterFormatCheckBox = New System.Windows.Forms.CheckBox()
        Me.LogAcarsDataGridFormatCheckBox = New System.Windows.Forms.CheckBox()
        Me.ExcludeNoDataCheckBox = New System.Windows.Forms.CheckBox()
        Me.ExcludeLinkTestQ0CheckBox = New System.Windows.Forms.CheckBox()
        Me.ExcludeSquittersCheckBox = New System.Windows.Forms.CheckBox()
        Me.LogSquitterMessagesCheckBox = New System.Windows.Forms.CheckBox()
        Me.LogAcarsMessagesCheckBox = New System.Windows.Forms.CheckBox()
        Me.TimeGroupBox = New System.Windows.Forms.GroupBox()
        Me.TimePanel = New System.Windows.Forms.Panel()
        Me.LogFileUTCTimeRadioButton = New System.Windows.Forms.RadioButton()
        Me.LogFileLocalPCTimeRadioButton = New System.Windows.Forms.RadioButton()
        Me.LogAcarsMessagesPanel.SuspendLayout()
        Me.TimeGroupBox.SuspendLayout()
        Me.TimePanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'OptionsLogsSaveButton
        '
        Me.OptionsLogsSaveButton.Location = New System.Drawing.Point(32, 342)
        Me.OptionsLogsSaveButton.Name = "OptionsLogsSaveButton"
        Me.OptionsLogsSaveButton.Size = New System.Drawing.Size(75, 23)
        Me.OptionsLogsSaveButton.TabIndex = 0
        Me.OptionsLogsSaveButton.Text = "Save"
        Me.OptionsLogsSaveButton.UseVisualStyleBackColor = True
        '
        'OptionsLogsCancelButton
        '
        Me.OptionsLogsCancelButton.Location = New System.Drawing.Point(129, 342)
        Me.OptionsLogsCancelButton.Name = "OptionsLogsCancelButton"
        Me.OptionsLogsCancelButton.Size = New System.Drawing.Size(75, 23)
        Me.OptionsLogsCancelButton.TabIndex = 1
        Me.OptionsLogsCancelButton.Text = "Cancel"
        Me.OptionsLogsCancelButton.UseVisualStyleBackColor = True
        '
        'LogFileFolderLabel
        '
        Me.LogFileFolderLabel.AutoSize = True
        Me.LogFileFolderLabel.Location = New System.Drawing.Point(18, 38)
        Me.LogFileFolderLabel.Name = "LogFileFolderLabel"
        Me.LogFileFolderLabel.Size = New System.Drawing.Size(39, 13)
        Me.LogFileFolderLabel.TabIndex = 40
        Me.LogFileFolderLabel.Text = "Label1"
        '
        'LogFileFolderButton
        '
        Me.LogFileFolderButton.Location = New System.Drawing.Point(21, 12)
        Me.LogFileFolderButton.Name = "LogFileFolderButton"
        Me.LogFileFolderButton.Size = New System.Drawing.Size(202, 23)
        Me.LogFileFolderButton.TabIndex = 39
        Me.LogFileFolderButton.Text = "Select Log File Folder"
        Me.LogFileFolderButton.UseVisualStyleBackColor = True
        '
        'LogPositionsCheckBox
        '
        Me.LogPositionsCheckBox.AutoSize = True
        Me.LogPositionsCheckBox.Enabled = False
        Me.LogPositionsCheckBox.Location = New System.Drawing.Point(32, 316)
        Me.LogPositionsCheckBox.Name = "LogPositionsCheckBox"
        Me.LogPositionsCheckBox.Size = New System.Drawing.Size(89, 17)
        Me.LogPositionsCheckBox.TabIndex = 41
        Me.LogPositionsCheckBox.Text = "Log Positions"
        Me.LogPositionsCheckBox.UseVisualStyleBackColor = True
        Me.LogPositionsCheckBox.Visible = False
        '
        'LogAcarsMessagesPanel
        '
        Me.LogAcarsMessagesPanel.Controls.Add(Me.LogAcarsAirmasterFormatCheckBox)
        Me.LogAcarsMessagesPanel.Controls.Add(Me.LogAcarsDataGridFormatCheckBox)
        Me.LogAcarsMessagesPanel.Controls.Add(Me.ExcludeNoDataCheckBox)
        Me.LogAcarsMessagesPanel.Controls.Add(Me.ExcludeLinkTestQ0CheckBox)
        Me.LogAcarsMessagesPanel.Controls.Add(Me.ExcludeSquittersCheckBox)
        Me.LogAcarsMessagesPanel.Controls.Add(Me.LogSquitterMessagesCheckBox)
        Me.LogAcarsMessagesPanel.Controls.Add(Me.LogAcarsMessagesCheckBox)
        Me.LogAcarsMessagesPanel.Enabled = False
        Me.LogAcarsMessagesPanel.Location = New System.Drawing.Point(29, 139)
        Me.LogAcarsMessagesPanel.Name = "LogAcarsMessagesPanel"
        Me.LogAcarsMessagesPanel.Size = New System.Drawing.Size(194, 171)
        Me.LogAcarsMessagesPanel.TabIndex = 42
        Me.LogAcarsMessagesPanel.Visible = False
        '
        'LogAcarsAirmasterFormatCheckBox
        '
        Me.LogAcarsAirmasterFormatCheckBox.AutoSize = True
        Me.LogAcarsAirmasterFormatCheckBox.Location = New System.Drawing.Point(26, 26)
        Me.LogAcarsAirmasterFormatCheckBox.Name = "LogAcarsAirmasterFormatCheckBox"
        Me.LogAcarsAirmasterFormatCheckBox.Size = New System.Drawing.Size(104, 17)
        Me.LogAcarsAirmasterFormatCheckBox.TabIndex = 12
        Me.LogAcarsAirmasterFormatCheckBox.Text = "Airmaster Format"
        Me.LogAcarsAirmasterFormatCheckBox.UseVisualStyleBackColor = True
        '
        'LogAcarsDataGridFormatCheckBox
        '
        Me.LogAcarsDataGridFormatCheckBox.AutoSize = True
        Me.LogAcarsDataGridFormatCheckBox.Location = New System.Drawing.Point(26, 49)
        Me.LogAcarsDataGridFormatCheckBox.Name = "LogAcarsDataGridFormatCheckBox"
        Me.LogAcarsDataGridFormatCheckBox.Size = New System.Drawing.Size(126, 17)
        Me.LogAcarsDataGridFormatCheckBox.TabIndex = 11
        Me.LogAcarsDataGridFormatCheckBox.Text = "Data Grid csv Format"
        Me.LogAcarsDataGridFormatCheckBox.UseVisualStyleBackColor = True
        '
        'ExcludeNoDataCheckBox
        '
        Me.ExcludeNoDataCheckBox.AutoSize = True
        Me.ExcludeNoDataCheckBox.Location = New System.Drawing.Point(41, 120)
        Me.ExcludeNoDataCheckBox.Name = "ExcludeNoDataCheckBox"
        Me.ExcludeNoDataCheckBox.Size = New System.Drawing.Size(122, 17)
        Me.ExcludeNoDataCheckBox.TabIndex = 10
        Me.ExcludeNoDataCheckBox.Text = "Exclude No Data (_)"
        Me.ExcludeNoDataCheckBox.UseVisualStyleBackColor = True
        '
        'ExcludeLinkTestQ0CheckBox
        '
        Me.ExcludeLinkTestQ0CheckBox.AutoSize = True
        Me.ExcludeLinkTestQ0CheckBox.Location = New System.Drawing.Point(41, 97)
        Me.ExcludeLinkTestQ0CheckBox.Name = "ExcludeLinkTestQ0CheckBox"
        Me.ExcludeLinkTestQ0CheckBox.Size = New System.Drawing.Size(134, 17)
        Me.ExcludeLinkTestQ0CheckBox.TabIndex = 9
        Me.ExcludeLinkTestQ0CheckBox.Text = "Exclude Link Test (Q0)"
        Me.ExcludeLinkTestQ0CheckBox.UseVisualStyleBackColor = True
        '
        'ExcludeSquittersCheckBox
        '
        Me.ExcludeSquittersCheckBox.AutoSize = True
        Me.ExcludeSquittersCheckBox.Location = New System.Drawing.Point(41, 75)
        Me.ExcludeSquittersCheckBox.Name = "ExcludeSquittersCheckBox"
        Me.ExcludeSquittersCheckBox.Size = New System.Drawing.Size(132, 17)
        Me.ExcludeSquittersCheckBox.TabIndex = 8
        Me.ExcludeSquittersCheckBox.Text = "Exclude Squitters (SQ)"
        Me.ExcludeSquittersCheckBox.UseVisualStyleBackColor = True
        '
        'LogSquitterMessagesCheckBox
        '
        Me.LogSquitterMessagesCheckBox.AutoSize = True
        Me.LogSquitterMessagesCheckBox.Location = New System.Drawing.Point(21, 143)
        Me.LogSquitterMessagesCheckBox.Name = "LogSquitterMessagesCheckBox"
        Me.LogSquitterMessagesCheckBox.Size = New System.Drawing.Size(134, 17)
        Me.LogSquitterMessagesCheckBox.TabIndex = 7
        Me.LogSquitterMessagesCheckBox.Text = "Log Squitter Messages"
        Me.LogSquitterMessagesCheckBox.UseVisualStyleBackColor = True
        '
        'LogAcarsMessagesCheckBox
        '
        Me.LogAcarsMessagesCheckBox.AutoSize = True
        Me.LogAcarsMessagesCheckBox.Location = New System.Drawing.Point(3, 3)
        Me.LogAcarsMessagesCheckBox.Name = "LogAcarsMessagesCheckBox"
        Me.LogAcarsMessagesCheckBox.Size = New System.Drawing.Size(125, 17)
        Me.LogAcarsMessagesCheckBox.TabIndex = 6
        Me.LogAcarsMessagesCheckBox.Text = "Log Acars Messages"
        Me.LogAcarsMessagesCheckBox.UseVisualStyleBackColor = True
        '
        'TimeGroupBox
        '
        Me.TimeGroupBox.Controls.Add(Me.TimePanel)
        Me.TimeGroupBox.Enabled = False
        Me.TimeGroupBox.Location = New System.Drawing.Point(23, 71)
        Me.TimeGroupBox.Name = "TimeGroupBox"
        Me.TimeGroupBox.Size = New System.Drawing.Size(150, 62)
        Me.TimeGroupBox.TabIndex = 44
        Me.TimeGroupBox.TabStop = False
        Me.TimeGroupBox.Text = "Create Log Files based on"
        Me.TimeGroupBox.Visible = False
        '
        'TimePanel
        '
        Me.TimePanel.Controls.Add(Me.LogFileUTCTimeRadioButton)
        Me.TimePanel.Controls.Add(Me.LogFileLocalPCTimeRadioButton)
        Me.TimePanel.Location = New System.Drawing.Point(29, 13)
        Me.TimePanel.Name = "TimePanel"
        Me.TimePanel.Size = New System.Drawing.Size(81, 49)
        Me.TimePanel.TabIndex = 46
        '
        'LogFileUTCTimeRadioButton
        '
        Me.LogFileUTCTimeRadioButton.AutoSize = True
        Me.LogFileUTCTimeRadioButton.Location = New System.Drawing.Point(3, 28)
        Me.LogFileUTCTimeRadioButton.Name = "LogFileUTCTimeRadioButton"
        Me.LogFileUTCTimeRadioButton.Size = New System.Drawing.Size(73, 17)
        Me.LogFileUTCTimeRadioButton.TabIndex = 5
        Me.LogFileUTCTimeRadioButton.TabStop = True
        Me.LogFileUTCTimeRadioButton.Text = "UTC Time"
        Me.LogFileUTCTimeRadioButton.UseVisualStyleBackColor = True
        '
        'LogFileLocalPCTimeRadioButton
        '
        Me.LogFileLocalPCTimeRadioButton.AutoSize = True
        Me.LogFileLocalPCTimeRadioButton.Location = New System.Drawing.Point(3, 5)
        Me.LogFileLocalPCTimeRadioButton.Name = "LogFileLocalPCTimeRadioButton"
        Me.LogFileLocalPCTimeRadioButton.Size = New System.Drawing.Size(77, 17)
        Me.LogFileLocalPCTimeRadioButton.TabIndex = 4
        Me.LogFileLocalPCTimeRadioButton.TabStop = True
        Me.LogFileLocalPCTimeRadioButton.Text = "Local Time"
        Me.LogFileLocalPCTimeRadioButton.UseVisualStyleBackColor = True
        '
        'OptionsLogFilesForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(257, 376)
        Me.Controls.Add(Me.TimeGroupBox)
        Me.Controls.Add(Me.LogAcarsMessagesPanel)
        Me.Controls.Add(Me.LogPositionsCheckBox)
        Me.Controls.Add(Me.LogFileFolderLabel)
        Me.Controls.Add(Me.LogFileFolderButton)
        Me.Controls.Add(Me.OptionsLogsCancelButton)
        Me.Controls.Add(Me.OptionsLogsSaveButton)
        Me.Name = "OptionsLogFilesForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Log Files"
        Me.LogAcarsMessagesPanel.ResumeLayout(False)
        Me.LogAcarsMessagesPanel.PerformLayout()
        Me.TimeGroupBox.ResumeLayout(False)
        Me.TimePanel.ResumeLayout(False)
        Me.TimePanel.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout

End Sub

    Friend WithEvents OptionsLogsSaveButton As System.Windows.Forms.Button
    Friend WithEvents OptionsLogsCancelButton As System.Windows.Forms.Button
    Friend WithEvents LogFileFolderLabel As System.Windows.Forms.Label
    Friend WithEvents LogFileFolderButton As System.Windows.Forms.Button
    Friend WithEvents LogPositionsCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents LogAcarsMessagesPanel As System.Windows.Forms.Panel
    Friend WithEvents ExcludeNoDataCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ExcludeLinkTestQ0CheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ExcludeSquittersCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents LogSquitterMessagesCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents LogAcarsMessagesCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents TimeGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents TimePanel As System.Windows.Forms.Panel
    Friend WithEvents LogFileUTCTimeRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents LogFileLocalPCTimeRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents LogAcarsAirmasterFormatCheckBox As CheckBox
    Friend WithEvents LogAcarsDataGridFormatCheckBox As CheckBox
End Class
