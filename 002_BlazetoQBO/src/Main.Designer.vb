Partial Class Main
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Main))
        Me.AppMenuStrip = New System.Windows.Forms.MenuStrip()
        Me.menuFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuFileSettingsTree = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuFileTestQuickBooksConnection = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuFileTestBlazeConnection = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeleteTransactionsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuFileExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.ViewLogFilesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.panSelection = New System.Windows.Forms.Panel()
        Me.cbCutoffDate = New System.Windows.Forms.CheckBox()
        Me.lblCutoffDate = New System.Windows.Forms.Label()
        Me.dtpCutoffDate = New System.Windows.Forms.DateTimePicker()
        Me.cbSingleDate = New System.Windows.Forms.CheckBox()
        Me.lblTransID = New System.Windows.Forms.Label()
        Me.lblTransBatch = New System.Windows.Forms.Label()
        Me.lbltrxID = New System.Windows.Forms.Label()
        Me.lbltrxBatch = New System.Windows.Forms.Label()
        Me.lblExcelStatus = New System.Windows.Forms.Label()
        Me.dtBills = New System.Windows.Forms.DateTimePicker()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.dtReceipts = New System.Windows.Forms.DateTimePicker()
        Me.lblBillsProcessed = New System.Windows.Forms.Label()
        Me.lblReceiptsProcessed = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.btnProcessBills = New System.Windows.Forms.Button()
        Me.lblQBFileStatus = New System.Windows.Forms.Label()
        Me.btnProcessReceipts = New System.Windows.Forms.Button()
        Me.cmbSelectLocation = New System.Windows.Forms.ComboBox()
        Me.btnExit = New System.Windows.Forms.Button()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.pbTrxBatch = New System.Windows.Forms.ProgressBar()
        Me.pbTrxID = New System.Windows.Forms.ProgressBar()
        Me.AppMenuStrip.SuspendLayout
        Me.panSelection.SuspendLayout
        Me.SuspendLayout
        '
        'AppMenuStrip
        '
        Me.AppMenuStrip.BackColor = System.Drawing.SystemColors.Window
        Me.AppMenuStrip.Font = New System.Drawing.Font("Segoe UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.AppMenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menuFile, Me.HelpToolStripMenuItem})
        Me.AppMenuStrip.Location = New System.Drawing.Point(0, 0)
        Me.AppMenuStrip.Name = "AppMenuStrip"
        Me.AppMenuStrip.Padding = New System.Windows.Forms.Padding(7, 2, 0, 2)
        Me.AppMenuStrip.Size = New System.Drawing.Size(634, 24)
        Me.AppMenuStrip.TabIndex = 86
        Me.AppMenuStrip.Text = "MenuStrip1"
        '
        'menuFile
        '
        Me.menuFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menuFileSettingsTree, Me.menuFileTestQuickBooksConnection, Me.menuFileTestBlazeConnection, Me.DeleteTransactionsToolStripMenuItem, Me.menuFileExit})
        Me.menuFile.Font = New System.Drawing.Font("Segoe UI", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.menuFile.Name = "menuFile"
        Me.menuFile.Size = New System.Drawing.Size(37, 20)
        Me.menuFile.Text = "&File"
        '
        'menuFileSettingsTree
        '
        Me.menuFileSettingsTree.Name = "menuFileSettingsTree"
        Me.menuFileSettingsTree.Size = New System.Drawing.Size(279, 22)
        Me.menuFileSettingsTree.Text = "&Settings"
        '
        'menuFileTestQuickBooksConnection
        '
        Me.menuFileTestQuickBooksConnection.Name = "menuFileTestQuickBooksConnection"
        Me.menuFileTestQuickBooksConnection.Size = New System.Drawing.Size(279, 22)
        Me.menuFileTestQuickBooksConnection.Text = "Test Open &QuickBooks File Connection"
        Me.menuFileTestQuickBooksConnection.Visible = false
        '
        'menuFileTestBlazeConnection
        '
        Me.menuFileTestBlazeConnection.Name = "menuFileTestBlazeConnection"
        Me.menuFileTestBlazeConnection.Size = New System.Drawing.Size(279, 22)
        Me.menuFileTestBlazeConnection.Text = "Test T&reez Database Connection"
        Me.menuFileTestBlazeConnection.Visible = false
        '
        'DeleteTransactionsToolStripMenuItem
        '
        Me.DeleteTransactionsToolStripMenuItem.Name = "DeleteTransactionsToolStripMenuItem"
        Me.DeleteTransactionsToolStripMenuItem.Size = New System.Drawing.Size(279, 22)
        Me.DeleteTransactionsToolStripMenuItem.Text = "&Delete Transactions"
        '
        'menuFileExit
        '
        Me.menuFileExit.Name = "menuFileExit"
        Me.menuFileExit.Size = New System.Drawing.Size(279, 22)
        Me.menuFileExit.Text = "E&xit"
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolStripSeparator5, Me.ViewLogFilesToolStripMenuItem, Me.AboutToolStripMenuItem})
        Me.HelpToolStripMenuItem.Font = New System.Drawing.Font("Segoe UI", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(44, 20)
        Me.HelpToolStripMenuItem.Text = "&Help"
        '
        'toolStripSeparator5
        '
        Me.toolStripSeparator5.Name = "toolStripSeparator5"
        Me.toolStripSeparator5.Size = New System.Drawing.Size(145, 6)
        '
        'ViewLogFilesToolStripMenuItem
        '
        Me.ViewLogFilesToolStripMenuItem.Name = "ViewLogFilesToolStripMenuItem"
        Me.ViewLogFilesToolStripMenuItem.Size = New System.Drawing.Size(148, 22)
        Me.ViewLogFilesToolStripMenuItem.Text = "View Log Files"
        '
        'AboutToolStripMenuItem
        '
        Me.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
        Me.AboutToolStripMenuItem.Size = New System.Drawing.Size(148, 22)
        Me.AboutToolStripMenuItem.Text = "&About..."
        '
        'panSelection
        '
        Me.panSelection.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom)  _
            Or System.Windows.Forms.AnchorStyles.Left)  _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.panSelection.Controls.Add(Me.pbTrxID)
        Me.panSelection.Controls.Add(Me.pbTrxBatch)
        Me.panSelection.Controls.Add(Me.cbCutoffDate)
        Me.panSelection.Controls.Add(Me.lblCutoffDate)
        Me.panSelection.Controls.Add(Me.dtpCutoffDate)
        Me.panSelection.Controls.Add(Me.cbSingleDate)
        Me.panSelection.Controls.Add(Me.lblTransID)
        Me.panSelection.Controls.Add(Me.lblTransBatch)
        Me.panSelection.Controls.Add(Me.lbltrxID)
        Me.panSelection.Controls.Add(Me.lbltrxBatch)
        Me.panSelection.Controls.Add(Me.lblExcelStatus)
        Me.panSelection.Controls.Add(Me.dtBills)
        Me.panSelection.Controls.Add(Me.Label2)
        Me.panSelection.Controls.Add(Me.dtReceipts)
        Me.panSelection.Controls.Add(Me.lblBillsProcessed)
        Me.panSelection.Controls.Add(Me.lblReceiptsProcessed)
        Me.panSelection.Controls.Add(Me.Label5)
        Me.panSelection.Controls.Add(Me.btnProcessBills)
        Me.panSelection.Controls.Add(Me.lblQBFileStatus)
        Me.panSelection.Controls.Add(Me.btnProcessReceipts)
        Me.panSelection.Controls.Add(Me.cmbSelectLocation)
        Me.panSelection.Controls.Add(Me.btnExit)
        Me.panSelection.Controls.Add(Me.lblStatus)
        Me.panSelection.Location = New System.Drawing.Point(4, 28)
        Me.panSelection.Name = "panSelection"
        Me.panSelection.Size = New System.Drawing.Size(604, 407)
        Me.panSelection.TabIndex = 1025
        '
        'cbCutoffDate
        '
        Me.cbCutoffDate.AutoSize = true
        Me.cbCutoffDate.Location = New System.Drawing.Point(44, 156)
        Me.cbCutoffDate.Name = "cbCutoffDate"
        Me.cbCutoffDate.Size = New System.Drawing.Size(102, 17)
        Me.cbCutoffDate.TabIndex = 1024
        Me.cbCutoffDate.Text = "Use Cutoff Date"
        Me.cbCutoffDate.UseVisualStyleBackColor = true
        '
        'lblCutoffDate
        '
        Me.lblCutoffDate.AutoSize = true
        Me.lblCutoffDate.Location = New System.Drawing.Point(241, 157)
        Me.lblCutoffDate.Name = "lblCutoffDate"
        Me.lblCutoffDate.Size = New System.Drawing.Size(61, 13)
        Me.lblCutoffDate.TabIndex = 1023
        Me.lblCutoffDate.Text = "Cutoff Date"
        Me.lblCutoffDate.Visible = false
        '
        'dtpCutoffDate
        '
        Me.dtpCutoffDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpCutoffDate.Location = New System.Drawing.Point(355, 151)
        Me.dtpCutoffDate.Name = "dtpCutoffDate"
        Me.dtpCutoffDate.Size = New System.Drawing.Size(118, 20)
        Me.dtpCutoffDate.TabIndex = 1022
        Me.dtpCutoffDate.Visible = false
        '
        'cbSingleDate
        '
        Me.cbSingleDate.AutoSize = true
        Me.cbSingleDate.Location = New System.Drawing.Point(355, 6)
        Me.cbSingleDate.Name = "cbSingleDate"
        Me.cbSingleDate.Size = New System.Drawing.Size(128, 17)
        Me.cbSingleDate.TabIndex = 1021
        Me.cbSingleDate.Text = "Process Single Date?"
        Me.cbSingleDate.UseVisualStyleBackColor = true
        '
        'lblTransID
        '
        Me.lblTransID.AutoSize = true
        Me.lblTransID.Location = New System.Drawing.Point(41, 355)
        Me.lblTransID.Name = "lblTransID"
        Me.lblTransID.Size = New System.Drawing.Size(83, 13)
        Me.lblTransID.TabIndex = 1020
        Me.lblTransID.Text = "Transaction No:"
        '
        'lblTransBatch
        '
        Me.lblTransBatch.AutoSize = true
        Me.lblTransBatch.Location = New System.Drawing.Point(41, 311)
        Me.lblTransBatch.Name = "lblTransBatch"
        Me.lblTransBatch.Size = New System.Drawing.Size(100, 13)
        Me.lblTransBatch.TabIndex = 1019
        Me.lblTransBatch.Text = "Transaction Batch: "
        '
        'lbltrxID
        '
        Me.lbltrxID.AutoSize = true
        Me.lbltrxID.Location = New System.Drawing.Point(147, 355)
        Me.lbltrxID.Name = "lbltrxID"
        Me.lbltrxID.Size = New System.Drawing.Size(50, 13)
        Me.lbltrxID.TabIndex = 1018
        Me.lbltrxID.Text = "ProdTest"
        '
        'lbltrxBatch
        '
        Me.lbltrxBatch.AutoSize = true
        Me.lbltrxBatch.Location = New System.Drawing.Point(147, 311)
        Me.lbltrxBatch.Name = "lbltrxBatch"
        Me.lbltrxBatch.Size = New System.Drawing.Size(43, 13)
        Me.lbltrxBatch.TabIndex = 1017
        Me.lbltrxBatch.Text = "TrxTest"
        '
        'lblExcelStatus
        '
        Me.lblExcelStatus.AutoSize = true
        Me.lblExcelStatus.Location = New System.Drawing.Point(41, 213)
        Me.lblExcelStatus.Name = "lblExcelStatus"
        Me.lblExcelStatus.Size = New System.Drawing.Size(79, 13)
        Me.lblExcelStatus.TabIndex = 1013
        Me.lblExcelStatus.Text = "Not Connected"
        '
        'dtBills
        '
        Me.dtBills.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtBills.Location = New System.Drawing.Point(355, 103)
        Me.dtBills.Name = "dtBills"
        Me.dtBills.ShowCheckBox = true
        Me.dtBills.Size = New System.Drawing.Size(118, 20)
        Me.dtBills.TabIndex = 1009
        Me.dtBills.Visible = false
        '
        'Label2
        '
        Me.Label2.AutoSize = true
        Me.Label2.Location = New System.Drawing.Point(376, 32)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(62, 13)
        Me.Label2.TabIndex = 1008
        Me.Label2.Text = "Single Date"
        Me.Label2.Visible = false
        '
        'dtReceipts
        '
        Me.dtReceipts.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtReceipts.Location = New System.Drawing.Point(355, 53)
        Me.dtReceipts.Name = "dtReceipts"
        Me.dtReceipts.ShowCheckBox = true
        Me.dtReceipts.Size = New System.Drawing.Size(118, 20)
        Me.dtReceipts.TabIndex = 1007
        Me.dtReceipts.Visible = false
        '
        'lblBillsProcessed
        '
        Me.lblBillsProcessed.AutoSize = true
        Me.lblBillsProcessed.Location = New System.Drawing.Point(241, 109)
        Me.lblBillsProcessed.Name = "lblBillsProcessed"
        Me.lblBillsProcessed.Size = New System.Drawing.Size(80, 13)
        Me.lblBillsProcessed.TabIndex = 110
        Me.lblBillsProcessed.Text = "Last Processed"
        '
        'lblReceiptsProcessed
        '
        Me.lblReceiptsProcessed.AutoSize = true
        Me.lblReceiptsProcessed.Location = New System.Drawing.Point(241, 59)
        Me.lblReceiptsProcessed.Name = "lblReceiptsProcessed"
        Me.lblReceiptsProcessed.Size = New System.Drawing.Size(80, 13)
        Me.lblReceiptsProcessed.TabIndex = 109
        Me.lblReceiptsProcessed.Text = "Last Processed"
        '
        'Label5
        '
        Me.Label5.AutoSize = true
        Me.Label5.Location = New System.Drawing.Point(241, 32)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(80, 13)
        Me.Label5.TabIndex = 108
        Me.Label5.Text = "Last Processed"
        '
        'btnProcessBills
        '
        Me.btnProcessBills.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.btnProcessBills.Location = New System.Drawing.Point(44, 103)
        Me.btnProcessBills.Name = "btnProcessBills"
        Me.btnProcessBills.Size = New System.Drawing.Size(166, 27)
        Me.btnProcessBills.TabIndex = 30
        Me.btnProcessBills.Text = "Bills"
        Me.btnProcessBills.UseVisualStyleBackColor = true
        '
        'lblQBFileStatus
        '
        Me.lblQBFileStatus.AutoSize = true
        Me.lblQBFileStatus.Location = New System.Drawing.Point(41, 238)
        Me.lblQBFileStatus.Name = "lblQBFileStatus"
        Me.lblQBFileStatus.Size = New System.Drawing.Size(79, 13)
        Me.lblQBFileStatus.TabIndex = 105
        Me.lblQBFileStatus.Text = "Not Connected"
        '
        'btnProcessReceipts
        '
        Me.btnProcessReceipts.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.btnProcessReceipts.Location = New System.Drawing.Point(44, 53)
        Me.btnProcessReceipts.Name = "btnProcessReceipts"
        Me.btnProcessReceipts.Size = New System.Drawing.Size(166, 27)
        Me.btnProcessReceipts.TabIndex = 20
        Me.btnProcessReceipts.Text = "Receipts"
        Me.btnProcessReceipts.UseVisualStyleBackColor = true
        '
        'cmbSelectLocation
        '
        Me.cmbSelectLocation.FormattingEnabled = true
        Me.cmbSelectLocation.Location = New System.Drawing.Point(44, 3)
        Me.cmbSelectLocation.Name = "cmbSelectLocation"
        Me.cmbSelectLocation.Size = New System.Drawing.Size(166, 21)
        Me.cmbSelectLocation.TabIndex = 10
        '
        'btnExit
        '
        Me.btnExit.Location = New System.Drawing.Point(44, 256)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(166, 27)
        Me.btnExit.TabIndex = 999
        Me.btnExit.Text = "Exit"
        Me.btnExit.UseVisualStyleBackColor = true
        '
        'lblStatus
        '
        Me.lblStatus.AutoSize = true
        Me.lblStatus.Location = New System.Drawing.Point(41, 291)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(57, 13)
        Me.lblStatus.TabIndex = 96
        Me.lblStatus.Text = "Status text"
        '
        'pbTrxBatch
        '
        Me.pbTrxBatch.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left),System.Windows.Forms.AnchorStyles)
        Me.pbTrxBatch.Location = New System.Drawing.Point(44, 327)
        Me.pbTrxBatch.Name = "pbTrxBatch"
        Me.pbTrxBatch.Size = New System.Drawing.Size(429, 23)
        Me.pbTrxBatch.TabIndex = 1048
        Me.pbTrxBatch.Visible = false
        '
        'pbTrxID
        '
        Me.pbTrxID.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left),System.Windows.Forms.AnchorStyles)
        Me.pbTrxID.Location = New System.Drawing.Point(44, 373)
        Me.pbTrxID.Name = "pbTrxID"
        Me.pbTrxID.Size = New System.Drawing.Size(429, 23)
        Me.pbTrxID.TabIndex = 1049
        Me.pbTrxID.Visible = false
        '
        'Main
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6!, 13!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(634, 447)
        Me.Controls.Add(Me.AppMenuStrip)
        Me.Controls.Add(Me.panSelection)
        Me.Icon = CType(resources.GetObject("$this.Icon"),System.Drawing.Icon)
        Me.Name = "Main"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Blaze to QuickBooks Online Integrator"
        Me.AppMenuStrip.ResumeLayout(false)
        Me.AppMenuStrip.PerformLayout
        Me.panSelection.ResumeLayout(false)
        Me.panSelection.PerformLayout
        Me.ResumeLayout(false)
        Me.PerformLayout

End Sub
    Friend WithEvents AppMenuStrip As System.Windows.Forms.MenuStrip
    Friend WithEvents menuFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menuFileSettingsTree As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menuFileTestQuickBooksConnection As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menuFileTestBlazeConnection As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menuFileExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents AboutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents panSelection As System.Windows.Forms.Panel
    Friend WithEvents lblExcelStatus As System.Windows.Forms.Label
    Friend WithEvents dtBills As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents dtReceipts As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblBillsProcessed As System.Windows.Forms.Label
    Friend WithEvents lblReceiptsProcessed As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents btnProcessBills As System.Windows.Forms.Button
    Friend WithEvents lblQBFileStatus As System.Windows.Forms.Label
    Friend WithEvents btnProcessReceipts As System.Windows.Forms.Button
    Friend WithEvents cmbSelectLocation As System.Windows.Forms.ComboBox
    Friend WithEvents btnExit As System.Windows.Forms.Button
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents lbltrxID As System.Windows.Forms.Label
    Friend WithEvents lbltrxBatch As System.Windows.Forms.Label
    Friend WithEvents lblTransID As System.Windows.Forms.Label
    Friend WithEvents lblTransBatch As System.Windows.Forms.Label

End Class
