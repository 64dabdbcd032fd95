<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class StatisticsForm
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
        Me.components = New System.ComponentModel.Container()
        Me.DisplayStatisticsTimer = New System.Windows.Forms.Timer(Me.components)
        Me.HeaderLabel = New System.Windows.Forms.Label()
        Me.dumphfdlMessageLabel = New System.Windows.Forms.Label()
        Me.PCHFDLMessageLabel = New System.Windows.Forms.Label()
        Me.LocalTimeLabel = New System.Windows.Forms.Label()
        Me.MultiPSKMessageLabel = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'DisplayStatisticsTimer
        '
        '
        'HeaderLabel
        '
        Me.HeaderLabel.AutoSize = True
        Me.HeaderLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HeaderLabel.Location = New System.Drawing.Point(66, 9)
        Me.HeaderLabel.Name = "HeaderLabel"
        Me.HeaderLabel.Size = New System.Drawing.Size(238, 16)
        Me.HeaderLabel.TabIndex = 1
        Me.HeaderLabel.Text = "HFDL Squitter Message Statistics"
        '
        'dumphfdlMessageLabel
        '
        Me.dumphfdlMessageLabel.AutoSize = True
        Me.dumphfdlMessageLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dumphfdlMessageLabel.Location = New System.Drawing.Point(52, 53)
        Me.dumphfdlMessageLabel.Name = "dumphfdlMessageLabel"
        Me.dumphfdlMessageLabel.Size = New System.Drawing.Size(100, 13)
        Me.dumphfdlMessageLabel.TabIndex = 2
        Me.dumphfdlMessageLabel.Text = "dumphfdl messages"
        '
        'PCHFDLMessageLabel
        '
        Me.PCHFDLMessageLabel.AutoSize = True
        Me.PCHFDLMessageLabel.Location = New System.Drawing.Point(52, 75)
        Me.PCHFDLMessageLabel.Name = "PCHFDLMessageLabel"
        Me.PCHFDLMessageLabel.Size = New System.Drawing.Size(102, 13)
        Me.PCHFDLMessageLabel.TabIndex = 5
        Me.PCHFDLMessageLabel.Text = "PC-HFDL messages"
        '
        'LocalTimeLabel
        '
        Me.LocalTimeLabel.AutoSize = True
        Me.LocalTimeLabel.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LocalTimeLabel.Location = New System.Drawing.Point(52, 120)
        Me.LocalTimeLabel.Name = "LocalTimeLabel"
        Me.LocalTimeLabel.Size = New System.Drawing.Size(42, 14)
        Me.LocalTimeLabel.TabIndex = 6
        Me.LocalTimeLabel.Text = "Times"
        '
        'MultiPSKMessageLabel
        '
        Me.MultiPSKMessageLabel.AutoSize = True
        Me.MultiPSKMessageLabel.Location = New System.Drawing.Point(52, 98)
        Me.MultiPSKMessageLabel.Name = "MultiPSKMessageLabel"
        Me.MultiPSKMessageLabel.Size = New System.Drawing.Size(100, 13)
        Me.MultiPSKMessageLabel.TabIndex = 7
        Me.MultiPSKMessageLabel.Text = "MultiPSK messages"
        '
        'StatisticsForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(348, 246)
        Me.Controls.Add(Me.MultiPSKMessageLabel)
        Me.Controls.Add(Me.LocalTimeLabel)
        Me.Controls.Add(Me.PCHFDLMessageLabel)
        Me.Controls.Add(Me.dumphfdlMessageLabel)
        Me.Controls.Add(Me.HeaderLabel)
        Me.MaximizeBox = False
        Me.Name = "StatisticsForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Statistics"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents DisplayStatisticsTimer As Timer
    Friend WithEvents HeaderLabel As Label
    Friend WithEvents dumphfdlMessageLabel As Label
    Friend WithEvents PCHFDLMessageLabel As Label
    Friend WithEvents LocalTimeLabel As Label
    Friend WithEvents MultiPSKMessageLabel As Label
End Class
