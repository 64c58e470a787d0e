<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormSelectDb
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
    Me.Cancel_Button = New System.Windows.Forms.Button()
    Me.GroupBox1 = New System.Windows.Forms.GroupBox()
    Me.OK_Button = New System.Windows.Forms.Button()
    Me.ComboBoxDbNumber = New System.Windows.Forms.ComboBox()
    Me.GroupBox1.SuspendLayout()
    Me.SuspendLayout()
    '
    'Cancel_Button
    '
    Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
    Me.Cancel_Button.Location = New System.Drawing.Point(5, 127)
    Me.Cancel_Button.Name = "Cancel_Button"
    Me.Cancel_Button.Size = New System.Drawing.Size(282, 33)
    Me.Cancel_Button.TabIndex = 1
    Me.Cancel_Button.Text = "Cancel"
    '
    'GroupBox1
    '
    Me.GroupBox1.Controls.Add(Me.ComboBoxDbNumber)
    Me.GroupBox1.Location = New System.Drawing.Point(5, 12)
    Me.GroupBox1.Name = "GroupBox1"
    Me.GroupBox1.Size = New System.Drawing.Size(282, 70)
    Me.GroupBox1.TabIndex = 4
    Me.GroupBox1.TabStop = False
    Me.GroupBox1.Text = "select database number"
    '
    'OK_Button
    '
    Me.OK_Button.Location = New System.Drawing.Point(5, 88)
    Me.OK_Button.Name = "OK_Button"
    Me.OK_Button.Size = New System.Drawing.Size(282, 33)
    Me.OK_Button.TabIndex = 0
    Me.OK_Button.Text = "OK"
    '
    'ComboBoxDbNumber
    '
    Me.ComboBoxDbNumber.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.ComboBoxDbNumber.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.ComboBoxDbNumber.FormattingEnabled = True
    Me.ComboBoxDbNumber.Location = New System.Drawing.Point(98, 21)
    Me.ComboBoxDbNumber.Name = "ComboBoxDbNumber"
    Me.ComboBoxDbNumber.Size = New System.Drawing.Size(87, 28)
    Me.ComboBoxDbNumber.TabIndex = 3
    '
    'FormSelectDb
    '
    Me.AcceptButton = Me.OK_Button
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.CancelButton = Me.Cancel_Button
    Me.ClientSize = New System.Drawing.Size(293, 170)
    Me.Controls.Add(Me.Cancel_Button)
    Me.Controls.Add(Me.OK_Button)
    Me.Controls.Add(Me.GroupBox1)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "FormSelectDb"
    Me.ShowInTaskbar = False
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
    Me.Text = "Select database"
    Me.GroupBox1.ResumeLayout(False)
    Me.ResumeLayout(False)

  End Sub
  Friend WithEvents Cancel_Button As System.Windows.Forms.Button
  Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
  Friend WithEvents OK_Button As System.Windows.Forms.Button
  Friend WithEvents ComboBoxDbNumber As System.Windows.Forms.ComboBox
End Class
