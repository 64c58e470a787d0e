<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip
        Me.MenuItemFile = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuItemImportDatabaseFromCSV = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuItemExportDatabaseAsCSV = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.MenuItemExit = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuReader = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuItemDownloadDatabaseFromReader = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuItemUploadDatabaseToReader = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuItemListDatabases = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuItemEraseDatabase = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.MenuItemEject = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuItemSwitchReaderToDiskMode = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuEdit = New System.Windows.Forms.ToolStripMenuItem
        Me.menuItemCopyToClipboardCSV = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuOptions = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuItemMultiDbMode = New System.Windows.Forms.ToolStripMenuItem
        Me.RichTextBox1 = New System.Windows.Forms.RichTextBox
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.UcDataTable1 = New ABridge.ucDataTable
        Me.MenuStrip1.SuspendLayout()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuItemFile, Me.MenuReader, Me.MenuEdit, Me.MenuOptions})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(805, 24)
        Me.MenuStrip1.TabIndex = 4
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'MenuItemFile
        '
        Me.MenuItemFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuItemImportDatabaseFromCSV, Me.MenuItemExportDatabaseAsCSV, Me.ToolStripSeparator2, Me.MenuItemExit})
        Me.MenuItemFile.Name = "MenuItemFile"
        Me.MenuItemFile.Size = New System.Drawing.Size(37, 20)
        Me.MenuItemFile.Text = "File"
        '
        'MenuItemImportDatabaseFromCSV
        '
        Me.MenuItemImportDatabaseFromCSV.Name = "MenuItemImportDatabaseFromCSV"
        Me.MenuItemImportDatabaseFromCSV.Size = New System.Drawing.Size(214, 22)
        Me.MenuItemImportDatabaseFromCSV.Text = "&Import Database from CSV"
        '
        'MenuItemExportDatabaseAsCSV
        '
        Me.MenuItemExportDatabaseAsCSV.Name = "MenuItemExportDatabaseAsCSV"
        Me.MenuItemExportDatabaseAsCSV.Size = New System.Drawing.Size(214, 22)
        Me.MenuItemExportDatabaseAsCSV.Text = "&Export Database as CSV"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(211, 6)
        '
        'MenuItemExit
        '
        Me.MenuItemExit.Name = "MenuItemExit"
        Me.MenuItemExit.Size = New System.Drawing.Size(214, 22)
        Me.MenuItemExit.Text = "E&xit"
        '
        'MenuReader
        '
        Me.MenuReader.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuItemDownloadDatabaseFromReader, Me.MenuItemUploadDatabaseToReader, Me.MenuItemListDatabases, Me.MenuItemEraseDatabase, Me.ToolStripSeparator3, Me.MenuItemEject, Me.MenuItemSwitchReaderToDiskMode})
        Me.MenuReader.Name = "MenuReader"
        Me.MenuReader.Size = New System.Drawing.Size(55, 20)
        Me.MenuReader.Text = "Reader"
        '
        'MenuItemDownloadDatabaseFromReader
        '
        Me.MenuItemDownloadDatabaseFromReader.Name = "MenuItemDownloadDatabaseFromReader"
        Me.MenuItemDownloadDatabaseFromReader.Size = New System.Drawing.Size(247, 22)
        Me.MenuItemDownloadDatabaseFromReader.Text = "&Download Database from Reader"
        '
        'MenuItemUploadDatabaseToReader
        '
        Me.MenuItemUploadDatabaseToReader.Name = "MenuItemUploadDatabaseToReader"
        Me.MenuItemUploadDatabaseToReader.Size = New System.Drawing.Size(247, 22)
        Me.MenuItemUploadDatabaseToReader.Text = "&Upload Database to Reader"
        '
        'MenuItemListDatabases
        '
        Me.MenuItemListDatabases.Name = "MenuItemListDatabases"
        Me.MenuItemListDatabases.Size = New System.Drawing.Size(247, 22)
        Me.MenuItemListDatabases.Text = "&List Databases on Reader"
        '
        'MenuItemEraseDatabase
        '
        Me.MenuItemEraseDatabase.Name = "MenuItemEraseDatabase"
        Me.MenuItemEraseDatabase.Size = New System.Drawing.Size(247, 22)
        Me.MenuItemEraseDatabase.Text = "&Erase Database on Reader ..."
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(244, 6)
        '
        'MenuItemEject
        '
        Me.MenuItemEject.Name = "MenuItemEject"
        Me.MenuItemEject.Size = New System.Drawing.Size(247, 22)
        Me.MenuItemEject.Text = "Eject &Reader Drive"
        '
        'MenuItemSwitchReaderToDiskMode
        '
        Me.MenuItemSwitchReaderToDiskMode.Name = "MenuItemSwitchReaderToDiskMode"
        Me.MenuItemSwitchReaderToDiskMode.Size = New System.Drawing.Size(247, 22)
        Me.MenuItemSwitchReaderToDiskMode.Text = "&Switch Reader to Disk Mode"
        '
        'MenuEdit
        '
        Me.MenuEdit.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menuItemCopyToClipboardCSV})
        Me.MenuEdit.Name = "MenuEdit"
        Me.MenuEdit.Size = New System.Drawing.Size(39, 20)
        Me.MenuEdit.Text = "Edit"
        '
        'menuItemCopyToClipboardCSV
        '
        Me.menuItemCopyToClipboardCSV.Name = "menuItemCopyToClipboardCSV"
        Me.menuItemCopyToClipboardCSV.Size = New System.Drawing.Size(195, 22)
        Me.menuItemCopyToClipboardCSV.Text = "Copy CSV to Clipboard"
        '
        'MenuOptions
        '
        Me.MenuOptions.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuItemMultiDbMode})
        Me.MenuOptions.Name = "MenuOptions"
        Me.MenuOptions.Size = New System.Drawing.Size(61, 20)
        Me.MenuOptions.Text = "Options"
        '
        'MenuItemMultiDbMode
        '
        Me.MenuItemMultiDbMode.Name = "MenuItemMultiDbMode"
        Me.MenuItemMultiDbMode.Size = New System.Drawing.Size(154, 22)
        Me.MenuItemMultiDbMode.Text = "Multi DB mode"
        '
        'RichTextBox1
        '
        Me.RichTextBox1.BackColor = System.Drawing.SystemColors.Window
        Me.RichTextBox1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.RichTextBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RichTextBox1.Location = New System.Drawing.Point(0, 0)
        Me.RichTextBox1.Name = "RichTextBox1"
        Me.RichTextBox1.ReadOnly = True
        Me.RichTextBox1.Size = New System.Drawing.Size(801, 146)
        Me.RichTextBox1.TabIndex = 5
        Me.RichTextBox1.Text = ""
        '
        'SplitContainer1
        '
        Me.SplitContainer1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 24)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.UcDataTable1)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.RichTextBox1)
        Me.SplitContainer1.Size = New System.Drawing.Size(805, 340)
        Me.SplitContainer1.SplitterDistance = 188
        Me.SplitContainer1.SplitterWidth = 2
        Me.SplitContainer1.TabIndex = 6
        '
        'UcDataTable1
        '
        Me.UcDataTable1.BackColor = System.Drawing.SystemColors.Window
        Me.UcDataTable1.DataBase = Nothing
        Me.UcDataTable1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UcDataTable1.Location = New System.Drawing.Point(0, 0)
        Me.UcDataTable1.Name = "UcDataTable1"
        Me.UcDataTable1.Size = New System.Drawing.Size(801, 184)
        Me.UcDataTable1.TabIndex = 1
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(805, 364)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.KeyPreview = True
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "Form1"
        Me.Text = "Priretra Bridge"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents UcDataTable1 As ABridge.ucDataTable
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents MenuItemFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItemImportDatabaseFromCSV As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RichTextBox1 As System.Windows.Forms.RichTextBox
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents MenuItemExportDatabaseAsCSV As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuEdit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menuItemCopyToClipboardCSV As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuReader As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItemExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItemEject As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuOptions As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItemMultiDbMode As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItemListDatabases As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItemEraseDatabase As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItemDownloadDatabaseFromReader As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItemUploadDatabaseToReader As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuItemSwitchReaderToDiskMode As System.Windows.Forms.ToolStripMenuItem

End Class
