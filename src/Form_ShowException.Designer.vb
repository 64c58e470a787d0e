<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_ShowException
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
    Me.TextBoxDetails = New System.Windows.Forms.TextBox()
    Me.GroupBoxDetails = New System.Windows.Forms.GroupBox()
    Me.ButtonMessage = New System.Windows.Forms.Button()
    Me.GroupBoxDetails.SuspendLayout()
    Me.SuspendLayout()
    '
    'TextBoxDetails
    '
    Me.TextBoxDetails.BackColor = System.Drawing.SystemColors.Window
    Me.TextBoxDetails.Dock = System.Windows.Forms.DockStyle.Fill
    Me.TextBoxDetails.Location = New System.Drawing.Point(3, 16)
    Me.TextBoxDetails.Multiline = True
    Me.TextBoxDetails.Name = "TextBoxDetails"
    Me.TextBoxDetails.ReadOnly = True
    Me.TextBoxDetails.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
    Me.TextBoxDetails.Size = New System.Drawing.Size(434, 198)
    Me.TextBoxDetails.TabIndex = 1
    '
    'GroupBoxDetails
    '
    Me.GroupBoxDetails.Controls.Add(Me.TextBoxDetails)
    Me.GroupBoxDetails.Dock = System.Windows.Forms.DockStyle.Bottom
    Me.GroupBoxDetails.Location = New System.Drawing.Point(0, 90)
    Me.GroupBoxDetails.Name = "GroupBoxDetails"
    Me.GroupBoxDetails.Size = New System.Drawing.Size(440, 217)
    Me.GroupBoxDetails.TabIndex = 3
    Me.GroupBoxDetails.TabStop = False
    Me.GroupBoxDetails.Text = "Details"
    '
    'ButtonMessage
    '
    Me.ButtonMessage.Dock = System.Windows.Forms.DockStyle.Top
    Me.ButtonMessage.FlatAppearance.BorderColor = System.Drawing.Color.Red
    Me.ButtonMessage.FlatAppearance.BorderSize = 3
    Me.ButtonMessage.FlatAppearance.MouseDownBackColor = System.Drawing.SystemColors.Window
    Me.ButtonMessage.FlatAppearance.MouseOverBackColor = System.Drawing.SystemColors.Window
    Me.ButtonMessage.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    Me.ButtonMessage.Location = New System.Drawing.Point(0, 0)
    Me.ButtonMessage.Name = "ButtonMessage"
    Me.ButtonMessage.Size = New System.Drawing.Size(440, 84)
    Me.ButtonMessage.TabIndex = 1
    Me.ButtonMessage.Text = "message"
    Me.ButtonMessage.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
    Me.ButtonMessage.UseVisualStyleBackColor = True
    '
    'Form_ShowException
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.BackColor = System.Drawing.SystemColors.Window
    Me.ClientSize = New System.Drawing.Size(440, 307)
    Me.Controls.Add(Me.ButtonMessage)
    Me.Controls.Add(Me.GroupBoxDetails)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
    Me.KeyPreview = True
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "ShowException"
    Me.ShowInTaskbar = False
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
    Me.Text = "Exception!"
    Me.GroupBoxDetails.ResumeLayout(False)
    Me.GroupBoxDetails.PerformLayout()
    Me.ResumeLayout(False)

  End Sub
  Friend WithEvents TextBoxDetails As System.Windows.Forms.TextBox
  Friend WithEvents GroupBoxDetails As System.Windows.Forms.GroupBox
  Friend WithEvents ButtonMessage As System.Windows.Forms.Button

End Class
