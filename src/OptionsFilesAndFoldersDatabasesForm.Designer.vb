<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class OptionsFilesAndFoldersDatabasesForm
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
        Me.WaypointsDatabaseFilenameLabel = New System.Windows.Forms.Label()
        Me.HFDLActiveFrequenciesDatabaseFilenameButton = New System.Windows.Forms.Button()
        Me.RoutesDatabaseFilenameLabel = New System.Windows.Forms.Label()
        Me.WaypointsDatabaseFilenameButton = New System.Windows.Forms.Button()
        Me.FilesAndFoldersDatabasesCancelButton = New System.Windows.Forms.Button()
        Me.FilesAndFoldersDatabasesSaveButton = New System.Windows.Forms.Button()
        Me.RoutesDatabaseFilenameButton = New System.Windows.Forms.Button()
        Me.BasestationDatabaseFilenameButton = New System.Windows.Forms.Button()
        Me.BasestationDatabaseFilenameLabel = New System.Windows.Forms.Label()
        Me.HFDLActiveFrequenciesDatabaseFilenameLabel = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'WaypointsDatabaseFilenameLabel
        '
        Me.WaypointsDatabaseFilenameLabel.AutoSize = True
        Me.WaypointsDatabaseFilenameLabel.Enabled = False
        Me.WaypointsDatabaseFilenameLabel.Location = New System.Drawing.Point(12, 174)
        Me.WaypointsDatabaseFilenameLabel.Name = "WaypointsDatabaseFilenameLabel"
        Me.WaypointsDatabaseFilenameLabel.Size = New System.Drawing.Size(39, 13)
        Me.WaypointsDatabaseFilenameLabel.TabIndex = 54
        Me.WaypointsDatabaseFilenameLabel.Text = "Label1"
        '
        'HFDLActiveFrequenciesDatabaseFilenameButton
        '
        Me.HFDLActiveFrequenciesDatabaseFilenameButton.Location = New System.Drawing.Point(12, 12)
        Me.HFDLActiveFrequenciesDatabaseFilenameButton.Name = "HFDLActiveFrequenciesDatabaseFilenameButton"
        Me.HFDLActiveFrequenciesDatabaseFilenameButton.Size = New System.Drawing.Size(201, 23)
        Me.HFDLActiveFrequenciesDatabaseFilenameButton.TabIndex = 53
        Me.HFDLActiveFrequenciesDatabaseFilenameButton.Text = "HFDL Active Frequencies Database"
        Me.HFDLActiveFrequenciesDatabaseFilenameButton.UseVisualStyleBackColor = True
        '
        'RoutesDatabaseFilenameLabel
        '
        Me.RoutesDatabaseFilenameLabel.AutoSize = True
        Me.RoutesDatabaseFilenameLabel.Enabled = False
        Me.RoutesDatabaseFilenameLabel.Location = New System.Drawing.Point(9, 127)
        Me.RoutesDatabaseFilenameLabel.Name = "RoutesDatabaseFilenameLabel"
        Me.RoutesDatabaseFilenameLabel.Size = New System.Drawing.Size(39, 13)
        Me.RoutesDatabaseFilenameLabel.TabIndex = 52
        Me.RoutesDatabaseFilenameLabel.Text = "Label1"
        '
        'WaypointsDatabaseFilenameButton
        '
        Me.WaypointsDatabaseFilenameButton.Enabled = False
        Me.WaypointsDatabaseFilenameButton.Location = New System.Drawing.Point(11, 148)
        Me.WaypointsDatabaseFilenameButton.Name = "WaypointsDatabaseFilenameButton"
        Me.WaypointsDatabaseFilenameButton.Size = New System.Drawing.Size(202, 23)
        Me.WaypointsDatabaseFilenameButton.TabIndex = 51
        Me.WaypointsDatabaseFilenameButton.Text = "Waypoints Data Database"
        Me.WaypointsDatabaseFilenameButton.UseVisualStyleBackColor = True
        '
        'FilesAndFoldersDatabasesCancelButton
        '
        Me.FilesAndFoldersDatabasesCancelButton.Location = New System.Drawing.Point(126, 197)
        Me.FilesAndFoldersDatabasesCancelButton.Name = "FilesAndFoldersDatabasesCancelButton"
        Me.FilesAndFoldersDatabasesCancelButton.Size = New System.Drawing.Size(75, 23)
        Me.FilesAndFoldersDatabasesCancelButton.TabIndex = 48
        Me.FilesAndFoldersDatabasesCancelButton.Text = "Cancel"
        Me.FilesAndFoldersDatabasesCancelButton.UseVisualStyleBackColor = True
        '
        'FilesAndFoldersDatabasesSaveButton
        '
        Me.FilesAndFoldersDatabasesSaveButton.Location = New System.Drawing.Point(17, 197)
        Me.FilesAndFoldersDatabasesSaveButton.Name = "FilesAndFoldersDatabasesSaveButton"
        Me.FilesAndFoldersDatabasesSaveButton.Size = New System.Drawing.Size(75, 23)
        Me.FilesAndFoldersDatabasesSaveButton.TabIndex = 47
        Me.FilesAndFoldersDatabasesSaveButton.Text = "Save"
        Me.FilesAndFoldersDatabasesSaveButton.UseVisualStyleBackColor = True
        '
        'RoutesDatabaseFilenameButton
        '
        Me.RoutesDatabaseFilenameButton.Enabled = False
        Me.RoutesDatabaseFilenameButton.Location = New System.Drawing.Point(12, 101)
        Me.RoutesDatabaseFilenameButton.Name = "RoutesDatabaseFilenameButton"
        Me.RoutesDatabaseFilenameButton.Size = New System.Drawing.Size(202, 23)
        Me.RoutesDatabaseFilenameButton.TabIndex = 55
        Me.RoutesDatabaseFilenameButton.Text = "Routes Database"
        Me.RoutesDatabaseFilenameButton.UseVisualStyleBackColor = True
        '
        'BasestationDatabaseFilenameButton
        '
        Me.BasestationDatabaseFilenameButton.Enabled = False
        Me.BasestationDatabaseFilenameButton.Location = New System.Drawing.Point(12, 54)
        Me.BasestationDatabaseFilenameButton.Name = "BasestationDatabaseFilenameButton"
        Me.BasestationDatabaseFilenameButton.Size = New System.Drawing.Size(202, 23)
        Me.BasestationDatabaseFilenameButton.TabIndex = 56
        Me.BasestationDatabaseFilenameButton.Text = "Basestation (Aircraft) Database"
        Me.BasestationDatabaseFilenameButton.UseVisualStyleBackColor = True
        '
        'BasestationDatabaseFilenameLabel
        '
        Me.BasestationDatabaseFilenameLabel.AutoSize = True
        Me.BasestationDatabaseFilenameLabel.Enabled = False
        Me.BasestationDatabaseFilenameLabel.Location = New System.Drawing.Point(9, 80)
        Me.BasestationDatabaseFilenameLabel.Name = "BasestationDatabaseFilenameLabel"
        Me.BasestationDatabaseFilenameLabel.Size = New System.Drawing.Size(39, 13)
        Me.BasestationDatabaseFilenameLabel.TabIndex = 57
        Me.BasestationDatabaseFilenameLabel.Text = "Label1"
        '
        'HFDLActiveFrequenciesDatabaseFilenameLabel
        '
        Me.HFDLActiveFrequenciesDatabaseFilenameLabel.AutoSize = True
        Me.HFDLActiveFrequenciesDatabaseFilenameLabel.Location = New System.Drawing.Point(9, 38)
        Me.HFDLActiveFrequenciesDatabaseFilenameLabel.Name = "HFDLActiveFrequenciesDatabaseFilenameLabel"
        Me.HFDLActiveFrequenciesDatabaseFilenameLabel.Size = New System.Drawing.Size(39, 13)
        Me.HFDLActiveFrequenciesDatabaseFilenameLabel.TabIndex = 58
        Me.HFDLActiveFrequenciesDatabaseFilenameLabel.Text = "Label1"
        '
        'OptionsFilesAndFoldersDatabasesForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(223, 232)
        Me.Controls.Add(Me.HFDLActiveFrequenciesDatabaseFilenameLabel)
        Me.Controls.Add(Me.BasestationDatabaseFilenameLabel)
        Me.Controls.Add(Me.BasestationDatabaseFilenameButton)
        Me.Controls.Add(Me.RoutesDatabaseFilenameButton)
        Me.Controls.Add(Me.WaypointsDatabaseFilenameLabel)
        Me.Controls.Add(Me.HFDLActiveFrequenciesDatabaseFilenameButton)
        Me.Controls.Add(Me.RoutesDatabaseFilenameLabel)
        Me.Controls.Add(Me.WaypointsDatabaseFilenameButton)
        Me.Controls.Add(Me.FilesAndFoldersDatabasesCancelButton)
        Me.Controls.Add(Me.FilesAndFoldersDatabasesSaveButton)
        Me.Name = "OptionsFilesAndFoldersDatabasesForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Files and Folders - Databases"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents WaypointsDatabaseFilenameLabel As Label
    Friend WithEvents HFDLActiveFrequenciesDatabaseFilenameButton As Button
    Friend WithEvents RoutesDatabaseFilenameLabel As Label
    Friend WithEvents WaypointsDatabaseFilenameButton As Button
    Friend WithEvents FilesAndFoldersDatabasesCancelButton As Button
    Friend WithEvents FilesAndFoldersDatabasesSaveButton As Button
    Friend WithEvents RoutesDatabaseFilenameButton As Button
    Friend WithEvents BasestationDatabaseFilenameButton As Button
    Friend WithEvents BasestationDatabaseFilenameLabel As Label
    Friend WithEvents HFDLActiveFrequenciesDatabaseFilenameLabel As Label
End Class
