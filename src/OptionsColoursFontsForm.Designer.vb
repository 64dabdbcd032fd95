<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class OptionsColoursFontsForm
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
        Me.ColoursSaveButton = New System.Windows.Forms.Button()
        Me.ColoursCancelButton = New System.Windows.Forms.Button()
        Me.LineColourLabel = New System.Windows.Forms.Label()
        Me.BackgroundColourLabel = New System.Windows.Forms.Label()
        Me.TextColourLabel = New System.Windows.Forms.Label()
        Me.LineColourSetButton = New System.Windows.Forms.Button()
        Me.LineColourTextBox = New System.Windows.Forms.TextBox()
        Me.BackgroundColourTextBox = New System.Windows.Forms.TextBox()
        Me.TextColourTextBox = New System.Windows.Forms.TextBox()
        Me.BackgroundColourSetButton = New System.Windows.Forms.Button()
        Me.TextColourSetButton = New System.Windows.Forms.Button()
        Me.SelectedColourLabel = New System.Windows.Forms.Label()
        Me.SelectedColourButton = New System.Windows.Forms.Button()
        Me.SelectedColourTextBox = New System.Windows.Forms.TextBox()
        Me.DatagridFontButton = New System.Windows.Forms.Button()
        Me.ResetToDefaultButton = New System.Windows.Forms.Button()
        Me.HomeSquitterLabel = New System.Windows.Forms.Label()
        Me.GroundStationTimeoutLabel = New System.Windows.Forms.Label()
        Me.HomeSquitterColourTextBox = New System.Windows.Forms.TextBox()
        Me.GroundStationTimeoutColourTextBox = New System.Windows.Forms.TextBox()
        Me.HomeSquitterButton = New System.Windows.Forms.Button()
        Me.GroundStationTimeoutButton = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'ColoursSaveButton
        '
        Me.ColoursSaveButton.Location = New System.Drawing.Point(114, 223)
        Me.ColoursSaveButton.Name = "ColoursSaveButton"
        Me.ColoursSaveButton.Size = New System.Drawing.Size(75, 23)
        Me.ColoursSaveButton.TabIndex = 0
        Me.ColoursSaveButton.Text = "Save"
        Me.ColoursSaveButton.UseVisualStyleBackColor = True
        '
        'ColoursCancelButton
        '
        Me.ColoursCancelButton.Location = New System.Drawing.Point(204, 223)
        Me.ColoursCancelButton.Name = "ColoursCancelButton"
        Me.ColoursCancelButton.Size = New System.Drawing.Size(75, 23)
        Me.ColoursCancelButton.TabIndex = 1
        Me.ColoursCancelButton.Text = "Cancel"
        Me.ColoursCancelButton.UseVisualStyleBackColor = True
        '
        'LineColourLabel
        '
        Me.LineColourLabel.AutoSize = True
        Me.LineColourLabel.Location = New System.Drawing.Point(4, 14)
        Me.LineColourLabel.Name = "LineColourLabel"
        Me.LineColourLabel.Size = New System.Drawing.Size(30, 13)
        Me.LineColourLabel.TabIndex = 2
        Me.LineColourLabel.Text = "Line:"
        '
        'BackgroundColourLabel
        '
        Me.BackgroundColourLabel.AutoSize = True
        Me.BackgroundColourLabel.Location = New System.Drawing.Point(4, 41)
        Me.BackgroundColourLabel.Name = "BackgroundColourLabel"
        Me.BackgroundColourLabel.Size = New System.Drawing.Size(68, 13)
        Me.BackgroundColourLabel.TabIndex = 3
        Me.BackgroundColourLabel.Text = "Background:"
        '
        'TextColourLabel
        '
        Me.TextColourLabel.AutoSize = True
        Me.TextColourLabel.Location = New System.Drawing.Point(4, 69)
        Me.TextColourLabel.Name = "TextColourLabel"
        Me.TextColourLabel.Size = New System.Drawing.Size(31, 13)
        Me.TextColourLabel.TabIndex = 4
        Me.TextColourLabel.Text = "Text:"
        '
        'LineColourSetButton
        '
        Me.LineColourSetButton.Location = New System.Drawing.Point(227, 14)
        Me.LineColourSetButton.Name = "LineColourSetButton"
        Me.LineColourSetButton.Size = New System.Drawing.Size(67, 23)
        Me.LineColourSetButton.TabIndex = 5
        Me.LineColourSetButton.Text = "Set Colour"
        Me.LineColourSetButton.UseVisualStyleBackColor = True
        '
        'LineColourTextBox
        '
        Me.LineColourTextBox.Location = New System.Drawing.Point(157, 16)
        Me.LineColourTextBox.Name = "LineColourTextBox"
        Me.LineColourTextBox.ReadOnly = True
        Me.LineColourTextBox.Size = New System.Drawing.Size(64, 20)
        Me.LineColourTextBox.TabIndex = 6
        Me.LineColourTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'BackgroundColourTextBox
        '
        Me.BackgroundColourTextBox.Location = New System.Drawing.Point(157, 43)
        Me.BackgroundColourTextBox.Name = "BackgroundColourTextBox"
        Me.BackgroundColourTextBox.ReadOnly = True
        Me.BackgroundColourTextBox.Size = New System.Drawing.Size(64, 20)
        Me.BackgroundColourTextBox.TabIndex = 7
        '
        'TextColourTextBox
        '
        Me.TextColourTextBox.Location = New System.Drawing.Point(157, 71)
        Me.TextColourTextBox.Name = "TextColourTextBox"
        Me.TextColourTextBox.ReadOnly = True
        Me.TextColourTextBox.Size = New System.Drawing.Size(64, 20)
        Me.TextColourTextBox.TabIndex = 8
        Me.TextColourTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'BackgroundColourSetButton
        '
        Me.BackgroundColourSetButton.Location = New System.Drawing.Point(227, 41)
        Me.BackgroundColourSetButton.Name = "BackgroundColourSetButton"
        Me.BackgroundColourSetButton.Size = New System.Drawing.Size(67, 23)
        Me.BackgroundColourSetButton.TabIndex = 9
        Me.BackgroundColourSetButton.Text = "Set Colour"
        Me.BackgroundColourSetButton.UseVisualStyleBackColor = True
        '
        'TextColourSetButton
        '
        Me.TextColourSetButton.Location = New System.Drawing.Point(227, 68)
        Me.TextColourSetButton.Name = "TextColourSetButton"
        Me.TextColourSetButton.Size = New System.Drawing.Size(67, 23)
        Me.TextColourSetButton.TabIndex = 10
        Me.TextColourSetButton.Text = "Set Colour"
        Me.TextColourSetButton.UseVisualStyleBackColor = True
        '
        'SelectedColourLabel
        '
        Me.SelectedColourLabel.AutoSize = True
        Me.SelectedColourLabel.Location = New System.Drawing.Point(1, 158)
        Me.SelectedColourLabel.Name = "SelectedColourLabel"
        Me.SelectedColourLabel.Size = New System.Drawing.Size(77, 13)
        Me.SelectedColourLabel.TabIndex = 11
        Me.SelectedColourLabel.Text = "Selected Row:"
        '
        'SelectedColourButton
        '
        Me.SelectedColourButton.Location = New System.Drawing.Point(227, 153)
        Me.SelectedColourButton.Name = "SelectedColourButton"
        Me.SelectedColourButton.Size = New System.Drawing.Size(69, 23)
        Me.SelectedColourButton.TabIndex = 13
        Me.SelectedColourButton.Text = "Set Colour"
        Me.SelectedColourButton.UseVisualStyleBackColor = True
        '
        'SelectedColourTextBox
        '
        Me.SelectedColourTextBox.Location = New System.Drawing.Point(157, 155)
        Me.SelectedColourTextBox.Name = "SelectedColourTextBox"
        Me.SelectedColourTextBox.ReadOnly = True
        Me.SelectedColourTextBox.Size = New System.Drawing.Size(64, 20)
        Me.SelectedColourTextBox.TabIndex = 15
        Me.SelectedColourTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'DatagridFontButton
        '
        Me.DatagridFontButton.Location = New System.Drawing.Point(302, 69)
        Me.DatagridFontButton.Name = "DatagridFontButton"
        Me.DatagridFontButton.Size = New System.Drawing.Size(67, 23)
        Me.DatagridFontButton.TabIndex = 17
        Me.DatagridFontButton.Text = "Set Font"
        Me.DatagridFontButton.UseVisualStyleBackColor = True
        '
        'ResetToDefaultButton
        '
        Me.ResetToDefaultButton.Location = New System.Drawing.Point(4, 185)
        Me.ResetToDefaultButton.Name = "ResetToDefaultButton"
        Me.ResetToDefaultButton.Size = New System.Drawing.Size(107, 23)
        Me.ResetToDefaultButton.TabIndex = 21
        Me.ResetToDefaultButton.Text = "Reset to Default"
        Me.ResetToDefaultButton.UseVisualStyleBackColor = True
        '
        'HomeSquitterLabel
        '
        Me.HomeSquitterLabel.AutoSize = True
        Me.HomeSquitterLabel.Location = New System.Drawing.Point(4, 96)
        Me.HomeSquitterLabel.Name = "HomeSquitterLabel"
        Me.HomeSquitterLabel.Size = New System.Drawing.Size(102, 13)
        Me.HomeSquitterLabel.TabIndex = 22
        Me.HomeSquitterLabel.Text = "Home Squitter Row:"
        '
        'GroundStationTimeoutLabel
        '
        Me.GroundStationTimeoutLabel.AutoSize = True
        Me.GroundStationTimeoutLabel.Location = New System.Drawing.Point(1, 129)
        Me.GroundStationTimeoutLabel.Name = "GroundStationTimeoutLabel"
        Me.GroundStationTimeoutLabel.Size = New System.Drawing.Size(147, 13)
        Me.GroundStationTimeoutLabel.TabIndex = 23
        Me.GroundStationTimeoutLabel.Text = "Ground Station Timeout Row:"
        '
        'HomeSquitterColourTextBox
        '
        Me.HomeSquitterColourTextBox.Location = New System.Drawing.Point(157, 97)
        Me.HomeSquitterColourTextBox.Name = "HomeSquitterColourTextBox"
        Me.HomeSquitterColourTextBox.Size = New System.Drawing.Size(64, 20)
        Me.HomeSquitterColourTextBox.TabIndex = 24
        '
        'GroundStationTimeoutColourTextBox
        '
        Me.GroundStationTimeoutColourTextBox.Location = New System.Drawing.Point(157, 126)
        Me.GroundStationTimeoutColourTextBox.Name = "GroundStationTimeoutColourTextBox"
        Me.GroundStationTimeoutColourTextBox.Size = New System.Drawing.Size(64, 20)
        Me.GroundStationTimeoutColourTextBox.TabIndex = 25
        '
        'HomeSquitterButton
        '
        Me.HomeSquitterButton.Location = New System.Drawing.Point(227, 95)
        Me.HomeSquitterButton.Name = "HomeSquitterButton"
        Me.HomeSquitterButton.Size = New System.Drawing.Size(69, 23)
        Me.HomeSquitterButton.TabIndex = 26
        Me.HomeSquitterButton.Text = "Set Colour"
        Me.HomeSquitterButton.UseVisualStyleBackColor = True
        '
        'GroundStationTimeoutButton
        '
        Me.GroundStationTimeoutButton.Location = New System.Drawing.Point(227, 124)
        Me.GroundStationTimeoutButton.Name = "GroundStationTimeoutButton"
        Me.GroundStationTimeoutButton.Size = New System.Drawing.Size(67, 23)
        Me.GroundStationTimeoutButton.TabIndex = 27
        Me.GroundStationTimeoutButton.Text = "Set Colour"
        Me.GroundStationTimeoutButton.UseVisualStyleBackColor = True
        '
        'OptionsColoursFontsForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(379, 258)
        Me.Controls.Add(Me.GroundStationTimeoutButton)
        Me.Controls.Add(Me.HomeSquitterButton)
        Me.Controls.Add(Me.GroundStationTimeoutColourTextBox)
        Me.Controls.Add(Me.HomeSquitterColourTextBox)
        Me.Controls.Add(Me.GroundStationTimeoutLabel)
        Me.Controls.Add(Me.HomeSquitterLabel)
        Me.Controls.Add(Me.ResetToDefaultButton)
        Me.Controls.Add(Me.DatagridFontButton)
        Me.Controls.Add(Me.SelectedColourTextBox)
        Me.Controls.Add(Me.SelectedColourButton)
        Me.Controls.Add(Me.SelectedColourLabel)
        Me.Controls.Add(Me.TextColourSetButton)
        Me.Controls.Add(Me.BackgroundColourSetButton)
        Me.Controls.Add(Me.TextColourTextBox)
        Me.Controls.Add(Me.BackgroundColourTextBox)
        Me.Controls.Add(Me.LineColourTextBox)
        Me.Controls.Add(Me.LineColourSetButton)
        Me.Controls.Add(Me.TextColourLabel)
        Me.Controls.Add(Me.BackgroundColourLabel)
        Me.Controls.Add(Me.LineColourLabel)
        Me.Controls.Add(Me.ColoursCancelButton)
        Me.Controls.Add(Me.ColoursSaveButton)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "OptionsColoursFontsForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Colours and Fonts"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ColoursSaveButton As System.Windows.Forms.Button
    Friend WithEvents ColoursCancelButton As System.Windows.Forms.Button
    Friend WithEvents LineColourLabel As System.Windows.Forms.Label
    Friend WithEvents BackgroundColourLabel As System.Windows.Forms.Label
    Friend WithEvents TextColourLabel As System.Windows.Forms.Label
    Friend WithEvents LineColourSetButton As System.Windows.Forms.Button
    Friend WithEvents LineColourTextBox As System.Windows.Forms.TextBox
    Friend WithEvents BackgroundColourTextBox As System.Windows.Forms.TextBox
    Friend WithEvents TextColourTextBox As System.Windows.Forms.TextBox
    Friend WithEvents BackgroundColourSetButton As System.Windows.Forms.Button
    Friend WithEvents TextColourSetButton As System.Windows.Forms.Button
    Friend WithEvents SelectedColourLabel As System.Windows.Forms.Label
    Friend WithEvents SelectedColourButton As System.Windows.Forms.Button
    Friend WithEvents SelectedColourTextBox As System.Windows.Forms.TextBox
    Friend WithEvents DatagridFontButton As System.Windows.Forms.Button
    Friend WithEvents ResetToDefaultButton As System.Windows.Forms.Button
    Friend WithEvents HomeSquitterLabel As System.Windows.Forms.Label
    Friend WithEvents GroundStationTimeoutLabel As System.Windows.Forms.Label
    Friend WithEvents HomeSquitterColourTextBox As System.Windows.Forms.TextBox
    Friend WithEvents GroundStationTimeoutColourTextBox As System.Windows.Forms.TextBox
    Friend WithEvents HomeSquitterButton As System.Windows.Forms.Button
    Friend WithEvents GroundStationTimeoutButton As System.Windows.Forms.Button
End Class
