Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ActiveFrequencyDataGrid = New System.Windows.Forms.DataGridView()
        Me.ActiveFrequencyMenuStrip = New System.Windows.Forms.MenuStrip()
        Me.StartToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OptionsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OptionsColoursAndFontsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OptionsFilesAndFoldersToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OptionsFilesAndFoldersDatabasesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OptionsFilesAndFoldersOthersToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OptionsLogFilesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OptionsMiscellaneousSettingsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.StatisticsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveDataGridToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UserMessageToolStrip = New System.Windows.Forms.ToolStrip()
        Me.UserMessageToolStripLabel = New System.Windows.Forms.ToolStripLabel()
        Me.DisplayToolStripProgressBar = New System.Windows.Forms.ToolStripProgressBar()
        Me.StatusToolStripLabel = New System.Windows.Forms.ToolStripLabel()
        Me.ErrorToolStripLabel = New System.Windows.Forms.ToolStripLabel()
        Me.SortedColumnToolStripLabel = New System.Windows.Forms.ToolStripLabel()
        Me.DisplayTimer = New System.Windows.Forms.Timer(Me.components)
        Me.MidnightRolloverTimer = New System.Windows.Forms.Timer(Me.components)
        Me.RefreshActiveFrequencyDisplayTimer = New System.Windows.Forms.Timer(Me.components)
        CType(Me.ActiveFrequencyDataGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ActiveFrequencyMenuStrip.SuspendLayout()
        Me.UserMessageToolStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'ActiveFrequencyDataGrid
        '
        Me.ActiveFrequencyDataGrid.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ActiveFrequencyDataGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.ActiveFrequencyDataGrid.Location = New System.Drawing.Point(1, 52)
        Me.ActiveFrequencyDataGrid.Name = "ActiveFrequencyDataGrid"
        Me.ActiveFrequencyDataGrid.Size = New System.Drawing.Size(517, 255)
        Me.ActiveFrequencyDataGrid.TabIndex = 4
        '
        'ActiveFrequencyMenuStrip
        '
        Me.ActiveFrequencyMenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StartToolStripMenuItem, Me.ExitToolStripMenuItem, Me.OptionsToolStripMenuItem, Me.StatisticsToolStripMenuItem, Me.SaveDataGridToolStripMenuItem})
        Me.ActiveFrequencyMenuStrip.Location = New System.Drawing.Point(0, 0)
        Me.ActiveFrequencyMenuStrip.Name = "ActiveFrequencyMenuStrip"
        Me.ActiveFrequencyMenuStrip.Size = New System.Drawing.Size(519, 24)
        Me.ActiveFrequencyMenuStrip.Stretch = False
        Me.ActiveFrequencyMenuStrip.TabIndex = 5
        Me.ActiveFrequencyMenuStrip.Text = "MenuStrip"
        '
        'StartToolStripMenuItem
        '
        Me.StartToolStripMenuItem.Name = "StartToolStripMenuItem"
        Me.StartToolStripMenuItem.Size = New System.Drawing.Size(43, 20)
        Me.StartToolStripMenuItem.Text = "Start"
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.Size = New System.Drawing.Size(38, 20)
        Me.ExitToolStripMenuItem.Text = "Exit"
        '
        'OptionsToolStripMenuItem
        '
        Me.OptionsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OptionsColoursAndFontsToolStripMenuItem, Me.OptionsFilesAndFoldersToolStripMenuItem, Me.OptionsLogFilesToolStripMenuItem, Me.OptionsMiscellaneousSettingsToolStripMenuItem})
        Me.OptionsToolStripMenuItem.Name = "OptionsToolStripMenuItem"
        Me.OptionsToolStripMenuItem.Size = New System.Drawing.Size(73, 20)
        Me.OptionsToolStripMenuItem.Text = "Options ..."
        '
        'OptionsColoursAndFontsToolStripMenuItem
        '
        Me.OptionsColoursAndFontsToolStripMenuItem.Name = "OptionsColoursAndFontsToolStripMenuItem"
        Me.OptionsColoursAndFontsToolStripMenuItem.Size = New System.Drawing.Size(206, 22)
        Me.OptionsColoursAndFontsToolStripMenuItem.Text = "Colours and Fonts"
        '
        'OptionsFilesAndFoldersToolStripMenuItem
        '
        Me.OptionsFilesAndFoldersToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OptionsFilesAndFoldersDatabasesToolStripMenuItem, Me.OptionsFilesAndFoldersOthersToolStripMenuItem})
        Me.OptionsFilesAndFoldersToolStripMenuItem.Name = "OptionsFilesAndFoldersToolStripMenuItem"
        Me.OptionsFilesAndFoldersToolStripMenuItem.Size = New System.Drawing.Size(206, 22)
        Me.OptionsFilesAndFoldersToolStripMenuItem.Text = "Files and Folders ..."
        '
        'OptionsFilesAndFoldersDatabasesToolStripMenuItem
        '
        Me.OptionsFilesAndFoldersDatabasesToolStripMenuItem.Enabled = False
        Me.OptionsFilesAndFoldersDatabasesToolStripMenuItem.Name = "OptionsFilesAndFoldersDatabasesToolStripMenuItem"
        Me.OptionsFilesAndFoldersDatabasesToolStripMenuItem.Size = New System.Drawing.Size(139, 22)
        Me.OptionsFilesAndFoldersDatabasesToolStripMenuItem.Text = "Databases ..."
        Me.OptionsFilesAndFoldersDatabasesToolStripMenuItem.Visible = False
        '
        'OptionsFilesAndFoldersOthersToolStripMenuItem
        '
        Me.OptionsFilesAndFoldersOthersToolStripMenuItem.Name = "OptionsFilesAndFoldersOthersToolStripMenuItem"
        Me.OptionsFilesAndFoldersOthersToolStripMenuItem.Size = New System.Drawing.Size(139, 22)
        Me.OptionsFilesAndFoldersOthersToolStripMenuItem.Text = "Others ..."
        '
        'OptionsLogFilesToolStripMenuItem
        '
        Me.OptionsLogFilesToolStripMenuItem.Name = "OptionsLogFilesToolStripMenuItem"
        Me.OptionsLogFilesToolStripMenuItem.Size = New System.Drawing.Size(206, 22)
        Me.OptionsLogFilesToolStripMenuItem.Text = "Log Files ..."
        '
        'OptionsMiscellaneousSettingsToolStripMenuItem
        '
        Me.OptionsMiscellaneousSettingsToolStripMenuItem.Name = "OptionsMiscellaneousSettingsToolStripMenuItem"
        Me.OptionsMiscellaneousSettingsToolStripMenuItem.Size = New System.Drawing.Size(206, 22)
        Me.OptionsMiscellaneousSettingsToolStripMenuItem.Text = "Miscellaneous Settings ..."
        '
        'StatisticsToolStripMenuItem
        '
        Me.StatisticsToolStripMenuItem.Name = "StatisticsToolStripMenuItem"
        Me.StatisticsToolStripMenuItem.Size = New System.Drawing.Size(77, 20)
        Me.StatisticsToolStripMenuItem.Text = "Statistics ..."
        '
        'SaveDataGridToolStripMenuItem
        '
        Me.SaveDataGridToolStripMenuItem.Name = "SaveDataGridToolStripMenuItem"
        Me.SaveDataGridToolStripMenuItem.Size = New System.Drawing.Size(95, 20)
        Me.SaveDataGridToolStripMenuItem.Text = "Save Data Grid"
        '
        'UserMessageToolStrip
        '
        Me.UserMessageToolStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.UserMessageToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.UserMessageToolStripLabel, Me.DisplayToolStripProgressBar, Me.StatusToolStripLabel, Me.ErrorToolStripLabel, Me.SortedColumnToolStripLabel})
        Me.UserMessageToolStrip.Location = New System.Drawing.Point(0, 24)
        Me.UserMessageToolStrip.Name = "UserMessageToolStrip"
        Me.UserMessageToolStrip.Size = New System.Drawing.Size(519, 25)
        Me.UserMessageToolStrip.TabIndex = 6
        Me.UserMessageToolStrip.Text = "ToolStrip1"
        '
        'UserMessageToolStripLabel
        '
        Me.UserMessageToolStripLabel.Name = "UserMessageToolStripLabel"
        Me.UserMessageToolStripLabel.Size = New System.Drawing.Size(79, 22)
        Me.UserMessageToolStripLabel.Text = "User Message"
        '
        'DisplayToolStripProgressBar
        '
        Me.DisplayToolStripProgressBar.Name = "DisplayToolStripProgressBar"
        Me.DisplayToolStripProgressBar.Size = New System.Drawing.Size(100, 22)
        '
        'StatusToolStripLabel
        '
        Me.StatusToolStripLabel.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.StatusToolStripLabel.Name = "StatusToolStripLabel"
        Me.StatusToolStripLabel.Size = New System.Drawing.Size(42, 22)
        Me.StatusToolStripLabel.Text = "Status"
        '
        'ErrorToolStripLabel
        '
        Me.ErrorToolStripLabel.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.ErrorToolStripLabel.Name = "ErrorToolStripLabel"
        Me.ErrorToolStripLabel.Size = New System.Drawing.Size(35, 22)
        Me.ErrorToolStripLabel.Text = "Error"
        '
        'SortedColumnToolStripLabel
        '
        Me.SortedColumnToolStripLabel.Name = "SortedColumnToolStripLabel"
        Me.SortedColumnToolStripLabel.Size = New System.Drawing.Size(84, 22)
        Me.SortedColumnToolStripLabel.Text = "SortedColumn"
        '
        'MainForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(519, 308)
        Me.Controls.Add(Me.UserMessageToolStrip)
        Me.Controls.Add(Me.ActiveFrequencyDataGrid)
        Me.Controls.Add(Me.ActiveFrequencyMenuStrip)
        Me.MainMenuStrip = Me.ActiveFrequencyMenuStrip
        Me.Name = "MainForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Form1"
        CType(Me.ActiveFrequencyDataGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ActiveFrequencyMenuStrip.ResumeLayout(False)
        Me.ActiveFrequencyMenuStrip.PerformLayout()
        Me.UserMessageToolStrip.ResumeLayout(False)
        Me.UserMessageToolStrip.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents ActiveFrequencyMenuStrip As MenuStrip
    Friend WithEvents StartToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents StatisticsToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ExitToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents OptionsToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents OptionsMiscellaneousSettingsToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents OptionsFilesAndFoldersToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents OptionsFilesAndFoldersDatabasesToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents OptionsFilesAndFoldersOthersToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents OptionsLogFilesToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents OptionsColoursAndFontsToolStripMenuItem As ToolStripMenuItem
    Public WithEvents ActiveFrequencyDataGrid As DataGridView
    Friend WithEvents UserMessageToolStrip As ToolStrip
    Friend WithEvents UserMessageToolStripLabel As ToolStripLabel
    Friend WithEvents SaveDataGridToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents DisplayTimer As Timer
    Friend WithEvents DisplayToolStripProgressBar As ToolStripProgressBar
    Friend WithEvents StatusToolStripLabel As ToolStripLabel
    Friend WithEvents ErrorToolStripLabel As ToolStripLabel
    Friend WithEvents SortedColumnToolStripLabel As ToolStripLabel
    Friend WithEvents MidnightRolloverTimer As Timer
    Friend WithEvents RefreshActiveFrequencyDisplayTimer As Timer

    Private Structure ColumnDisplayStructure
        Public DisplayIndex As Integer
        Public ColumnIndex As Integer
        Public ColumnTitle As String
        Public ColumnName As String
        Public DisplayLength As Integer
    End Structure
End Class
