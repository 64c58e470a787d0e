<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormOptions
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
    Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
    Me.OK_Button = New System.Windows.Forms.Button()
    Me.Cancel_Button = New System.Windows.Forms.Button()
    Me.GroupBoxOptions = New System.Windows.Forms.GroupBox()
    Me.GroupBoxPatternComport = New System.Windows.Forms.GroupBox()
    Me.TextBoxPatternComport = New System.Windows.Forms.TextBox()
    Me.LabelPatternComport = New System.Windows.Forms.Label()
    Me.ButtonDefaultPatternComport = New System.Windows.Forms.Button()
    Me.TableLayoutPanel1.SuspendLayout()
    Me.GroupBoxOptions.SuspendLayout()
    Me.GroupBoxPatternComport.SuspendLayout()
    Me.SuspendLayout()
    '
    'TableLayoutPanel1
    '
    Me.TableLayoutPanel1.ColumnCount = 2
    Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
    Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
    Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
    Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 1, 0)
    Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Bottom
    Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 275)
    Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
    Me.TableLayoutPanel1.RowCount = 1
    Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
    Me.TableLayoutPanel1.Size = New System.Drawing.Size(435, 40)
    Me.TableLayoutPanel1.TabIndex = 0
    '
    'OK_Button
    '
    Me.OK_Button.Dock = System.Windows.Forms.DockStyle.Fill
    Me.OK_Button.Location = New System.Drawing.Point(3, 3)
    Me.OK_Button.Name = "OK_Button"
    Me.OK_Button.Size = New System.Drawing.Size(211, 34)
    Me.OK_Button.TabIndex = 0
    Me.OK_Button.Text = "OK"
    '
    'Cancel_Button
    '
    Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
    Me.Cancel_Button.Dock = System.Windows.Forms.DockStyle.Fill
    Me.Cancel_Button.Location = New System.Drawing.Point(220, 3)
    Me.Cancel_Button.Name = "Cancel_Button"
    Me.Cancel_Button.Size = New System.Drawing.Size(212, 34)
    Me.Cancel_Button.TabIndex = 1
    Me.Cancel_Button.Text = "Abbrechen"
    '
    'GroupBoxOptions
    '
    Me.GroupBoxOptions.Controls.Add(Me.GroupBoxPatternComport)
    Me.GroupBoxOptions.Dock = System.Windows.Forms.DockStyle.Fill
    Me.GroupBoxOptions.Location = New System.Drawing.Point(0, 0)
    Me.GroupBoxOptions.Name = "GroupBoxOptions"
    Me.GroupBoxOptions.Size = New System.Drawing.Size(435, 275)
    Me.GroupBoxOptions.TabIndex = 1
    Me.GroupBoxOptions.TabStop = False
    '
    'GroupBoxPatternComport
    '
    Me.GroupBoxPatternComport.Controls.Add(Me.ButtonDefaultPatternComport)
    Me.GroupBoxPatternComport.Controls.Add(Me.LabelPatternComport)
    Me.GroupBoxPatternComport.Controls.Add(Me.TextBoxPatternComport)
    Me.GroupBoxPatternComport.Dock = System.Windows.Forms.DockStyle.Top
    Me.GroupBoxPatternComport.Location = New System.Drawing.Point(3, 16)
    Me.GroupBoxPatternComport.Name = "GroupBoxPatternComport"
    Me.GroupBoxPatternComport.Size = New System.Drawing.Size(429, 98)
    Me.GroupBoxPatternComport.TabIndex = 0
    Me.GroupBoxPatternComport.TabStop = False
    Me.GroupBoxPatternComport.Text = "Search pattern comport"
    '
    'TextBoxPatternComport
    '
    Me.TextBoxPatternComport.Location = New System.Drawing.Point(9, 20)
    Me.TextBoxPatternComport.Name = "TextBoxPatternComport"
    Me.TextBoxPatternComport.Size = New System.Drawing.Size(411, 20)
    Me.TextBoxPatternComport.TabIndex = 0
    '
    'LabelPatternComport
    '
    Me.LabelPatternComport.Location = New System.Drawing.Point(11, 47)
    Me.LabelPatternComport.Name = "LabelPatternComport"
    Me.LabelPatternComport.Size = New System.Drawing.Size(408, 20)
    Me.LabelPatternComport.TabIndex = 1
    Me.LabelPatternComport.Text = "This pattern is used to search for connected readers "
    '
    'ButtonDefaultPatternComport
    '
    Me.ButtonDefaultPatternComport.Location = New System.Drawing.Point(9, 70)
    Me.ButtonDefaultPatternComport.Name = "ButtonDefaultPatternComport"
    Me.ButtonDefaultPatternComport.Size = New System.Drawing.Size(410, 20)
    Me.ButtonDefaultPatternComport.TabIndex = 2
    Me.ButtonDefaultPatternComport.Text = "Set default"
    Me.ButtonDefaultPatternComport.UseVisualStyleBackColor = True
    '
    'FormOptions
    '
    Me.AcceptButton = Me.OK_Button
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.CancelButton = Me.Cancel_Button
    Me.ClientSize = New System.Drawing.Size(435, 315)
    Me.Controls.Add(Me.GroupBoxOptions)
    Me.Controls.Add(Me.TableLayoutPanel1)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "FormOptions"
    Me.ShowInTaskbar = False
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
    Me.Text = "FormOptions"
    Me.TableLayoutPanel1.ResumeLayout(False)
    Me.GroupBoxOptions.ResumeLayout(False)
    Me.GroupBoxPatternComport.ResumeLayout(False)
    Me.GroupBoxPatternComport.PerformLayout()
    Me.ResumeLayout(False)

  End Sub
  Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
  Friend WithEvents OK_Button As System.Windows.Forms.Button
  Friend WithEvents Cancel_Button As System.Windows.Forms.Button
  Friend WithEvents GroupBoxOptions As System.Windows.Forms.GroupBox
  Friend WithEvents GroupBoxPatternComport As System.Windows.Forms.GroupBox
  Friend WithEvents LabelPatternComport As System.Windows.Forms.Label
  Friend WithEvents TextBoxPatternComport As System.Windows.Forms.TextBox
  Friend WithEvents ButtonDefaultPatternComport As System.Windows.Forms.Button
End Class
