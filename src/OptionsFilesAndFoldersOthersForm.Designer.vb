<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class OptionsFilesAndFoldersOthersForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.HFDLSystemTableFilenameLabel = New System.Windows.Forms.Label()
        Me.HFDLSystemTableFilenameButton = New System.Windows.Forms.Button()
        Me.FilesAndFoldersOthersCancelButton = New System.Windows.Forms.Button()
        Me.FilesAndFoldersOthersSaveButton = New System.Windows.Forms.Button()
        Me.CountriesDatFilenameLabel = New System.Windows.Forms.Label()
        Me.CountriesDatButton = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'HFDLSystemTableFilenameLabel
        '
        Me.HFDLSystemTableFilenameLabel.AutoSize = True
        Me.HFDLSystemTableFilenameLabel.Location = New System.Drawing.Point(9, 38)
        Me.HFDLSystemTableFilenameLabel.Name = "HFDLSystemTableFilenameLabel"
        Me.HFDLSystemTableFilenameLabel.Size = New System.Drawing.Size(39, 13)
        Me.HFDLSystemTableFilenameLabel.TabIndex = 50
        Me.HFDLSystemTableFilenameLabel.Text = "Label1"
        '
        'HFDLSystemTableFilenameButton
        '
        Me.HFDLSystemTableFilenameButton.Location = New System.Drawing.Point(12, 12)
        Me.HFDLSystemTableFilenameButton.Name = "HFDLSystemTableFilenameButton"
        Me.HFDLSystemTableFilenameButton.Size = New System.Drawing.Size(194, 23)
        Me.HFDLSystemTableFilenameButton.TabIndex = 49
        Me.HFDLSystemTableFilenameButton.Text = "HFDL System Table File"
        Me.HFDLSystemTableFilenameButton.UseVisualStyleBackColor = True
        '
        'FilesAndFoldersOthersCancelButton
        '
        Me.FilesAndFoldersOthersCancelButton.Location = New System.Drawing.Point(121, 108)
        Me.FilesAndFoldersOthersCancelButton.Name = "FilesAndFoldersOthersCancelButton"
        Me.FilesAndFoldersOthersCancelButton.Size = New System.Drawing.Size(75, 23)
        Me.FilesAndFoldersOthersCancelButton.TabIndex = 48
        Me.FilesAndFoldersOthersCancelButton.Text = "Cancel"
        Me.FilesAndFoldersOthersCancelButton.UseVisualStyleBackColor = True
        '
        'FilesAndFoldersOthersSaveButton
        '
        Me.FilesAndFoldersOthersSaveButton.Location = New System.Drawing.Point(22, 108)
        Me.FilesAndFoldersOthersSaveButton.Name = "FilesAndFoldersOthersSaveButton"
        Me.FilesAndFoldersOthersSaveButton.Size = New System.Drawing.Size(75, 23)
        Me.FilesAndFoldersOthersSaveButton.TabIndex = 47
        Me.FilesAndFoldersOthersSaveButton.Text = "Save"
        Me.FilesAndFoldersOthersSaveButton.UseVisualStyleBackColor = True
        '
        'CountriesDatFilenameLabel
        '
        Me.CountriesDatFilenameLabel.AutoSize = True
        Me.CountriesDatFilenameLabel.Enabled = False
        Me.CountriesDatFilenameLabel.Location = New System.Drawing.Point(9, 80)
        Me.CountriesDatFilenameLabel.Name = "CountriesDatFilenameLabel"
        Me.CountriesDatFilenameLabel.Size = New System.Drawing.Size(39, 13)
        Me.CountriesDatFilenameLabel.TabIndex = 44
        Me.CountriesDatFilenameLabel.Text = "Label1"
        Me.CountriesDatFilenameLabel.Visible = False
        '
        'CountriesDatButton
        '
        Me.CountriesDatButton.Enabled = False
        Me.CountriesDatButton.Location = New System.Drawing.Point(12, 54)
        Me.CountriesDatButton.Name = "CountriesDatButton"
        Me.CountriesDatButton.Size = New System.Drawing.Size(194, 23)
        Me.CountriesDatButton.TabIndex = 43
        Me.CountriesDatButton.Text = "Countries.dat File"
        Me.CountriesDatButton.UseVisualStyleBackColor = True
        Me.CountriesDatButton.Visible = False
        '
        'OptionsFilesAndFoldersOthersForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(215, 143)
        Me.Controls.Add(Me.HFDLSystemTableFilenameLabel)
        Me.Controls.Add(Me.HFDLSystemTableFilenameButton)
        Me.Controls.Add(Me.FilesAndFoldersOthersCancelButton)
        Me.Controls.Add(Me.FilesAndFoldersOthersSaveButton)
        Me.Controls.Add(Me.CountriesDatFilenameLabel)
        Me.Controls.Add(Me.CountriesDatButton)
        Me.Name = "OptionsFilesAndFoldersOthersForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Files and Folders - Others"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents HFDLSystemTableFilenameLabel As Label
    Friend WithEvents HFDLSystemTableFilenameButton As Button
    Friend WithEvents FilesAndFoldersOthersCancelButton As Button
    Friend WithEvents FilesAndFoldersOthersSaveButton As Button
    Friend WithEvents CountriesDatFilenameLabel As Label
    Friend WithEvents CountriesDatButton As Button
End Class
