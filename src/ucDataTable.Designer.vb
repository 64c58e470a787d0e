<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucDataTable
	Inherits System.Windows.Forms.UserControl

	'UserControl überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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

	'Wird vom Windows Form-Designer benötigt.
	Private components As System.ComponentModel.IContainer

	'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
	'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
	'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
		Me.DataGridView1 = New System.Windows.Forms.DataGridView
		Me.LabelStatus = New System.Windows.Forms.Label
		CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'DataGridView1
		'
		Me.DataGridView1.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
		Me.DataGridView1.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
		Me.DataGridView1.Dock = System.Windows.Forms.DockStyle.Fill
		Me.DataGridView1.Location = New System.Drawing.Point(0, 0)
		Me.DataGridView1.Name = "DataGridView1"
		Me.DataGridView1.Size = New System.Drawing.Size(150, 150)
		Me.DataGridView1.TabIndex = 0
		'
		'LabelStatus
		'
		Me.LabelStatus.BackColor = System.Drawing.SystemColors.Window
		Me.LabelStatus.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.LabelStatus.Dock = System.Windows.Forms.DockStyle.Bottom
		Me.LabelStatus.Location = New System.Drawing.Point(0, 131)
		Me.LabelStatus.Name = "LabelStatus"
		Me.LabelStatus.Size = New System.Drawing.Size(150, 19)
		Me.LabelStatus.TabIndex = 1
		Me.LabelStatus.Text = "Status"
		Me.LabelStatus.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'ucDataTable
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Window
		Me.Controls.Add(Me.LabelStatus)
		Me.Controls.Add(Me.DataGridView1)
		Me.Name = "ucDataTable"
		CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)

	End Sub
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents LabelStatus As System.Windows.Forms.Label

End Class
