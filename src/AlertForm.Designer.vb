<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class AlertForm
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
        Me.AlertLabel = New System.Windows.Forms.Label()
        Me.AlertRichTextBox = New System.Windows.Forms.RichTextBox()
        Me.SuspendLayout()
        '
        'AlertLabel
        '
        Me.AlertLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AlertLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AlertLabel.Location = New System.Drawing.Point(12, 9)
        Me.AlertLabel.Name = "AlertLabel"
        Me.AlertLabel.Size = New System.Drawing.Size(560, 20)
        Me.AlertLabel.TabIndex = 0
        Me.AlertLabel.Text = "Alert"
        '
        'AlertRichTextBox
        '
        Me.AlertRichTextBox.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AlertRichTextBox.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AlertRichTextBox.Location = New System.Drawing.Point(12, 36)
        Me.AlertRichTextBox.Name = "AlertRichTextBox"
        Me.AlertRichTextBox.ReadOnly = True
        Me.AlertRichTextBox.Size = New System.Drawing.Size(560, 313)
        Me.AlertRichTextBox.TabIndex = 1
        Me.AlertRichTextBox.Text = ""
        '
        'AlertForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(584, 361)
        Me.Controls.Add(Me.AlertRichTextBox)
        Me.Controls.Add(Me.AlertLabel)
        Me.Name = "AlertForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "System Table Alert"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents AlertLabel As Label
    Friend WithEvents AlertRichTextBox As RichTextBox
End Class
