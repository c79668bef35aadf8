Partial Class AppSettingsTree
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim TreeNode1 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("General")
        Dim TreeNode2 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("QB Files")
        Dim TreeNode3 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Entity")
        Dim TreeNode4 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Settings", New System.Windows.Forms.TreeNode() {TreeNode1, TreeNode2, TreeNode3})
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AppSettingsTree))
        Me.scSettings = New System.Windows.Forms.SplitContainer()
        Me.tvSettings = New System.Windows.Forms.TreeView()
        Me.panSharedFolder = New System.Windows.Forms.Panel()
        Me.cbTrxLogging = New System.Windows.Forms.CheckBox()
        Me.btnUpdate = New System.Windows.Forms.Button()
        Me.txtLogRetention = New System.Windows.Forms.TextBox()
        Me.lblLogRetention = New System.Windows.Forms.Label()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.btnBrowseSharedFolder = New System.Windows.Forms.Button()
        Me.txtSharedFolder = New System.Windows.Forms.TextBox()
        Me.lblSharedFolder = New System.Windows.Forms.Label()
        Me.PanQBFiles = New System.Windows.Forms.Panel()
        Me.lblQBFileID = New System.Windows.Forms.Label()
        Me.txtQBFileID = New System.Windows.Forms.TextBox()
        Me.TxtRefreshToken = New System.Windows.Forms.TextBox()
        Me.TxtAuthTicket = New System.Windows.Forms.TextBox()
        Me.btnDelete = New System.Windows.Forms.Button()
        Me.btnQBOnLine = New System.Windows.Forms.Button()
        Me.cbInactive = New System.Windows.Forms.CheckBox()
        Me.txtQBReportPassword = New System.Windows.Forms.TextBox()
        Me.txtQBReportUser = New System.Windows.Forms.TextBox()
        Me.lblQBReportingPassword = New System.Windows.Forms.Label()
        Me.lblQBReportUser = New System.Windows.Forms.Label()
        Me.lblQBVersion = New System.Windows.Forms.Label()
        Me.txtQBVersion = New System.Windows.Forms.TextBox()
        Me.lblQBPathOrRealm = New System.Windows.Forms.Label()
        Me.txtQBPathOrRealm = New System.Windows.Forms.TextBox()
        Me.btnSaveQBFiles = New System.Windows.Forms.Button()
        Me.lblQBCompanyFile = New System.Windows.Forms.Label()
        Me.txtQBCompanyName = New System.Windows.Forms.TextBox()
        Me.lbQBFiles = New System.Windows.Forms.ListBox()
        Me.panEntity = New System.Windows.Forms.Panel()
        Me.cbExciseinSaleAmt = New System.Windows.Forms.CheckBox()
        Me.lblExciseinSaleAmt = New System.Windows.Forms.Label()
        Me.txtThirdPartyUseSuffix = New System.Windows.Forms.TextBox()
        Me.dtBillCreditLastProcessed = New System.Windows.Forms.DateTimePicker()
        Me.lblBillCreditLastProcessed = New System.Windows.Forms.Label()
        Me.txtMedUseSuffix = New System.Windows.Forms.TextBox()
        Me.lblthirdPartyUseSuffix = New System.Windows.Forms.Label()
        Me.lblMedUseSuffix = New System.Windows.Forms.Label()
        Me.lblAdultUseSuffix = New System.Windows.Forms.Label()
        Me.txtAdultUseSuffix = New System.Windows.Forms.TextBox()
        Me.lblQBDepartment = New System.Windows.Forms.Label()
        Me.cmbQBDepartment = New System.Windows.Forms.ComboBox()
        Me.cmbGroupMedicalThirdParty = New System.Windows.Forms.ComboBox()
        Me.lblGroupMed3rdParty = New System.Windows.Forms.Label()
        Me.cmbBillOverrideAccount = New System.Windows.Forms.ComboBox()
        Me.lblMedicalGroupBy = New System.Windows.Forms.Label()
        Me.lblBillOverrideAccount = New System.Windows.Forms.Label()
        Me.cmbGroupAdultMedicalBy = New System.Windows.Forms.ComboBox()
        Me.lbAdultMedical = New System.Windows.Forms.Label()
        Me.cbBreakoutAdultMedical = New System.Windows.Forms.CheckBox()
        Me.btnAPITest = New System.Windows.Forms.Button()
        Me.lblShopKey = New System.Windows.Forms.Label()
        Me.cmbAdjustmentItem = New System.Windows.Forms.ComboBox()
        Me.cmbSubtotalItem = New System.Windows.Forms.ComboBox()
        Me.lblSubtotalItem = New System.Windows.Forms.Label()
        Me.txtShopKey = New System.Windows.Forms.TextBox()
        Me.lblAdjustmentItem = New System.Windows.Forms.Label()
        Me.lblExciseInCOGS = New System.Windows.Forms.Label()
        Me.cmbCreditItem = New System.Windows.Forms.ComboBox()
        Me.cbExciseInCOGS = New System.Windows.Forms.CheckBox()
        Me.lblCreditItem = New System.Windows.Forms.Label()
        Me.tcEntity = New System.Windows.Forms.TabControl()
        Me.tcEntitySalesReceipts = New System.Windows.Forms.TabPage()
        Me.gbSalesReceipts = New System.Windows.Forms.GroupBox()
        Me.cmbDeliveryDiscountItem = New System.Windows.Forms.ComboBox()
        Me.lblDeliveryDiscount = New System.Windows.Forms.Label()
        Me.cmbTipsItem = New System.Windows.Forms.ComboBox()
        Me.lblTips = New System.Windows.Forms.Label()
        Me.cmbAdjItem = New System.Windows.Forms.ComboBox()
        Me.lblAdjItem = New System.Windows.Forms.Label()
        Me.lblSeparateTax = New System.Windows.Forms.Label()
        Me.cbSeparateTax = New System.Windows.Forms.CheckBox()
        Me.cmbRoundUpItem = New System.Windows.Forms.ComboBox()
        Me.lblRoundUpItem = New System.Windows.Forms.Label()
        Me.cbRoundUp = New System.Windows.Forms.CheckBox()
        Me.lblRoundUp = New System.Windows.Forms.Label()
        Me.lnkMapProducts = New System.Windows.Forms.LinkLabel()
        Me.lblDeliveryFee = New System.Windows.Forms.Label()
        Me.cmbDeliveryFeesItem = New System.Windows.Forms.ComboBox()
        Me.cmbCardFeesItem = New System.Windows.Forms.ComboBox()
        Me.lblFeesItem = New System.Windows.Forms.Label()
        Me.lnkMapPayments = New System.Windows.Forms.LinkLabel()
        Me.lnkMapTaxes = New System.Windows.Forms.LinkLabel()
        Me.cmbReturnItem = New System.Windows.Forms.ComboBox()
        Me.lblReturnItem = New System.Windows.Forms.Label()
        Me.lblShowReturns = New System.Windows.Forms.Label()
        Me.cbShowReturn = New System.Windows.Forms.CheckBox()
        Me.cmbTotalSalesOffestItem = New System.Windows.Forms.ComboBox()
        Me.lblTotalSalesOffsetItem = New System.Windows.Forms.Label()
        Me.cmbDiscountItem = New System.Windows.Forms.ComboBox()
        Me.cmbSalesRecCustomer = New System.Windows.Forms.ComboBox()
        Me.lblDiscountItem = New System.Windows.Forms.Label()
        Me.lblSalesRecCustomer = New System.Windows.Forms.Label()
        Me.dtReceiptLastProcessed = New System.Windows.Forms.DateTimePicker()
        Me.lblReceiptLastProcessed = New System.Windows.Forms.Label()
        Me.tcEntityBills = New System.Windows.Forms.TabPage()
        Me.gbBills = New System.Windows.Forms.GroupBox()
        Me.cmbBillDate = New System.Windows.Forms.ComboBox()
        Me.lblBillDate = New System.Windows.Forms.Label()
        Me.cbAlwaysUsePONo = New System.Windows.Forms.CheckBox()
        Me.LnkMapInvAssetAccts = New System.Windows.Forms.LinkLabel()
        Me.cmbBillFeesAccount = New System.Windows.Forms.ComboBox()
        Me.lblFees = New System.Windows.Forms.Label()
        Me.cmbBillExciseCOGSAccount = New System.Windows.Forms.ComboBox()
        Me.lblExciseCOGSAccount = New System.Windows.Forms.Label()
        Me.cmbBillAPAccount = New System.Windows.Forms.ComboBox()
        Me.lblBillAPAccount = New System.Windows.Forms.Label()
        Me.lblBillLastProcessed = New System.Windows.Forms.Label()
        Me.dtBillLastProcessed = New System.Windows.Forms.DateTimePicker()
        Me.tcEntityCashDrop = New System.Windows.Forms.TabPage()
        Me.gbCashDrop = New System.Windows.Forms.GroupBox()
        Me.cmbDropClearingAccount = New System.Windows.Forms.ComboBox()
        Me.lblDropClearingAccount = New System.Windows.Forms.Label()
        Me.lblDropXref = New System.Windows.Forms.Label()
        Me.dgvDropXref = New System.Windows.Forms.DataGridView()
        Me.lblDropLastProcessed = New System.Windows.Forms.Label()
        Me.dtDropLastProcessed = New System.Windows.Forms.DateTimePicker()
        Me.tcEntityInvAdjust = New System.Windows.Forms.TabPage()
        Me.cbInvAdjust = New System.Windows.Forms.GroupBox()
        Me.cmbInvAdjustCOGSAccount = New System.Windows.Forms.ComboBox()
        Me.lblInvAdjustCOGSAccount = New System.Windows.Forms.Label()
        Me.cmbInvAdjustInvAssetAccount = New System.Windows.Forms.ComboBox()
        Me.lblInvAdjustInvAssetAccount = New System.Windows.Forms.Label()
        Me.lblInvAdjustXref = New System.Windows.Forms.Label()
        Me.dgvInvAdjustXref = New System.Windows.Forms.DataGridView()
        Me.lblInvAdjustProcessed = New System.Windows.Forms.Label()
        Me.dtInvAdjustProcessed = New System.Windows.Forms.DateTimePicker()
        Me.cmbQBClass = New System.Windows.Forms.ComboBox()
        Me.lblQBClass = New System.Windows.Forms.Label()
        Me.lblEntityID = New System.Windows.Forms.Label()
        Me.btnEntityClear = New System.Windows.Forms.Button()
        Me.cmbEntityQBFile = New System.Windows.Forms.ComboBox()
        Me.txtEntityName = New System.Windows.Forms.TextBox()
        Me.lblEntityQBFile = New System.Windows.Forms.Label()
        Me.lblEntityName = New System.Windows.Forms.Label()
        Me.btnEntityDelete = New System.Windows.Forms.Button()
        Me.btnEntityAddUpdate = New System.Windows.Forms.Button()
        Me.lblShowDiscount = New System.Windows.Forms.Label()
        Me.cbShowDiscount = New System.Windows.Forms.CheckBox()
        Me.lbEntity = New System.Windows.Forms.ListBox()
        Me.lblDepositToAcct = New System.Windows.Forms.Label()
        Me.cmbDepositToAcct = New System.Windows.Forms.ComboBox()
        Me.cmbLoyaltyItem = New System.Windows.Forms.ComboBox()
        Me.lblLoyaltyItem = New System.Windows.Forms.Label()
        Me.lblSummarySalesCOGS = New System.Windows.Forms.Label()
        Me.cbDetailSalesCOGS = New System.Windows.Forms.CheckBox()
        Me.btnExit = New System.Windows.Forms.Button()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.lblQBFileStatus = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        CType(Me.scSettings, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.scSettings.Panel1.SuspendLayout()
        Me.scSettings.Panel2.SuspendLayout()
        Me.scSettings.SuspendLayout()
        Me.panSharedFolder.SuspendLayout()
        Me.PanQBFiles.SuspendLayout()
        Me.panEntity.SuspendLayout()
        Me.tcEntity.SuspendLayout()
        Me.tcEntitySalesReceipts.SuspendLayout()
        Me.gbSalesReceipts.SuspendLayout()
        Me.tcEntityBills.SuspendLayout()
        Me.gbBills.SuspendLayout()
        Me.tcEntityCashDrop.SuspendLayout()
        Me.gbCashDrop.SuspendLayout()
        CType(Me.dgvDropXref, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tcEntityInvAdjust.SuspendLayout()
        Me.cbInvAdjust.SuspendLayout()
        CType(Me.dgvInvAdjustXref, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'scSettings
        '
        Me.scSettings.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.scSettings.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.scSettings.Location = New System.Drawing.Point(14, 5)
        Me.scSettings.Name = "scSettings"
        '
        'scSettings.Panel1
        '
        Me.scSettings.Panel1.Controls.Add(Me.tvSettings)
        '
        'scSettings.Panel2
        '
        Me.scSettings.Panel2.Controls.Add(Me.panEntity)
        Me.scSettings.Panel2.Controls.Add(Me.panSharedFolder)
        Me.scSettings.Panel2.Controls.Add(Me.PanQBFiles)
        Me.scSettings.Size = New System.Drawing.Size(975, 598)
        Me.scSettings.SplitterDistance = 171
        Me.scSettings.SplitterWidth = 5
        Me.scSettings.TabIndex = 0
        '
        'tvSettings
        '
        Me.tvSettings.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tvSettings.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.tvSettings.Location = New System.Drawing.Point(3, 3)
        Me.tvSettings.Name = "tvSettings"
        TreeNode1.Name = "Child1SharedFolder"
        TreeNode1.Text = "General"
        TreeNode2.Name = "Child1Entity"
        TreeNode2.Text = "QB Files"
        TreeNode3.Name = "Child2Entity"
        TreeNode3.Text = "Entity"
        TreeNode4.Name = "Node0Settings"
        TreeNode4.Text = "Settings"
        Me.tvSettings.Nodes.AddRange(New System.Windows.Forms.TreeNode() {TreeNode4})
        Me.tvSettings.Size = New System.Drawing.Size(163, 577)
        Me.tvSettings.TabIndex = 0
        '
        'panSharedFolder
        '
        Me.panSharedFolder.Controls.Add(Me.cbTrxLogging)
        Me.panSharedFolder.Controls.Add(Me.btnUpdate)
        Me.panSharedFolder.Controls.Add(Me.txtLogRetention)
        Me.panSharedFolder.Controls.Add(Me.lblLogRetention)
        Me.panSharedFolder.Controls.Add(Me.btnSave)
        Me.panSharedFolder.Controls.Add(Me.btnBrowseSharedFolder)
        Me.panSharedFolder.Controls.Add(Me.txtSharedFolder)
        Me.panSharedFolder.Controls.Add(Me.lblSharedFolder)
        Me.panSharedFolder.Location = New System.Drawing.Point(5, 5)
        Me.panSharedFolder.Name = "panSharedFolder"
        Me.panSharedFolder.Size = New System.Drawing.Size(785, 550)
        Me.panSharedFolder.TabIndex = 6
        '
        'cbTrxLogging
        '
        Me.cbTrxLogging.AutoSize = True
        Me.cbTrxLogging.Location = New System.Drawing.Point(180, 102)
        Me.cbTrxLogging.Name = "cbTrxLogging"
        Me.cbTrxLogging.Size = New System.Drawing.Size(134, 19)
        Me.cbTrxLogging.TabIndex = 125
        Me.cbTrxLogging.Text = "Transaction Logging"
        Me.cbTrxLogging.UseVisualStyleBackColor = True
        '
        'btnUpdate
        '
        Me.btnUpdate.Location = New System.Drawing.Point(638, 69)
        Me.btnUpdate.Name = "btnUpdate"
        Me.btnUpdate.Size = New System.Drawing.Size(75, 23)
        Me.btnUpdate.TabIndex = 124
        Me.btnUpdate.Text = "Update"
        Me.btnUpdate.UseVisualStyleBackColor = True
        '
        'txtLogRetention
        '
        Me.txtLogRetention.Location = New System.Drawing.Point(180, 68)
        Me.txtLogRetention.Name = "txtLogRetention"
        Me.txtLogRetention.Size = New System.Drawing.Size(64, 23)
        Me.txtLogRetention.TabIndex = 123
        '
        'lblLogRetention
        '
        Me.lblLogRetention.AutoSize = True
        Me.lblLogRetention.Location = New System.Drawing.Point(12, 71)
        Me.lblLogRetention.Name = "lblLogRetention"
        Me.lblLogRetention.Size = New System.Drawing.Size(102, 15)
        Me.lblLogRetention.TabIndex = 122
        Me.lblLogRetention.Text = "Log File Retention"
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(12, 3)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(64, 23)
        Me.btnSave.TabIndex = 102
        Me.btnSave.Text = "Save"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'btnBrowseSharedFolder
        '
        Me.btnBrowseSharedFolder.Location = New System.Drawing.Point(636, 35)
        Me.btnBrowseSharedFolder.Name = "btnBrowseSharedFolder"
        Me.btnBrowseSharedFolder.Size = New System.Drawing.Size(87, 23)
        Me.btnBrowseSharedFolder.TabIndex = 119
        Me.btnBrowseSharedFolder.Text = "Browse..."
        Me.btnBrowseSharedFolder.UseVisualStyleBackColor = True
        '
        'txtSharedFolder
        '
        Me.txtSharedFolder.Location = New System.Drawing.Point(180, 36)
        Me.txtSharedFolder.Name = "txtSharedFolder"
        Me.txtSharedFolder.Size = New System.Drawing.Size(450, 23)
        Me.txtSharedFolder.TabIndex = 118
        '
        'lblSharedFolder
        '
        Me.lblSharedFolder.AutoSize = True
        Me.lblSharedFolder.Location = New System.Drawing.Point(9, 39)
        Me.lblSharedFolder.Name = "lblSharedFolder"
        Me.lblSharedFolder.Size = New System.Drawing.Size(112, 15)
        Me.lblSharedFolder.TabIndex = 117
        Me.lblSharedFolder.Text = "Shared Data Folder"
        '
        'PanQBFiles
        '
        Me.PanQBFiles.Controls.Add(Me.lblQBFileID)
        Me.PanQBFiles.Controls.Add(Me.txtQBFileID)
        Me.PanQBFiles.Controls.Add(Me.TxtRefreshToken)
        Me.PanQBFiles.Controls.Add(Me.TxtAuthTicket)
        Me.PanQBFiles.Controls.Add(Me.btnDelete)
        Me.PanQBFiles.Controls.Add(Me.btnQBOnLine)
        Me.PanQBFiles.Controls.Add(Me.cbInactive)
        Me.PanQBFiles.Controls.Add(Me.txtQBReportPassword)
        Me.PanQBFiles.Controls.Add(Me.txtQBReportUser)
        Me.PanQBFiles.Controls.Add(Me.lblQBReportingPassword)
        Me.PanQBFiles.Controls.Add(Me.lblQBReportUser)
        Me.PanQBFiles.Controls.Add(Me.lblQBVersion)
        Me.PanQBFiles.Controls.Add(Me.txtQBVersion)
        Me.PanQBFiles.Controls.Add(Me.lblQBPathOrRealm)
        Me.PanQBFiles.Controls.Add(Me.txtQBPathOrRealm)
        Me.PanQBFiles.Controls.Add(Me.btnSaveQBFiles)
        Me.PanQBFiles.Controls.Add(Me.lblQBCompanyFile)
        Me.PanQBFiles.Controls.Add(Me.txtQBCompanyName)
        Me.PanQBFiles.Controls.Add(Me.lbQBFiles)
        Me.PanQBFiles.Location = New System.Drawing.Point(5, 5)
        Me.PanQBFiles.Name = "PanQBFiles"
        Me.PanQBFiles.Size = New System.Drawing.Size(785, 550)
        Me.PanQBFiles.TabIndex = 8
        '
        'lblQBFileID
        '
        Me.lblQBFileID.AutoSize = True
        Me.lblQBFileID.Location = New System.Drawing.Point(304, 145)
        Me.lblQBFileID.Name = "lblQBFileID"
        Me.lblQBFileID.Size = New System.Drawing.Size(61, 15)
        Me.lblQBFileID.TabIndex = 235
        Me.lblQBFileID.Text = "QB File ID"
        Me.lblQBFileID.Visible = False
        '
        'txtQBFileID
        '
        Me.txtQBFileID.Location = New System.Drawing.Point(410, 142)
        Me.txtQBFileID.Name = "txtQBFileID"
        Me.txtQBFileID.ReadOnly = True
        Me.txtQBFileID.Size = New System.Drawing.Size(366, 23)
        Me.txtQBFileID.TabIndex = 234
        Me.txtQBFileID.Visible = False
        '
        'TxtRefreshToken
        '
        Me.TxtRefreshToken.Location = New System.Drawing.Point(134, 472)
        Me.TxtRefreshToken.Name = "TxtRefreshToken"
        Me.TxtRefreshToken.Size = New System.Drawing.Size(100, 23)
        Me.TxtRefreshToken.TabIndex = 231
        Me.TxtRefreshToken.Visible = False
        '
        'TxtAuthTicket
        '
        Me.TxtAuthTicket.Location = New System.Drawing.Point(27, 472)
        Me.TxtAuthTicket.Name = "TxtAuthTicket"
        Me.TxtAuthTicket.Size = New System.Drawing.Size(100, 23)
        Me.TxtAuthTicket.TabIndex = 230
        Me.TxtAuthTicket.Visible = False
        '
        'btnDelete
        '
        Me.btnDelete.Location = New System.Drawing.Point(679, 22)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(97, 23)
        Me.btnDelete.TabIndex = 18
        Me.btnDelete.Text = "Remove"
        Me.btnDelete.UseVisualStyleBackColor = True
        '
        'btnQBOnLine
        '
        Me.btnQBOnLine.Location = New System.Drawing.Point(307, 22)
        Me.btnQBOnLine.Name = "btnQBOnLine"
        Me.btnQBOnLine.Size = New System.Drawing.Size(97, 23)
        Me.btnQBOnLine.TabIndex = 15
        Me.btnQBOnLine.TabStop = False
        Me.btnQBOnLine.Text = "Connect QBO"
        Me.btnQBOnLine.UseVisualStyleBackColor = True
        '
        'cbInactive
        '
        Me.cbInactive.AutoSize = True
        Me.cbInactive.Location = New System.Drawing.Point(482, 420)
        Me.cbInactive.Name = "cbInactive"
        Me.cbInactive.Size = New System.Drawing.Size(69, 19)
        Me.cbInactive.TabIndex = 16
        Me.cbInactive.Text = "Inactive"
        Me.cbInactive.UseVisualStyleBackColor = True
        Me.cbInactive.Visible = False
        '
        'txtQBReportPassword
        '
        Me.txtQBReportPassword.Location = New System.Drawing.Point(482, 359)
        Me.txtQBReportPassword.Name = "txtQBReportPassword"
        Me.txtQBReportPassword.Size = New System.Drawing.Size(231, 23)
        Me.txtQBReportPassword.TabIndex = 15
        Me.txtQBReportPassword.Visible = False
        '
        'txtQBReportUser
        '
        Me.txtQBReportUser.Location = New System.Drawing.Point(482, 327)
        Me.txtQBReportUser.Name = "txtQBReportUser"
        Me.txtQBReportUser.Size = New System.Drawing.Size(231, 23)
        Me.txtQBReportUser.TabIndex = 13
        Me.txtQBReportUser.Visible = False
        '
        'lblQBReportingPassword
        '
        Me.lblQBReportingPassword.AutoSize = True
        Me.lblQBReportingPassword.Location = New System.Drawing.Point(304, 362)
        Me.lblQBReportingPassword.Name = "lblQBReportingPassword"
        Me.lblQBReportingPassword.Size = New System.Drawing.Size(116, 15)
        Me.lblQBReportingPassword.TabIndex = 11
        Me.lblQBReportingPassword.Text = "Reporting Password"
        Me.lblQBReportingPassword.Visible = False
        '
        'lblQBReportUser
        '
        Me.lblQBReportUser.AutoSize = True
        Me.lblQBReportUser.Location = New System.Drawing.Point(304, 330)
        Me.lblQBReportUser.Name = "lblQBReportUser"
        Me.lblQBReportUser.Size = New System.Drawing.Size(87, 15)
        Me.lblQBReportUser.TabIndex = 10
        Me.lblQBReportUser.Text = "Reporting User"
        Me.lblQBReportUser.Visible = False
        '
        'lblQBVersion
        '
        Me.lblQBVersion.AutoSize = True
        Me.lblQBVersion.Location = New System.Drawing.Point(304, 115)
        Me.lblQBVersion.Name = "lblQBVersion"
        Me.lblQBVersion.Size = New System.Drawing.Size(48, 15)
        Me.lblQBVersion.TabIndex = 9
        Me.lblQBVersion.Text = "Version"
        '
        'txtQBVersion
        '
        Me.txtQBVersion.Location = New System.Drawing.Point(410, 112)
        Me.txtQBVersion.Name = "txtQBVersion"
        Me.txtQBVersion.ReadOnly = True
        Me.txtQBVersion.Size = New System.Drawing.Size(366, 23)
        Me.txtQBVersion.TabIndex = 8
        '
        'lblQBPathOrRealm
        '
        Me.lblQBPathOrRealm.AutoSize = True
        Me.lblQBPathOrRealm.Location = New System.Drawing.Point(304, 85)
        Me.lblQBPathOrRealm.Name = "lblQBPathOrRealm"
        Me.lblQBPathOrRealm.Size = New System.Drawing.Size(69, 15)
        Me.lblQBPathOrRealm.TabIndex = 7
        Me.lblQBPathOrRealm.Text = "QBO Realm"
        '
        'txtQBPathOrRealm
        '
        Me.txtQBPathOrRealm.Location = New System.Drawing.Point(410, 82)
        Me.txtQBPathOrRealm.Name = "txtQBPathOrRealm"
        Me.txtQBPathOrRealm.ReadOnly = True
        Me.txtQBPathOrRealm.Size = New System.Drawing.Size(366, 23)
        Me.txtQBPathOrRealm.TabIndex = 6
        '
        'btnSaveQBFiles
        '
        Me.btnSaveQBFiles.Location = New System.Drawing.Point(483, 22)
        Me.btnSaveQBFiles.Name = "btnSaveQBFiles"
        Me.btnSaveQBFiles.Size = New System.Drawing.Size(97, 23)
        Me.btnSaveQBFiles.TabIndex = 17
        Me.btnSaveQBFiles.Text = "Save"
        Me.btnSaveQBFiles.UseVisualStyleBackColor = True
        '
        'lblQBCompanyFile
        '
        Me.lblQBCompanyFile.AutoSize = True
        Me.lblQBCompanyFile.Location = New System.Drawing.Point(304, 55)
        Me.lblQBCompanyFile.Name = "lblQBCompanyFile"
        Me.lblQBCompanyFile.Size = New System.Drawing.Size(100, 15)
        Me.lblQBCompanyFile.TabIndex = 3
        Me.lblQBCompanyFile.Text = "QB Company File"
        '
        'txtQBCompanyName
        '
        Me.txtQBCompanyName.Location = New System.Drawing.Point(410, 52)
        Me.txtQBCompanyName.Name = "txtQBCompanyName"
        Me.txtQBCompanyName.ReadOnly = True
        Me.txtQBCompanyName.Size = New System.Drawing.Size(366, 23)
        Me.txtQBCompanyName.TabIndex = 2
        '
        'lbQBFiles
        '
        Me.lbQBFiles.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbQBFiles.FormattingEnabled = True
        Me.lbQBFiles.ItemHeight = 15
        Me.lbQBFiles.Location = New System.Drawing.Point(27, 22)
        Me.lbQBFiles.Name = "lbQBFiles"
        Me.lbQBFiles.Size = New System.Drawing.Size(269, 439)
        Me.lbQBFiles.TabIndex = 1
        '
        'panEntity
        '
        Me.panEntity.Controls.Add(Me.cbExciseinSaleAmt)
        Me.panEntity.Controls.Add(Me.lblExciseinSaleAmt)
        Me.panEntity.Controls.Add(Me.txtThirdPartyUseSuffix)
        Me.panEntity.Controls.Add(Me.dtBillCreditLastProcessed)
        Me.panEntity.Controls.Add(Me.lblBillCreditLastProcessed)
        Me.panEntity.Controls.Add(Me.txtMedUseSuffix)
        Me.panEntity.Controls.Add(Me.lblthirdPartyUseSuffix)
        Me.panEntity.Controls.Add(Me.lblMedUseSuffix)
        Me.panEntity.Controls.Add(Me.lblAdultUseSuffix)
        Me.panEntity.Controls.Add(Me.txtAdultUseSuffix)
        Me.panEntity.Controls.Add(Me.lblQBDepartment)
        Me.panEntity.Controls.Add(Me.cmbQBDepartment)
        Me.panEntity.Controls.Add(Me.cmbGroupMedicalThirdParty)
        Me.panEntity.Controls.Add(Me.lblGroupMed3rdParty)
        Me.panEntity.Controls.Add(Me.cmbBillOverrideAccount)
        Me.panEntity.Controls.Add(Me.lblMedicalGroupBy)
        Me.panEntity.Controls.Add(Me.lblBillOverrideAccount)
        Me.panEntity.Controls.Add(Me.cmbGroupAdultMedicalBy)
        Me.panEntity.Controls.Add(Me.lbAdultMedical)
        Me.panEntity.Controls.Add(Me.cbBreakoutAdultMedical)
        Me.panEntity.Controls.Add(Me.btnAPITest)
        Me.panEntity.Controls.Add(Me.lblShopKey)
        Me.panEntity.Controls.Add(Me.cmbAdjustmentItem)
        Me.panEntity.Controls.Add(Me.cmbSubtotalItem)
        Me.panEntity.Controls.Add(Me.lblSubtotalItem)
        Me.panEntity.Controls.Add(Me.txtShopKey)
        Me.panEntity.Controls.Add(Me.lblAdjustmentItem)
        Me.panEntity.Controls.Add(Me.lblExciseInCOGS)
        Me.panEntity.Controls.Add(Me.cmbCreditItem)
        Me.panEntity.Controls.Add(Me.cbExciseInCOGS)
        Me.panEntity.Controls.Add(Me.lblCreditItem)
        Me.panEntity.Controls.Add(Me.tcEntity)
        Me.panEntity.Controls.Add(Me.cmbQBClass)
        Me.panEntity.Controls.Add(Me.lblQBClass)
        Me.panEntity.Controls.Add(Me.lblEntityID)
        Me.panEntity.Controls.Add(Me.btnEntityClear)
        Me.panEntity.Controls.Add(Me.cmbEntityQBFile)
        Me.panEntity.Controls.Add(Me.txtEntityName)
        Me.panEntity.Controls.Add(Me.lblEntityQBFile)
        Me.panEntity.Controls.Add(Me.lblEntityName)
        Me.panEntity.Controls.Add(Me.btnEntityDelete)
        Me.panEntity.Controls.Add(Me.btnEntityAddUpdate)
        Me.panEntity.Controls.Add(Me.lblShowDiscount)
        Me.panEntity.Controls.Add(Me.cbShowDiscount)
        Me.panEntity.Controls.Add(Me.lbEntity)
        Me.panEntity.Controls.Add(Me.lblDepositToAcct)
        Me.panEntity.Controls.Add(Me.cmbDepositToAcct)
        Me.panEntity.Location = New System.Drawing.Point(5, 5)
        Me.panEntity.Name = "panEntity"
        Me.panEntity.Size = New System.Drawing.Size(785, 588)
        Me.panEntity.TabIndex = 2
        Me.panEntity.Visible = False
        '
        'cbExciseinSaleAmt
        '
        Me.cbExciseinSaleAmt.AutoSize = True
        Me.cbExciseinSaleAmt.Location = New System.Drawing.Point(134, 333)
        Me.cbExciseinSaleAmt.Name = "cbExciseinSaleAmt"
        Me.cbExciseinSaleAmt.Size = New System.Drawing.Size(15, 14)
        Me.cbExciseinSaleAmt.TabIndex = 2144
        Me.cbExciseinSaleAmt.UseVisualStyleBackColor = True
        Me.cbExciseinSaleAmt.Visible = False
        '
        'lblExciseinSaleAmt
        '
        Me.lblExciseinSaleAmt.AutoSize = True
        Me.lblExciseinSaleAmt.ForeColor = System.Drawing.Color.Black
        Me.lblExciseinSaleAmt.Location = New System.Drawing.Point(18, 330)
        Me.lblExciseinSaleAmt.Name = "lblExciseinSaleAmt"
        Me.lblExciseinSaleAmt.Size = New System.Drawing.Size(105, 15)
        Me.lblExciseinSaleAmt.TabIndex = 2145
        Me.lblExciseinSaleAmt.Text = "Excise in Sale Amt"
        Me.lblExciseinSaleAmt.Visible = False
        '
        'txtThirdPartyUseSuffix
        '
        Me.txtThirdPartyUseSuffix.Location = New System.Drawing.Point(617, 219)
        Me.txtThirdPartyUseSuffix.Name = "txtThirdPartyUseSuffix"
        Me.txtThirdPartyUseSuffix.Size = New System.Drawing.Size(100, 23)
        Me.txtThirdPartyUseSuffix.TabIndex = 2146
        Me.txtThirdPartyUseSuffix.Visible = False
        '
        'dtBillCreditLastProcessed
        '
        Me.dtBillCreditLastProcessed.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtBillCreditLastProcessed.Location = New System.Drawing.Point(1, 552)
        Me.dtBillCreditLastProcessed.MinDate = New Date(2018, 1, 1, 0, 0, 0, 0)
        Me.dtBillCreditLastProcessed.Name = "dtBillCreditLastProcessed"
        Me.dtBillCreditLastProcessed.Size = New System.Drawing.Size(165, 23)
        Me.dtBillCreditLastProcessed.TabIndex = 250
        '
        'lblBillCreditLastProcessed
        '
        Me.lblBillCreditLastProcessed.AutoSize = True
        Me.lblBillCreditLastProcessed.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblBillCreditLastProcessed.Location = New System.Drawing.Point(24, 535)
        Me.lblBillCreditLastProcessed.Name = "lblBillCreditLastProcessed"
        Me.lblBillCreditLastProcessed.Size = New System.Drawing.Size(99, 15)
        Me.lblBillCreditLastProcessed.TabIndex = 234
        Me.lblBillCreditLastProcessed.Text = "Credit Processed"
        '
        'txtMedUseSuffix
        '
        Me.txtMedUseSuffix.Location = New System.Drawing.Point(617, 190)
        Me.txtMedUseSuffix.Name = "txtMedUseSuffix"
        Me.txtMedUseSuffix.Size = New System.Drawing.Size(100, 23)
        Me.txtMedUseSuffix.TabIndex = 2145
        Me.txtMedUseSuffix.Visible = False
        '
        'lblthirdPartyUseSuffix
        '
        Me.lblthirdPartyUseSuffix.AutoSize = True
        Me.lblthirdPartyUseSuffix.Location = New System.Drawing.Point(514, 222)
        Me.lblthirdPartyUseSuffix.Name = "lblthirdPartyUseSuffix"
        Me.lblthirdPartyUseSuffix.Size = New System.Drawing.Size(91, 15)
        Me.lblthirdPartyUseSuffix.TabIndex = 2144
        Me.lblthirdPartyUseSuffix.Text = "3rd Party Suffix"
        Me.lblthirdPartyUseSuffix.Visible = False
        '
        'lblMedUseSuffix
        '
        Me.lblMedUseSuffix.AutoSize = True
        Me.lblMedUseSuffix.Location = New System.Drawing.Point(514, 193)
        Me.lblMedUseSuffix.Name = "lblMedUseSuffix"
        Me.lblMedUseSuffix.Size = New System.Drawing.Size(87, 15)
        Me.lblMedUseSuffix.TabIndex = 2143
        Me.lblMedUseSuffix.Text = "Med Use Suffix"
        Me.lblMedUseSuffix.Visible = False
        '
        'lblAdultUseSuffix
        '
        Me.lblAdultUseSuffix.AutoSize = True
        Me.lblAdultUseSuffix.Location = New System.Drawing.Point(511, 165)
        Me.lblAdultUseSuffix.Name = "lblAdultUseSuffix"
        Me.lblAdultUseSuffix.Size = New System.Drawing.Size(92, 15)
        Me.lblAdultUseSuffix.TabIndex = 2142
        Me.lblAdultUseSuffix.Text = "Adult Use Suffix"
        Me.lblAdultUseSuffix.Visible = False
        '
        'txtAdultUseSuffix
        '
        Me.txtAdultUseSuffix.Location = New System.Drawing.Point(617, 162)
        Me.txtAdultUseSuffix.Name = "txtAdultUseSuffix"
        Me.txtAdultUseSuffix.Size = New System.Drawing.Size(100, 23)
        Me.txtAdultUseSuffix.TabIndex = 2141
        Me.txtAdultUseSuffix.Visible = False
        '
        'lblQBDepartment
        '
        Me.lblQBDepartment.AutoSize = True
        Me.lblQBDepartment.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblQBDepartment.Location = New System.Drawing.Point(484, 99)
        Me.lblQBDepartment.Name = "lblQBDepartment"
        Me.lblQBDepartment.Size = New System.Drawing.Size(100, 15)
        Me.lblQBDepartment.TabIndex = 2140
        Me.lblQBDepartment.Text = "QuickBooks Dept"
        '
        'cmbQBDepartment
        '
        Me.cmbQBDepartment.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cmbQBDepartment.FormattingEnabled = True
        Me.cmbQBDepartment.Location = New System.Drawing.Point(604, 96)
        Me.cmbQBDepartment.Name = "cmbQBDepartment"
        Me.cmbQBDepartment.Size = New System.Drawing.Size(165, 24)
        Me.cmbQBDepartment.TabIndex = 1026
        '
        'cmbGroupMedicalThirdParty
        '
        Me.cmbGroupMedicalThirdParty.FormattingEnabled = True
        Me.cmbGroupMedicalThirdParty.Items.AddRange(New Object() {"With Adult", "With MMIC", "Standalone"})
        Me.cmbGroupMedicalThirdParty.Location = New System.Drawing.Point(351, 210)
        Me.cmbGroupMedicalThirdParty.Name = "cmbGroupMedicalThirdParty"
        Me.cmbGroupMedicalThirdParty.Size = New System.Drawing.Size(121, 23)
        Me.cmbGroupMedicalThirdParty.TabIndex = 1025
        Me.cmbGroupMedicalThirdParty.Visible = False
        '
        'lblGroupMed3rdParty
        '
        Me.lblGroupMed3rdParty.AutoSize = True
        Me.lblGroupMed3rdParty.Location = New System.Drawing.Point(184, 213)
        Me.lblGroupMed3rdParty.Name = "lblGroupMed3rdParty"
        Me.lblGroupMed3rdParty.Size = New System.Drawing.Size(153, 15)
        Me.lblGroupMed3rdParty.TabIndex = 1024
        Me.lblGroupMed3rdParty.Text = "Group Medical Third Party"
        Me.lblGroupMed3rdParty.Visible = False
        '
        'cmbBillOverrideAccount
        '
        Me.cmbBillOverrideAccount.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cmbBillOverrideAccount.FormattingEnabled = True
        Me.cmbBillOverrideAccount.Location = New System.Drawing.Point(3, 508)
        Me.cmbBillOverrideAccount.Name = "cmbBillOverrideAccount"
        Me.cmbBillOverrideAccount.Size = New System.Drawing.Size(165, 24)
        Me.cmbBillOverrideAccount.TabIndex = 230
        Me.cmbBillOverrideAccount.Visible = False
        '
        'lblMedicalGroupBy
        '
        Me.lblMedicalGroupBy.AutoSize = True
        Me.lblMedicalGroupBy.Location = New System.Drawing.Point(184, 187)
        Me.lblMedicalGroupBy.Name = "lblMedicalGroupBy"
        Me.lblMedicalGroupBy.Size = New System.Drawing.Size(57, 15)
        Me.lblMedicalGroupBy.TabIndex = 1023
        Me.lblMedicalGroupBy.Text = "Group by"
        Me.lblMedicalGroupBy.Visible = False
        '
        'lblBillOverrideAccount
        '
        Me.lblBillOverrideAccount.AutoSize = True
        Me.lblBillOverrideAccount.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblBillOverrideAccount.Location = New System.Drawing.Point(28, 490)
        Me.lblBillOverrideAccount.Name = "lblBillOverrideAccount"
        Me.lblBillOverrideAccount.Size = New System.Drawing.Size(63, 15)
        Me.lblBillOverrideAccount.TabIndex = 231
        Me.lblBillOverrideAccount.Text = "Item Asset"
        Me.lblBillOverrideAccount.Visible = False
        '
        'cmbGroupAdultMedicalBy
        '
        Me.cmbGroupAdultMedicalBy.FormattingEnabled = True
        Me.cmbGroupAdultMedicalBy.Items.AddRange(New Object() {"GL Account", "Class"})
        Me.cmbGroupAdultMedicalBy.Location = New System.Drawing.Point(351, 181)
        Me.cmbGroupAdultMedicalBy.Name = "cmbGroupAdultMedicalBy"
        Me.cmbGroupAdultMedicalBy.Size = New System.Drawing.Size(121, 23)
        Me.cmbGroupAdultMedicalBy.TabIndex = 1022
        Me.cmbGroupAdultMedicalBy.Visible = False
        '
        'lbAdultMedical
        '
        Me.lbAdultMedical.AutoSize = True
        Me.lbAdultMedical.Location = New System.Drawing.Point(173, 162)
        Me.lbAdultMedical.Name = "lbAdultMedical"
        Me.lbAdultMedical.Size = New System.Drawing.Size(138, 15)
        Me.lbAdultMedical.TabIndex = 1017
        Me.lbAdultMedical.Text = "Breakout Adult\Medical"
        '
        'cbBreakoutAdultMedical
        '
        Me.cbBreakoutAdultMedical.AutoSize = True
        Me.cbBreakoutAdultMedical.Location = New System.Drawing.Point(351, 163)
        Me.cbBreakoutAdultMedical.Name = "cbBreakoutAdultMedical"
        Me.cbBreakoutAdultMedical.Size = New System.Drawing.Size(15, 14)
        Me.cbBreakoutAdultMedical.TabIndex = 1016
        Me.cbBreakoutAdultMedical.UseVisualStyleBackColor = True
        '
        'btnAPITest
        '
        Me.btnAPITest.Location = New System.Drawing.Point(244, 99)
        Me.btnAPITest.Name = "btnAPITest"
        Me.btnAPITest.Size = New System.Drawing.Size(75, 23)
        Me.btnAPITest.TabIndex = 1015
        Me.btnAPITest.Text = "Test API"
        Me.btnAPITest.UseVisualStyleBackColor = True
        '
        'lblShopKey
        '
        Me.lblShopKey.AutoSize = True
        Me.lblShopKey.Location = New System.Drawing.Point(173, 73)
        Me.lblShopKey.Name = "lblShopKey"
        Me.lblShopKey.Size = New System.Drawing.Size(56, 15)
        Me.lblShopKey.TabIndex = 246
        Me.lblShopKey.Text = "Shop Key"
        '
        'cmbAdjustmentItem
        '
        Me.cmbAdjustmentItem.FormattingEnabled = True
        Me.cmbAdjustmentItem.Location = New System.Drawing.Point(0, 464)
        Me.cmbAdjustmentItem.Name = "cmbAdjustmentItem"
        Me.cmbAdjustmentItem.Size = New System.Drawing.Size(165, 23)
        Me.cmbAdjustmentItem.TabIndex = 140
        Me.cmbAdjustmentItem.Visible = False
        '
        'cmbSubtotalItem
        '
        Me.cmbSubtotalItem.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cmbSubtotalItem.FormattingEnabled = True
        Me.cmbSubtotalItem.Location = New System.Drawing.Point(11, 375)
        Me.cmbSubtotalItem.Name = "cmbSubtotalItem"
        Me.cmbSubtotalItem.Size = New System.Drawing.Size(165, 24)
        Me.cmbSubtotalItem.TabIndex = 155
        Me.cmbSubtotalItem.Visible = False
        '
        'lblSubtotalItem
        '
        Me.lblSubtotalItem.AutoSize = True
        Me.lblSubtotalItem.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSubtotalItem.Location = New System.Drawing.Point(8, 357)
        Me.lblSubtotalItem.Name = "lblSubtotalItem"
        Me.lblSubtotalItem.Size = New System.Drawing.Size(80, 15)
        Me.lblSubtotalItem.TabIndex = 31
        Me.lblSubtotalItem.Text = "Subtotal Item"
        Me.lblSubtotalItem.Visible = False
        '
        'txtShopKey
        '
        Me.txtShopKey.Location = New System.Drawing.Point(244, 70)
        Me.txtShopKey.Name = "txtShopKey"
        Me.txtShopKey.Size = New System.Drawing.Size(228, 23)
        Me.txtShopKey.TabIndex = 245
        '
        'lblAdjustmentItem
        '
        Me.lblAdjustmentItem.AutoSize = True
        Me.lblAdjustmentItem.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblAdjustmentItem.Location = New System.Drawing.Point(12, 446)
        Me.lblAdjustmentItem.Name = "lblAdjustmentItem"
        Me.lblAdjustmentItem.Size = New System.Drawing.Size(96, 15)
        Me.lblAdjustmentItem.TabIndex = 251
        Me.lblAdjustmentItem.Text = "Adjustment Item"
        Me.lblAdjustmentItem.Visible = False
        '
        'lblExciseInCOGS
        '
        Me.lblExciseInCOGS.AutoSize = True
        Me.lblExciseInCOGS.Location = New System.Drawing.Point(173, 131)
        Me.lblExciseInCOGS.Name = "lblExciseInCOGS"
        Me.lblExciseInCOGS.Size = New System.Drawing.Size(159, 15)
        Me.lblExciseInCOGS.TabIndex = 237
        Me.lblExciseInCOGS.Text = "Include Excise Tax in COGS?"
        '
        'cmbCreditItem
        '
        Me.cmbCreditItem.FormattingEnabled = True
        Me.cmbCreditItem.Location = New System.Drawing.Point(5, 418)
        Me.cmbCreditItem.Name = "cmbCreditItem"
        Me.cmbCreditItem.Size = New System.Drawing.Size(165, 23)
        Me.cmbCreditItem.TabIndex = 135
        Me.cmbCreditItem.Visible = False
        '
        'cbExciseInCOGS
        '
        Me.cbExciseInCOGS.AutoSize = True
        Me.cbExciseInCOGS.Location = New System.Drawing.Point(350, 133)
        Me.cbExciseInCOGS.Name = "cbExciseInCOGS"
        Me.cbExciseInCOGS.Size = New System.Drawing.Size(15, 14)
        Me.cbExciseInCOGS.TabIndex = 60
        Me.cbExciseInCOGS.UseVisualStyleBackColor = True
        '
        'lblCreditItem
        '
        Me.lblCreditItem.AutoSize = True
        Me.lblCreditItem.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCreditItem.Location = New System.Drawing.Point(24, 402)
        Me.lblCreditItem.Name = "lblCreditItem"
        Me.lblCreditItem.Size = New System.Drawing.Size(67, 15)
        Me.lblCreditItem.TabIndex = 249
        Me.lblCreditItem.Text = "Credit Item"
        Me.lblCreditItem.Visible = False
        '
        'tcEntity
        '
        Me.tcEntity.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tcEntity.Controls.Add(Me.tcEntitySalesReceipts)
        Me.tcEntity.Controls.Add(Me.tcEntityBills)
        Me.tcEntity.Controls.Add(Me.tcEntityCashDrop)
        Me.tcEntity.Controls.Add(Me.tcEntityInvAdjust)
        Me.tcEntity.Location = New System.Drawing.Point(172, 259)
        Me.tcEntity.Name = "tcEntity"
        Me.tcEntity.SelectedIndex = 0
        Me.tcEntity.Size = New System.Drawing.Size(610, 326)
        Me.tcEntity.TabIndex = 230
        '
        'tcEntitySalesReceipts
        '
        Me.tcEntitySalesReceipts.Controls.Add(Me.gbSalesReceipts)
        Me.tcEntitySalesReceipts.Location = New System.Drawing.Point(4, 24)
        Me.tcEntitySalesReceipts.Name = "tcEntitySalesReceipts"
        Me.tcEntitySalesReceipts.Padding = New System.Windows.Forms.Padding(3)
        Me.tcEntitySalesReceipts.Size = New System.Drawing.Size(602, 298)
        Me.tcEntitySalesReceipts.TabIndex = 0
        Me.tcEntitySalesReceipts.Text = "Sales Receipts"
        Me.tcEntitySalesReceipts.UseVisualStyleBackColor = True
        '
        'gbSalesReceipts
        '
        Me.gbSalesReceipts.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbSalesReceipts.Controls.Add(Me.cmbDeliveryDiscountItem)
        Me.gbSalesReceipts.Controls.Add(Me.lblDeliveryDiscount)
        Me.gbSalesReceipts.Controls.Add(Me.cmbTipsItem)
        Me.gbSalesReceipts.Controls.Add(Me.lblTips)
        Me.gbSalesReceipts.Controls.Add(Me.cmbAdjItem)
        Me.gbSalesReceipts.Controls.Add(Me.lblAdjItem)
        Me.gbSalesReceipts.Controls.Add(Me.lblSeparateTax)
        Me.gbSalesReceipts.Controls.Add(Me.cbSeparateTax)
        Me.gbSalesReceipts.Controls.Add(Me.cmbRoundUpItem)
        Me.gbSalesReceipts.Controls.Add(Me.lblRoundUpItem)
        Me.gbSalesReceipts.Controls.Add(Me.cbRoundUp)
        Me.gbSalesReceipts.Controls.Add(Me.lblRoundUp)
        Me.gbSalesReceipts.Controls.Add(Me.lnkMapProducts)
        Me.gbSalesReceipts.Controls.Add(Me.lblDeliveryFee)
        Me.gbSalesReceipts.Controls.Add(Me.cmbDeliveryFeesItem)
        Me.gbSalesReceipts.Controls.Add(Me.cmbCardFeesItem)
        Me.gbSalesReceipts.Controls.Add(Me.lblFeesItem)
        Me.gbSalesReceipts.Controls.Add(Me.lnkMapPayments)
        Me.gbSalesReceipts.Controls.Add(Me.lnkMapTaxes)
        Me.gbSalesReceipts.Controls.Add(Me.cmbReturnItem)
        Me.gbSalesReceipts.Controls.Add(Me.lblReturnItem)
        Me.gbSalesReceipts.Controls.Add(Me.lblShowReturns)
        Me.gbSalesReceipts.Controls.Add(Me.cbShowReturn)
        Me.gbSalesReceipts.Controls.Add(Me.cmbTotalSalesOffestItem)
        Me.gbSalesReceipts.Controls.Add(Me.lblTotalSalesOffsetItem)
        Me.gbSalesReceipts.Controls.Add(Me.cmbDiscountItem)
        Me.gbSalesReceipts.Controls.Add(Me.cmbSalesRecCustomer)
        Me.gbSalesReceipts.Controls.Add(Me.lblDiscountItem)
        Me.gbSalesReceipts.Controls.Add(Me.lblSalesRecCustomer)
        Me.gbSalesReceipts.Controls.Add(Me.dtReceiptLastProcessed)
        Me.gbSalesReceipts.Controls.Add(Me.lblReceiptLastProcessed)
        Me.gbSalesReceipts.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.gbSalesReceipts.Location = New System.Drawing.Point(6, 6)
        Me.gbSalesReceipts.Name = "gbSalesReceipts"
        Me.gbSalesReceipts.Size = New System.Drawing.Size(593, 292)
        Me.gbSalesReceipts.TabIndex = 225
        Me.gbSalesReceipts.TabStop = False
        Me.gbSalesReceipts.Text = "Sales Receipts"
        '
        'cmbDeliveryDiscountItem
        '
        Me.cmbDeliveryDiscountItem.FormattingEnabled = True
        Me.cmbDeliveryDiscountItem.Location = New System.Drawing.Point(119, 184)
        Me.cmbDeliveryDiscountItem.Name = "cmbDeliveryDiscountItem"
        Me.cmbDeliveryDiscountItem.Size = New System.Drawing.Size(166, 23)
        Me.cmbDeliveryDiscountItem.TabIndex = 2151
        '
        'lblDeliveryDiscount
        '
        Me.lblDeliveryDiscount.AutoSize = True
        Me.lblDeliveryDiscount.ForeColor = System.Drawing.Color.Black
        Me.lblDeliveryDiscount.Location = New System.Drawing.Point(6, 187)
        Me.lblDeliveryDiscount.Name = "lblDeliveryDiscount"
        Me.lblDeliveryDiscount.Size = New System.Drawing.Size(104, 15)
        Me.lblDeliveryDiscount.TabIndex = 2150
        Me.lblDeliveryDiscount.Text = "Delivery Discount"
        '
        'cmbTipsItem
        '
        Me.cmbTipsItem.FormattingEnabled = True
        Me.cmbTipsItem.Location = New System.Drawing.Point(422, 146)
        Me.cmbTipsItem.Name = "cmbTipsItem"
        Me.cmbTipsItem.Size = New System.Drawing.Size(165, 23)
        Me.cmbTipsItem.TabIndex = 162
        '
        'lblTips
        '
        Me.lblTips.AutoSize = True
        Me.lblTips.ForeColor = System.Drawing.Color.Black
        Me.lblTips.Location = New System.Drawing.Point(301, 151)
        Me.lblTips.Name = "lblTips"
        Me.lblTips.Size = New System.Drawing.Size(57, 15)
        Me.lblTips.TabIndex = 2149
        Me.lblTips.Text = "Tips Item"
        '
        'cmbAdjItem
        '
        Me.cmbAdjItem.FormattingEnabled = True
        Me.cmbAdjItem.Location = New System.Drawing.Point(120, 146)
        Me.cmbAdjItem.Name = "cmbAdjItem"
        Me.cmbAdjItem.Size = New System.Drawing.Size(165, 23)
        Me.cmbAdjItem.TabIndex = 2147
        '
        'lblAdjItem
        '
        Me.lblAdjItem.AutoSize = True
        Me.lblAdjItem.ForeColor = System.Drawing.SystemColors.Desktop
        Me.lblAdjItem.Location = New System.Drawing.Point(8, 151)
        Me.lblAdjItem.Name = "lblAdjItem"
        Me.lblAdjItem.Size = New System.Drawing.Size(96, 15)
        Me.lblAdjItem.TabIndex = 2146
        Me.lblAdjItem.Text = "Adjustment Item"
        '
        'lblSeparateTax
        '
        Me.lblSeparateTax.AutoSize = True
        Me.lblSeparateTax.ForeColor = System.Drawing.Color.Black
        Me.lblSeparateTax.Location = New System.Drawing.Point(302, 53)
        Me.lblSeparateTax.Name = "lblSeparateTax"
        Me.lblSeparateTax.Size = New System.Drawing.Size(76, 15)
        Me.lblSeparateTax.TabIndex = 2145
        Me.lblSeparateTax.Text = "Separate Tax"
        '
        'cbSeparateTax
        '
        Me.cbSeparateTax.AutoSize = True
        Me.cbSeparateTax.Location = New System.Drawing.Point(422, 53)
        Me.cbSeparateTax.Name = "cbSeparateTax"
        Me.cbSeparateTax.Size = New System.Drawing.Size(15, 14)
        Me.cbSeparateTax.TabIndex = 2144
        Me.cbSeparateTax.UseVisualStyleBackColor = True
        '
        'cmbRoundUpItem
        '
        Me.cmbRoundUpItem.FormattingEnabled = True
        Me.cmbRoundUpItem.Location = New System.Drawing.Point(117, 250)
        Me.cmbRoundUpItem.Name = "cmbRoundUpItem"
        Me.cmbRoundUpItem.Size = New System.Drawing.Size(168, 23)
        Me.cmbRoundUpItem.TabIndex = 2143
        Me.cmbRoundUpItem.Visible = False
        '
        'lblRoundUpItem
        '
        Me.lblRoundUpItem.AutoSize = True
        Me.lblRoundUpItem.ForeColor = System.Drawing.Color.Black
        Me.lblRoundUpItem.Location = New System.Drawing.Point(9, 253)
        Me.lblRoundUpItem.Name = "lblRoundUpItem"
        Me.lblRoundUpItem.Size = New System.Drawing.Size(69, 15)
        Me.lblRoundUpItem.TabIndex = 2142
        Me.lblRoundUpItem.Text = "Round Item"
        Me.lblRoundUpItem.Visible = False
        '
        'cbRoundUp
        '
        Me.cbRoundUp.AutoSize = True
        Me.cbRoundUp.ForeColor = System.Drawing.Color.Black
        Me.cbRoundUp.Location = New System.Drawing.Point(120, 218)
        Me.cbRoundUp.Name = "cbRoundUp"
        Me.cbRoundUp.Size = New System.Drawing.Size(15, 14)
        Me.cbRoundUp.TabIndex = 2140
        Me.cbRoundUp.UseVisualStyleBackColor = True
        '
        'lblRoundUp
        '
        Me.lblRoundUp.AutoSize = True
        Me.lblRoundUp.ForeColor = System.Drawing.Color.Black
        Me.lblRoundUp.Location = New System.Drawing.Point(10, 217)
        Me.lblRoundUp.Name = "lblRoundUp"
        Me.lblRoundUp.Size = New System.Drawing.Size(42, 15)
        Me.lblRoundUp.TabIndex = 2139
        Me.lblRoundUp.Text = "Round"
        '
        'lnkMapProducts
        '
        Me.lnkMapProducts.AutoSize = True
        Me.lnkMapProducts.Location = New System.Drawing.Point(9, 52)
        Me.lnkMapProducts.Name = "lnkMapProducts"
        Me.lnkMapProducts.Size = New System.Drawing.Size(56, 15)
        Me.lnkMapProducts.TabIndex = 2138
        Me.lnkMapProducts.TabStop = True
        Me.lnkMapProducts.Text = "Products"
        '
        'lblDeliveryFee
        '
        Me.lblDeliveryFee.AutoSize = True
        Me.lblDeliveryFee.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDeliveryFee.Location = New System.Drawing.Point(9, 82)
        Me.lblDeliveryFee.Name = "lblDeliveryFee"
        Me.lblDeliveryFee.Size = New System.Drawing.Size(100, 15)
        Me.lblDeliveryFee.TabIndex = 427
        Me.lblDeliveryFee.Text = "Delivery Fee Item"
        '
        'cmbDeliveryFeesItem
        '
        Me.cmbDeliveryFeesItem.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cmbDeliveryFeesItem.FormattingEnabled = True
        Me.cmbDeliveryFeesItem.Location = New System.Drawing.Point(120, 79)
        Me.cmbDeliveryFeesItem.Name = "cmbDeliveryFeesItem"
        Me.cmbDeliveryFeesItem.Size = New System.Drawing.Size(165, 24)
        Me.cmbDeliveryFeesItem.TabIndex = 426
        '
        'cmbCardFeesItem
        '
        Me.cmbCardFeesItem.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cmbCardFeesItem.FormattingEnabled = True
        Me.cmbCardFeesItem.Location = New System.Drawing.Point(120, 111)
        Me.cmbCardFeesItem.Name = "cmbCardFeesItem"
        Me.cmbCardFeesItem.Size = New System.Drawing.Size(165, 24)
        Me.cmbCardFeesItem.TabIndex = 130
        '
        'lblFeesItem
        '
        Me.lblFeesItem.AutoSize = True
        Me.lblFeesItem.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblFeesItem.Location = New System.Drawing.Point(9, 114)
        Me.lblFeesItem.Name = "lblFeesItem"
        Me.lblFeesItem.Size = New System.Drawing.Size(81, 15)
        Me.lblFeesItem.TabIndex = 247
        Me.lblFeesItem.Text = "Card Fee Item"
        '
        'lnkMapPayments
        '
        Me.lnkMapPayments.AutoSize = True
        Me.lnkMapPayments.Location = New System.Drawing.Point(97, 52)
        Me.lnkMapPayments.Name = "lnkMapPayments"
        Me.lnkMapPayments.Size = New System.Drawing.Size(87, 15)
        Me.lnkMapPayments.TabIndex = 165
        Me.lnkMapPayments.TabStop = True
        Me.lnkMapPayments.Text = "Payment Items"
        '
        'lnkMapTaxes
        '
        Me.lnkMapTaxes.AutoSize = True
        Me.lnkMapTaxes.Location = New System.Drawing.Point(224, 52)
        Me.lnkMapTaxes.Name = "lnkMapTaxes"
        Me.lnkMapTaxes.Size = New System.Drawing.Size(58, 15)
        Me.lnkMapTaxes.TabIndex = 170
        Me.lnkMapTaxes.TabStop = True
        Me.lnkMapTaxes.Text = "Tax Items"
        '
        'cmbReturnItem
        '
        Me.cmbReturnItem.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cmbReturnItem.FormattingEnabled = True
        Me.cmbReturnItem.Location = New System.Drawing.Point(422, 214)
        Me.cmbReturnItem.Name = "cmbReturnItem"
        Me.cmbReturnItem.Size = New System.Drawing.Size(165, 24)
        Me.cmbReturnItem.TabIndex = 180
        Me.cmbReturnItem.Visible = False
        '
        'lblReturnItem
        '
        Me.lblReturnItem.AutoSize = True
        Me.lblReturnItem.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblReturnItem.Location = New System.Drawing.Point(301, 217)
        Me.lblReturnItem.Name = "lblReturnItem"
        Me.lblReturnItem.Size = New System.Drawing.Size(76, 15)
        Me.lblReturnItem.TabIndex = 245
        Me.lblReturnItem.Text = "Returns Item"
        Me.lblReturnItem.Visible = False
        '
        'lblShowReturns
        '
        Me.lblShowReturns.AutoSize = True
        Me.lblShowReturns.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblShowReturns.Location = New System.Drawing.Point(301, 184)
        Me.lblShowReturns.Name = "lblShowReturns"
        Me.lblShowReturns.Size = New System.Drawing.Size(81, 15)
        Me.lblShowReturns.TabIndex = 244
        Me.lblShowReturns.Text = "Show Returns"
        '
        'cbShowReturn
        '
        Me.cbShowReturn.AutoSize = True
        Me.cbShowReturn.Location = New System.Drawing.Point(422, 184)
        Me.cbShowReturn.Name = "cbShowReturn"
        Me.cbShowReturn.Size = New System.Drawing.Size(15, 14)
        Me.cbShowReturn.TabIndex = 175
        Me.cbShowReturn.UseVisualStyleBackColor = True
        '
        'cmbTotalSalesOffestItem
        '
        Me.cmbTotalSalesOffestItem.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cmbTotalSalesOffestItem.FormattingEnabled = True
        Me.cmbTotalSalesOffestItem.Location = New System.Drawing.Point(422, 110)
        Me.cmbTotalSalesOffestItem.Name = "cmbTotalSalesOffestItem"
        Me.cmbTotalSalesOffestItem.Size = New System.Drawing.Size(165, 24)
        Me.cmbTotalSalesOffestItem.TabIndex = 160
        '
        'lblTotalSalesOffsetItem
        '
        Me.lblTotalSalesOffsetItem.AutoSize = True
        Me.lblTotalSalesOffsetItem.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTotalSalesOffsetItem.Location = New System.Drawing.Point(301, 114)
        Me.lblTotalSalesOffsetItem.Name = "lblTotalSalesOffsetItem"
        Me.lblTotalSalesOffsetItem.Size = New System.Drawing.Size(118, 15)
        Me.lblTotalSalesOffsetItem.TabIndex = 178
        Me.lblTotalSalesOffsetItem.Text = "Tot Sales Offset Item"
        '
        'cmbDiscountItem
        '
        Me.cmbDiscountItem.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cmbDiscountItem.FormattingEnabled = True
        Me.cmbDiscountItem.Location = New System.Drawing.Point(422, 78)
        Me.cmbDiscountItem.Name = "cmbDiscountItem"
        Me.cmbDiscountItem.Size = New System.Drawing.Size(165, 24)
        Me.cmbDiscountItem.TabIndex = 150
        '
        'cmbSalesRecCustomer
        '
        Me.cmbSalesRecCustomer.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cmbSalesRecCustomer.FormattingEnabled = True
        Me.cmbSalesRecCustomer.Location = New System.Drawing.Point(120, 20)
        Me.cmbSalesRecCustomer.Name = "cmbSalesRecCustomer"
        Me.cmbSalesRecCustomer.Size = New System.Drawing.Size(165, 24)
        Me.cmbSalesRecCustomer.TabIndex = 110
        '
        'lblDiscountItem
        '
        Me.lblDiscountItem.AutoSize = True
        Me.lblDiscountItem.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDiscountItem.Location = New System.Drawing.Point(302, 81)
        Me.lblDiscountItem.Name = "lblDiscountItem"
        Me.lblDiscountItem.Size = New System.Drawing.Size(83, 15)
        Me.lblDiscountItem.TabIndex = 241
        Me.lblDiscountItem.Text = "Discount Item"
        '
        'lblSalesRecCustomer
        '
        Me.lblSalesRecCustomer.AutoSize = True
        Me.lblSalesRecCustomer.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSalesRecCustomer.Location = New System.Drawing.Point(8, 23)
        Me.lblSalesRecCustomer.Name = "lblSalesRecCustomer"
        Me.lblSalesRecCustomer.Size = New System.Drawing.Size(102, 15)
        Me.lblSalesRecCustomer.TabIndex = 15
        Me.lblSalesRecCustomer.Text = "Receipt Customer"
        '
        'dtReceiptLastProcessed
        '
        Me.dtReceiptLastProcessed.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtReceiptLastProcessed.Location = New System.Drawing.Point(422, 20)
        Me.dtReceiptLastProcessed.MinDate = New Date(2018, 1, 1, 0, 0, 0, 0)
        Me.dtReceiptLastProcessed.Name = "dtReceiptLastProcessed"
        Me.dtReceiptLastProcessed.Size = New System.Drawing.Size(165, 23)
        Me.dtReceiptLastProcessed.TabIndex = 115
        '
        'lblReceiptLastProcessed
        '
        Me.lblReceiptLastProcessed.AutoSize = True
        Me.lblReceiptLastProcessed.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblReceiptLastProcessed.Location = New System.Drawing.Point(301, 23)
        Me.lblReceiptLastProcessed.Name = "lblReceiptLastProcessed"
        Me.lblReceiptLastProcessed.Size = New System.Drawing.Size(106, 15)
        Me.lblReceiptLastProcessed.TabIndex = 7
        Me.lblReceiptLastProcessed.Text = "Receipt Processed"
        '
        'tcEntityBills
        '
        Me.tcEntityBills.Controls.Add(Me.gbBills)
        Me.tcEntityBills.Location = New System.Drawing.Point(4, 24)
        Me.tcEntityBills.Name = "tcEntityBills"
        Me.tcEntityBills.Padding = New System.Windows.Forms.Padding(3)
        Me.tcEntityBills.Size = New System.Drawing.Size(602, 298)
        Me.tcEntityBills.TabIndex = 1
        Me.tcEntityBills.Text = "Bills"
        Me.tcEntityBills.UseVisualStyleBackColor = True
        '
        'gbBills
        '
        Me.gbBills.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbBills.Controls.Add(Me.cmbBillDate)
        Me.gbBills.Controls.Add(Me.lblBillDate)
        Me.gbBills.Controls.Add(Me.cbAlwaysUsePONo)
        Me.gbBills.Controls.Add(Me.LnkMapInvAssetAccts)
        Me.gbBills.Controls.Add(Me.cmbBillFeesAccount)
        Me.gbBills.Controls.Add(Me.lblFees)
        Me.gbBills.Controls.Add(Me.cmbBillExciseCOGSAccount)
        Me.gbBills.Controls.Add(Me.lblExciseCOGSAccount)
        Me.gbBills.Controls.Add(Me.cmbBillAPAccount)
        Me.gbBills.Controls.Add(Me.lblBillAPAccount)
        Me.gbBills.Controls.Add(Me.lblBillLastProcessed)
        Me.gbBills.Controls.Add(Me.dtBillLastProcessed)
        Me.gbBills.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.gbBills.Location = New System.Drawing.Point(6, 6)
        Me.gbBills.Name = "gbBills"
        Me.gbBills.Size = New System.Drawing.Size(593, 224)
        Me.gbBills.TabIndex = 226
        Me.gbBills.TabStop = False
        Me.gbBills.Text = "Bills and Bill Credits"
        '
        'cmbBillDate
        '
        Me.cmbBillDate.FormattingEnabled = True
        Me.cmbBillDate.Items.AddRange(New Object() {"<Not Selected>", "Create Date", "Delivery Date", "Completed Date"})
        Me.cmbBillDate.Location = New System.Drawing.Point(125, 122)
        Me.cmbBillDate.Name = "cmbBillDate"
        Me.cmbBillDate.Size = New System.Drawing.Size(121, 23)
        Me.cmbBillDate.TabIndex = 259
        '
        'lblBillDate
        '
        Me.lblBillDate.AutoSize = True
        Me.lblBillDate.ForeColor = System.Drawing.SystemColors.Desktop
        Me.lblBillDate.Location = New System.Drawing.Point(0, 125)
        Me.lblBillDate.Name = "lblBillDate"
        Me.lblBillDate.Size = New System.Drawing.Size(54, 15)
        Me.lblBillDate.TabIndex = 258
        Me.lblBillDate.Text = "Bill Date"
        '
        'cbAlwaysUsePONo
        '
        Me.cbAlwaysUsePONo.AutoSize = True
        Me.cbAlwaysUsePONo.ForeColor = System.Drawing.Color.Black
        Me.cbAlwaysUsePONo.Location = New System.Drawing.Point(422, 52)
        Me.cbAlwaysUsePONo.Name = "cbAlwaysUsePONo"
        Me.cbAlwaysUsePONo.Size = New System.Drawing.Size(129, 19)
        Me.cbAlwaysUsePONo.TabIndex = 256
        Me.cbAlwaysUsePONo.Text = "Always Use Po No?"
        Me.cbAlwaysUsePONo.UseVisualStyleBackColor = True
        '
        'LnkMapInvAssetAccts
        '
        Me.LnkMapInvAssetAccts.AutoSize = True
        Me.LnkMapInvAssetAccts.Location = New System.Drawing.Point(122, 155)
        Me.LnkMapInvAssetAccts.Name = "LnkMapInvAssetAccts"
        Me.LnkMapInvAssetAccts.Size = New System.Drawing.Size(172, 15)
        Me.LnkMapInvAssetAccts.TabIndex = 255
        Me.LnkMapInvAssetAccts.TabStop = True
        Me.LnkMapInvAssetAccts.Text = "Map Inventory Asset Accounts"
        '
        'cmbBillFeesAccount
        '
        Me.cmbBillFeesAccount.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cmbBillFeesAccount.FormattingEnabled = True
        Me.cmbBillFeesAccount.Location = New System.Drawing.Point(125, 88)
        Me.cmbBillFeesAccount.Name = "cmbBillFeesAccount"
        Me.cmbBillFeesAccount.Size = New System.Drawing.Size(265, 24)
        Me.cmbBillFeesAccount.TabIndex = 253
        '
        'lblFees
        '
        Me.lblFees.AutoSize = True
        Me.lblFees.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblFees.Location = New System.Drawing.Point(0, 91)
        Me.lblFees.Name = "lblFees"
        Me.lblFees.Size = New System.Drawing.Size(31, 15)
        Me.lblFees.TabIndex = 254
        Me.lblFees.Text = "Fees"
        '
        'cmbBillExciseCOGSAccount
        '
        Me.cmbBillExciseCOGSAccount.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cmbBillExciseCOGSAccount.FormattingEnabled = True
        Me.cmbBillExciseCOGSAccount.Location = New System.Drawing.Point(125, 54)
        Me.cmbBillExciseCOGSAccount.Name = "cmbBillExciseCOGSAccount"
        Me.cmbBillExciseCOGSAccount.Size = New System.Drawing.Size(265, 24)
        Me.cmbBillExciseCOGSAccount.TabIndex = 220
        '
        'lblExciseCOGSAccount
        '
        Me.lblExciseCOGSAccount.AutoSize = True
        Me.lblExciseCOGSAccount.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblExciseCOGSAccount.Location = New System.Drawing.Point(0, 57)
        Me.lblExciseCOGSAccount.Name = "lblExciseCOGSAccount"
        Me.lblExciseCOGSAccount.Size = New System.Drawing.Size(121, 15)
        Me.lblExciseCOGSAccount.TabIndex = 229
        Me.lblExciseCOGSAccount.Text = "Excise COGS Account"
        '
        'cmbBillAPAccount
        '
        Me.cmbBillAPAccount.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cmbBillAPAccount.FormattingEnabled = True
        Me.cmbBillAPAccount.Location = New System.Drawing.Point(125, 20)
        Me.cmbBillAPAccount.Name = "cmbBillAPAccount"
        Me.cmbBillAPAccount.Size = New System.Drawing.Size(165, 24)
        Me.cmbBillAPAccount.TabIndex = 210
        '
        'lblBillAPAccount
        '
        Me.lblBillAPAccount.AutoSize = True
        Me.lblBillAPAccount.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblBillAPAccount.Location = New System.Drawing.Point(0, 26)
        Me.lblBillAPAccount.Name = "lblBillAPAccount"
        Me.lblBillAPAccount.Size = New System.Drawing.Size(73, 15)
        Me.lblBillAPAccount.TabIndex = 225
        Me.lblBillAPAccount.Text = "A/P Account"
        '
        'lblBillLastProcessed
        '
        Me.lblBillLastProcessed.AutoSize = True
        Me.lblBillLastProcessed.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblBillLastProcessed.Location = New System.Drawing.Point(305, 23)
        Me.lblBillLastProcessed.Name = "lblBillLastProcessed"
        Me.lblBillLastProcessed.Size = New System.Drawing.Size(85, 15)
        Me.lblBillLastProcessed.TabIndex = 222
        Me.lblBillLastProcessed.Text = "Bill Processed"
        '
        'dtBillLastProcessed
        '
        Me.dtBillLastProcessed.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtBillLastProcessed.Location = New System.Drawing.Point(422, 20)
        Me.dtBillLastProcessed.MinDate = New Date(2018, 1, 1, 0, 0, 0, 0)
        Me.dtBillLastProcessed.Name = "dtBillLastProcessed"
        Me.dtBillLastProcessed.Size = New System.Drawing.Size(165, 23)
        Me.dtBillLastProcessed.TabIndex = 240
        '
        'tcEntityCashDrop
        '
        Me.tcEntityCashDrop.Controls.Add(Me.gbCashDrop)
        Me.tcEntityCashDrop.Location = New System.Drawing.Point(4, 22)
        Me.tcEntityCashDrop.Name = "tcEntityCashDrop"
        Me.tcEntityCashDrop.Size = New System.Drawing.Size(602, 300)
        Me.tcEntityCashDrop.TabIndex = 2
        Me.tcEntityCashDrop.Text = "Cash Drop"
        Me.tcEntityCashDrop.UseVisualStyleBackColor = True
        '
        'gbCashDrop
        '
        Me.gbCashDrop.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbCashDrop.Controls.Add(Me.cmbDropClearingAccount)
        Me.gbCashDrop.Controls.Add(Me.lblDropClearingAccount)
        Me.gbCashDrop.Controls.Add(Me.lblDropXref)
        Me.gbCashDrop.Controls.Add(Me.dgvDropXref)
        Me.gbCashDrop.Controls.Add(Me.lblDropLastProcessed)
        Me.gbCashDrop.Controls.Add(Me.dtDropLastProcessed)
        Me.gbCashDrop.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.gbCashDrop.Location = New System.Drawing.Point(6, 6)
        Me.gbCashDrop.Name = "gbCashDrop"
        Me.gbCashDrop.Size = New System.Drawing.Size(593, 344)
        Me.gbCashDrop.TabIndex = 227
        Me.gbCashDrop.TabStop = False
        Me.gbCashDrop.Text = "Cash Drop"
        '
        'cmbDropClearingAccount
        '
        Me.cmbDropClearingAccount.FormattingEnabled = True
        Me.cmbDropClearingAccount.Location = New System.Drawing.Point(125, 20)
        Me.cmbDropClearingAccount.Name = "cmbDropClearingAccount"
        Me.cmbDropClearingAccount.Size = New System.Drawing.Size(165, 23)
        Me.cmbDropClearingAccount.TabIndex = 310
        '
        'lblDropClearingAccount
        '
        Me.lblDropClearingAccount.AutoSize = True
        Me.lblDropClearingAccount.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDropClearingAccount.Location = New System.Drawing.Point(5, 23)
        Me.lblDropClearingAccount.Name = "lblDropClearingAccount"
        Me.lblDropClearingAccount.Size = New System.Drawing.Size(100, 15)
        Me.lblDropClearingAccount.TabIndex = 235
        Me.lblDropClearingAccount.Text = "Clearing Account"
        '
        'lblDropXref
        '
        Me.lblDropXref.AutoSize = True
        Me.lblDropXref.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDropXref.Location = New System.Drawing.Point(5, 53)
        Me.lblDropXref.Name = "lblDropXref"
        Me.lblDropXref.Size = New System.Drawing.Size(281, 15)
        Me.lblDropXref.TabIndex = 234
        Me.lblDropXref.Text = "Blaze To/From Account to QuickBooks G/L Account"
        '
        'dgvDropXref
        '
        Me.dgvDropXref.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.dgvDropXref.BackgroundColor = System.Drawing.SystemColors.ControlLight
        Me.dgvDropXref.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvDropXref.GridColor = System.Drawing.SystemColors.ActiveCaption
        Me.dgvDropXref.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.dgvDropXref.Location = New System.Drawing.Point(8, 71)
        Me.dgvDropXref.MultiSelect = False
        Me.dgvDropXref.Name = "dgvDropXref"
        Me.dgvDropXref.Size = New System.Drawing.Size(579, 177)
        Me.dgvDropXref.TabIndex = 330
        '
        'lblDropLastProcessed
        '
        Me.lblDropLastProcessed.AutoSize = True
        Me.lblDropLastProcessed.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDropLastProcessed.Location = New System.Drawing.Point(305, 23)
        Me.lblDropLastProcessed.Name = "lblDropLastProcessed"
        Me.lblDropLastProcessed.Size = New System.Drawing.Size(93, 15)
        Me.lblDropLastProcessed.TabIndex = 232
        Me.lblDropLastProcessed.Text = "Drop Processed"
        '
        'dtDropLastProcessed
        '
        Me.dtDropLastProcessed.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtDropLastProcessed.Location = New System.Drawing.Point(422, 20)
        Me.dtDropLastProcessed.MinDate = New Date(2018, 1, 1, 0, 0, 0, 0)
        Me.dtDropLastProcessed.Name = "dtDropLastProcessed"
        Me.dtDropLastProcessed.Size = New System.Drawing.Size(165, 23)
        Me.dtDropLastProcessed.TabIndex = 320
        '
        'tcEntityInvAdjust
        '
        Me.tcEntityInvAdjust.Controls.Add(Me.cbInvAdjust)
        Me.tcEntityInvAdjust.Location = New System.Drawing.Point(4, 22)
        Me.tcEntityInvAdjust.Name = "tcEntityInvAdjust"
        Me.tcEntityInvAdjust.Size = New System.Drawing.Size(602, 300)
        Me.tcEntityInvAdjust.TabIndex = 3
        Me.tcEntityInvAdjust.Text = "Inv Adjust"
        Me.tcEntityInvAdjust.UseVisualStyleBackColor = True
        '
        'cbInvAdjust
        '
        Me.cbInvAdjust.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbInvAdjust.Controls.Add(Me.cmbInvAdjustCOGSAccount)
        Me.cbInvAdjust.Controls.Add(Me.lblInvAdjustCOGSAccount)
        Me.cbInvAdjust.Controls.Add(Me.cmbInvAdjustInvAssetAccount)
        Me.cbInvAdjust.Controls.Add(Me.lblInvAdjustInvAssetAccount)
        Me.cbInvAdjust.Controls.Add(Me.lblInvAdjustXref)
        Me.cbInvAdjust.Controls.Add(Me.dgvInvAdjustXref)
        Me.cbInvAdjust.Controls.Add(Me.lblInvAdjustProcessed)
        Me.cbInvAdjust.Controls.Add(Me.dtInvAdjustProcessed)
        Me.cbInvAdjust.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.cbInvAdjust.Location = New System.Drawing.Point(6, 6)
        Me.cbInvAdjust.Name = "cbInvAdjust"
        Me.cbInvAdjust.Size = New System.Drawing.Size(593, 352)
        Me.cbInvAdjust.TabIndex = 228
        Me.cbInvAdjust.TabStop = False
        Me.cbInvAdjust.Text = "Inventory Adjustments"
        '
        'cmbInvAdjustCOGSAccount
        '
        Me.cmbInvAdjustCOGSAccount.FormattingEnabled = True
        Me.cmbInvAdjustCOGSAccount.Location = New System.Drawing.Point(125, 50)
        Me.cmbInvAdjustCOGSAccount.Name = "cmbInvAdjustCOGSAccount"
        Me.cmbInvAdjustCOGSAccount.Size = New System.Drawing.Size(165, 23)
        Me.cmbInvAdjustCOGSAccount.TabIndex = 420
        '
        'lblInvAdjustCOGSAccount
        '
        Me.lblInvAdjustCOGSAccount.AutoSize = True
        Me.lblInvAdjustCOGSAccount.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblInvAdjustCOGSAccount.Location = New System.Drawing.Point(5, 53)
        Me.lblInvAdjustCOGSAccount.Name = "lblInvAdjustCOGSAccount"
        Me.lblInvAdjustCOGSAccount.Size = New System.Drawing.Size(84, 15)
        Me.lblInvAdjustCOGSAccount.TabIndex = 237
        Me.lblInvAdjustCOGSAccount.Text = "COGS Account"
        '
        'cmbInvAdjustInvAssetAccount
        '
        Me.cmbInvAdjustInvAssetAccount.FormattingEnabled = True
        Me.cmbInvAdjustInvAssetAccount.Location = New System.Drawing.Point(125, 20)
        Me.cmbInvAdjustInvAssetAccount.Name = "cmbInvAdjustInvAssetAccount"
        Me.cmbInvAdjustInvAssetAccount.Size = New System.Drawing.Size(165, 23)
        Me.cmbInvAdjustInvAssetAccount.TabIndex = 410
        '
        'lblInvAdjustInvAssetAccount
        '
        Me.lblInvAdjustInvAssetAccount.AutoSize = True
        Me.lblInvAdjustInvAssetAccount.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblInvAdjustInvAssetAccount.Location = New System.Drawing.Point(5, 23)
        Me.lblInvAdjustInvAssetAccount.Name = "lblInvAdjustInvAssetAccount"
        Me.lblInvAdjustInvAssetAccount.Size = New System.Drawing.Size(103, 15)
        Me.lblInvAdjustInvAssetAccount.TabIndex = 235
        Me.lblInvAdjustInvAssetAccount.Text = "Inv Asset Account"
        '
        'lblInvAdjustXref
        '
        Me.lblInvAdjustXref.AutoSize = True
        Me.lblInvAdjustXref.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblInvAdjustXref.Location = New System.Drawing.Point(5, 83)
        Me.lblInvAdjustXref.Name = "lblInvAdjustXref"
        Me.lblInvAdjustXref.Size = New System.Drawing.Size(279, 15)
        Me.lblInvAdjustXref.TabIndex = 234
        Me.lblInvAdjustXref.Text = "Blaze Adjust Reason to QuickBooks COGS Account"
        '
        'dgvInvAdjustXref
        '
        Me.dgvInvAdjustXref.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.dgvInvAdjustXref.BackgroundColor = System.Drawing.SystemColors.ControlLight
        Me.dgvInvAdjustXref.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvInvAdjustXref.GridColor = System.Drawing.SystemColors.ActiveCaption
        Me.dgvInvAdjustXref.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.dgvInvAdjustXref.Location = New System.Drawing.Point(8, 101)
        Me.dgvInvAdjustXref.MultiSelect = False
        Me.dgvInvAdjustXref.Name = "dgvInvAdjustXref"
        Me.dgvInvAdjustXref.Size = New System.Drawing.Size(579, 147)
        Me.dgvInvAdjustXref.TabIndex = 440
        '
        'lblInvAdjustProcessed
        '
        Me.lblInvAdjustProcessed.AutoSize = True
        Me.lblInvAdjustProcessed.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblInvAdjustProcessed.Location = New System.Drawing.Point(305, 23)
        Me.lblInvAdjustProcessed.Name = "lblInvAdjustProcessed"
        Me.lblInvAdjustProcessed.Size = New System.Drawing.Size(83, 15)
        Me.lblInvAdjustProcessed.TabIndex = 232
        Me.lblInvAdjustProcessed.Text = "Inv Processed"
        '
        'dtInvAdjustProcessed
        '
        Me.dtInvAdjustProcessed.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtInvAdjustProcessed.Location = New System.Drawing.Point(422, 20)
        Me.dtInvAdjustProcessed.MinDate = New Date(2018, 1, 1, 0, 0, 0, 0)
        Me.dtInvAdjustProcessed.Name = "dtInvAdjustProcessed"
        Me.dtInvAdjustProcessed.Size = New System.Drawing.Size(165, 23)
        Me.dtInvAdjustProcessed.TabIndex = 430
        '
        'cmbQBClass
        '
        Me.cmbQBClass.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cmbQBClass.FormattingEnabled = True
        Me.cmbQBClass.Location = New System.Drawing.Point(604, 66)
        Me.cmbQBClass.Name = "cmbQBClass"
        Me.cmbQBClass.Size = New System.Drawing.Size(165, 24)
        Me.cmbQBClass.TabIndex = 40
        '
        'lblQBClass
        '
        Me.lblQBClass.AutoSize = True
        Me.lblQBClass.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblQBClass.Location = New System.Drawing.Point(484, 69)
        Me.lblQBClass.Name = "lblQBClass"
        Me.lblQBClass.Size = New System.Drawing.Size(105, 15)
        Me.lblQBClass.TabIndex = 228
        Me.lblQBClass.Text = "QuickBooks Class"
        '
        'lblEntityID
        '
        Me.lblEntityID.AutoSize = True
        Me.lblEntityID.Location = New System.Drawing.Point(294, 7)
        Me.lblEntityID.Name = "lblEntityID"
        Me.lblEntityID.Size = New System.Drawing.Size(43, 15)
        Me.lblEntityID.TabIndex = 14
        Me.lblEntityID.Text = "Label1"
        Me.lblEntityID.Visible = False
        '
        'btnEntityClear
        '
        Me.btnEntityClear.Location = New System.Drawing.Point(180, 3)
        Me.btnEntityClear.Name = "btnEntityClear"
        Me.btnEntityClear.Size = New System.Drawing.Size(64, 23)
        Me.btnEntityClear.TabIndex = 220
        Me.btnEntityClear.Text = "Clear"
        Me.btnEntityClear.UseVisualStyleBackColor = True
        '
        'cmbEntityQBFile
        '
        Me.cmbEntityQBFile.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cmbEntityQBFile.FormattingEnabled = True
        Me.cmbEntityQBFile.Location = New System.Drawing.Point(604, 35)
        Me.cmbEntityQBFile.Name = "cmbEntityQBFile"
        Me.cmbEntityQBFile.Size = New System.Drawing.Size(165, 24)
        Me.cmbEntityQBFile.TabIndex = 30
        '
        'txtEntityName
        '
        Me.txtEntityName.Location = New System.Drawing.Point(244, 36)
        Me.txtEntityName.Name = "txtEntityName"
        Me.txtEntityName.Size = New System.Drawing.Size(228, 23)
        Me.txtEntityName.TabIndex = 10
        '
        'lblEntityQBFile
        '
        Me.lblEntityQBFile.AutoSize = True
        Me.lblEntityQBFile.Location = New System.Drawing.Point(484, 38)
        Me.lblEntityQBFile.Name = "lblEntityQBFile"
        Me.lblEntityQBFile.Size = New System.Drawing.Size(95, 15)
        Me.lblEntityQBFile.TabIndex = 7
        Me.lblEntityQBFile.Text = "QuickBooks File"
        '
        'lblEntityName
        '
        Me.lblEntityName.AutoSize = True
        Me.lblEntityName.Location = New System.Drawing.Point(177, 39)
        Me.lblEntityName.Name = "lblEntityName"
        Me.lblEntityName.Size = New System.Drawing.Size(38, 15)
        Me.lblEntityName.TabIndex = 5
        Me.lblEntityName.Text = "Name"
        '
        'btnEntityDelete
        '
        Me.btnEntityDelete.Location = New System.Drawing.Point(100, 3)
        Me.btnEntityDelete.Name = "btnEntityDelete"
        Me.btnEntityDelete.Size = New System.Drawing.Size(64, 23)
        Me.btnEntityDelete.TabIndex = 210
        Me.btnEntityDelete.Text = "Remove"
        Me.btnEntityDelete.UseVisualStyleBackColor = True
        '
        'btnEntityAddUpdate
        '
        Me.btnEntityAddUpdate.Location = New System.Drawing.Point(12, 3)
        Me.btnEntityAddUpdate.Name = "btnEntityAddUpdate"
        Me.btnEntityAddUpdate.Size = New System.Drawing.Size(64, 23)
        Me.btnEntityAddUpdate.TabIndex = 200
        Me.btnEntityAddUpdate.Text = "Add"
        Me.btnEntityAddUpdate.UseVisualStyleBackColor = True
        '
        'lblShowDiscount
        '
        Me.lblShowDiscount.AutoSize = True
        Me.lblShowDiscount.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblShowDiscount.Location = New System.Drawing.Point(487, 131)
        Me.lblShowDiscount.Name = "lblShowDiscount"
        Me.lblShowDiscount.Size = New System.Drawing.Size(228, 15)
        Me.lblShowDiscount.TabIndex = 239
        Me.lblShowDiscount.Text = "Group Line Discount with Sales Amount?"
        '
        'cbShowDiscount
        '
        Me.cbShowDiscount.AutoSize = True
        Me.cbShowDiscount.Location = New System.Drawing.Point(754, 132)
        Me.cbShowDiscount.Name = "cbShowDiscount"
        Me.cbShowDiscount.Size = New System.Drawing.Size(15, 14)
        Me.cbShowDiscount.TabIndex = 62
        Me.cbShowDiscount.UseVisualStyleBackColor = True
        '
        'lbEntity
        '
        Me.lbEntity.FormattingEnabled = True
        Me.lbEntity.ItemHeight = 15
        Me.lbEntity.Location = New System.Drawing.Point(12, 36)
        Me.lbEntity.Name = "lbEntity"
        Me.lbEntity.Size = New System.Drawing.Size(152, 244)
        Me.lbEntity.TabIndex = 0
        Me.lbEntity.TabStop = False
        '
        'lblDepositToAcct
        '
        Me.lblDepositToAcct.AutoSize = True
        Me.lblDepositToAcct.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDepositToAcct.Location = New System.Drawing.Point(12, 283)
        Me.lblDepositToAcct.Name = "lblDepositToAcct"
        Me.lblDepositToAcct.Size = New System.Drawing.Size(111, 15)
        Me.lblDepositToAcct.TabIndex = 17
        Me.lblDepositToAcct.Text = "Deposit To Account"
        Me.lblDepositToAcct.Visible = False
        '
        'cmbDepositToAcct
        '
        Me.cmbDepositToAcct.FormattingEnabled = True
        Me.cmbDepositToAcct.Location = New System.Drawing.Point(5, 304)
        Me.cmbDepositToAcct.Name = "cmbDepositToAcct"
        Me.cmbDepositToAcct.Size = New System.Drawing.Size(165, 23)
        Me.cmbDepositToAcct.TabIndex = 120
        Me.cmbDepositToAcct.Visible = False
        '
        'cmbLoyaltyItem
        '
        Me.cmbLoyaltyItem.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cmbLoyaltyItem.FormattingEnabled = True
        Me.cmbLoyaltyItem.Location = New System.Drawing.Point(478, 639)
        Me.cmbLoyaltyItem.Name = "cmbLoyaltyItem"
        Me.cmbLoyaltyItem.Size = New System.Drawing.Size(165, 24)
        Me.cmbLoyaltyItem.TabIndex = 125
        Me.cmbLoyaltyItem.Visible = False
        '
        'lblLoyaltyItem
        '
        Me.lblLoyaltyItem.AutoSize = True
        Me.lblLoyaltyItem.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLoyaltyItem.Location = New System.Drawing.Point(399, 642)
        Me.lblLoyaltyItem.Name = "lblLoyaltyItem"
        Me.lblLoyaltyItem.Size = New System.Drawing.Size(73, 15)
        Me.lblLoyaltyItem.TabIndex = 253
        Me.lblLoyaltyItem.Text = "Loyalty Item"
        Me.lblLoyaltyItem.Visible = False
        '
        'lblSummarySalesCOGS
        '
        Me.lblSummarySalesCOGS.AutoSize = True
        Me.lblSummarySalesCOGS.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSummarySalesCOGS.Location = New System.Drawing.Point(180, 625)
        Me.lblSummarySalesCOGS.Name = "lblSummarySalesCOGS"
        Me.lblSummarySalesCOGS.Size = New System.Drawing.Size(201, 15)
        Me.lblSummarySalesCOGS.TabIndex = 241
        Me.lblSummarySalesCOGS.Text = "Group Sales COGS by Product Type?"
        Me.lblSummarySalesCOGS.Visible = False
        '
        'cbDetailSalesCOGS
        '
        Me.cbDetailSalesCOGS.AutoSize = True
        Me.cbDetailSalesCOGS.Location = New System.Drawing.Point(257, 649)
        Me.cbDetailSalesCOGS.Name = "cbDetailSalesCOGS"
        Me.cbDetailSalesCOGS.Size = New System.Drawing.Size(15, 14)
        Me.cbDetailSalesCOGS.TabIndex = 63
        Me.cbDetailSalesCOGS.UseVisualStyleBackColor = True
        Me.cbDetailSalesCOGS.Visible = False
        '
        'btnExit
        '
        Me.btnExit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnExit.Location = New System.Drawing.Point(897, 659)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(87, 27)
        Me.btnExit.TabIndex = 103
        Me.btnExit.Text = "Exit"
        Me.btnExit.UseVisualStyleBackColor = True
        '
        'lblStatus
        '
        Me.lblStatus.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblStatus.AutoSize = True
        Me.lblStatus.Location = New System.Drawing.Point(15, 630)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(41, 15)
        Me.lblStatus.TabIndex = 6
        Me.lblStatus.Text = "Status"
        '
        'lblQBFileStatus
        '
        Me.lblQBFileStatus.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblQBFileStatus.AutoSize = True
        Me.lblQBFileStatus.Location = New System.Drawing.Point(15, 606)
        Me.lblQBFileStatus.Name = "lblQBFileStatus"
        Me.lblQBFileStatus.Size = New System.Drawing.Size(86, 15)
        Me.lblQBFileStatus.TabIndex = 104
        Me.lblQBFileStatus.Text = "Not Connected"
        '
        'AppSettingsTree
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.ClientSize = New System.Drawing.Size(999, 694)
        Me.Controls.Add(Me.lblQBFileStatus)
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.btnExit)
        Me.Controls.Add(Me.scSettings)
        Me.Controls.Add(Me.lblSummarySalesCOGS)
        Me.Controls.Add(Me.cbDetailSalesCOGS)
        Me.Controls.Add(Me.lblLoyaltyItem)
        Me.Controls.Add(Me.cmbLoyaltyItem)
        Me.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "AppSettingsTree"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Blaze To QuickBooks Settings"
        Me.scSettings.Panel1.ResumeLayout(False)
        Me.scSettings.Panel2.ResumeLayout(False)
        CType(Me.scSettings, System.ComponentModel.ISupportInitialize).EndInit()
        Me.scSettings.ResumeLayout(False)
        Me.panSharedFolder.ResumeLayout(False)
        Me.panSharedFolder.PerformLayout()
        Me.PanQBFiles.ResumeLayout(False)
        Me.PanQBFiles.PerformLayout()
        Me.panEntity.ResumeLayout(False)
        Me.panEntity.PerformLayout()
        Me.tcEntity.ResumeLayout(False)
        Me.tcEntitySalesReceipts.ResumeLayout(False)
        Me.gbSalesReceipts.ResumeLayout(False)
        Me.gbSalesReceipts.PerformLayout()
        Me.tcEntityBills.ResumeLayout(False)
        Me.gbBills.ResumeLayout(False)
        Me.gbBills.PerformLayout()
        Me.tcEntityCashDrop.ResumeLayout(False)
        Me.gbCashDrop.ResumeLayout(False)
        Me.gbCashDrop.PerformLayout()
        CType(Me.dgvDropXref, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tcEntityInvAdjust.ResumeLayout(False)
        Me.cbInvAdjust.ResumeLayout(False)
        Me.cbInvAdjust.PerformLayout()
        CType(Me.dgvInvAdjustXref, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents scSettings As SplitContainer
    Friend WithEvents tvSettings As TreeView
    Friend WithEvents btnExit As Button
    Friend WithEvents btnSave As Button
    Friend WithEvents lblStatus As Label
    Friend WithEvents panEntity As Panel
    Friend WithEvents panSharedFolder As Panel
    Friend WithEvents btnBrowseSharedFolder As Button
    Friend WithEvents txtSharedFolder As TextBox
    Friend WithEvents lblSharedFolder As Label
    Friend WithEvents btnEntityDelete As Button
    Friend WithEvents btnEntityAddUpdate As Button
    Friend WithEvents cmbEntityQBFile As ComboBox
    Friend WithEvents txtEntityName As TextBox
    Friend WithEvents lblEntityQBFile As Label
    Friend WithEvents lblEntityName As Label
    Friend WithEvents btnEntityClear As Button
    Friend WithEvents lblEntityID As Label
    Friend WithEvents cmbDepositToAcct As ComboBox
    Friend WithEvents lblDepositToAcct As Label
    Friend WithEvents txtLogRetention As TextBox
    Friend WithEvents lblLogRetention As Label
    Friend WithEvents lblQBFileStatus As Label
    Friend WithEvents dtBillLastProcessed As DateTimePicker
    Friend WithEvents lblBillLastProcessed As Label
    Friend WithEvents gbBills As GroupBox
    Friend WithEvents cmbBillAPAccount As ComboBox
    Friend WithEvents lblBillAPAccount As Label
    Friend WithEvents cmbBillExciseCOGSAccount As ComboBox
    Friend WithEvents lblExciseCOGSAccount As Label
    Friend WithEvents gbCashDrop As GroupBox
    Friend WithEvents lblDropLastProcessed As Label
    Friend WithEvents dtDropLastProcessed As DateTimePicker
    Friend WithEvents cmbQBClass As ComboBox
    Friend WithEvents lblQBClass As Label
    Friend WithEvents cmbBillOverrideAccount As ComboBox
    Friend WithEvents lblBillOverrideAccount As Label
    Friend WithEvents lblDropXref As Label
    Friend WithEvents dgvDropXref As DataGridView
    Friend WithEvents tcEntity As TabControl
    Friend WithEvents tcEntitySalesReceipts As TabPage
    Friend WithEvents tcEntityBills As TabPage
    Friend WithEvents tcEntityCashDrop As TabPage
    Friend WithEvents cmbDropClearingAccount As ComboBox
    Friend WithEvents lblDropClearingAccount As Label
    Friend WithEvents tcEntityInvAdjust As TabPage
    Friend WithEvents cbInvAdjust As GroupBox
    Friend WithEvents cmbInvAdjustCOGSAccount As ComboBox
    Friend WithEvents lblInvAdjustCOGSAccount As Label
    Friend WithEvents cmbInvAdjustInvAssetAccount As ComboBox
    Friend WithEvents lblInvAdjustInvAssetAccount As Label
    Friend WithEvents lblInvAdjustXref As Label
    Friend WithEvents dgvInvAdjustXref As System.Windows.Forms.DataGridView
    Friend WithEvents lblInvAdjustProcessed As System.Windows.Forms.Label
    Friend WithEvents dtInvAdjustProcessed As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblBillCreditLastProcessed As System.Windows.Forms.Label
    Friend WithEvents dtBillCreditLastProcessed As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblExciseInCOGS As System.Windows.Forms.Label
    Friend WithEvents cbExciseInCOGS As System.Windows.Forms.CheckBox
    Friend WithEvents lblShowDiscount As System.Windows.Forms.Label
    Friend WithEvents cbShowDiscount As System.Windows.Forms.CheckBox
    Friend WithEvents PanQBFiles As System.Windows.Forms.Panel
    Friend WithEvents TxtRefreshToken As System.Windows.Forms.TextBox
    Friend WithEvents TxtAuthTicket As System.Windows.Forms.TextBox
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents btnQBOnLine As System.Windows.Forms.Button
    Friend WithEvents cbInactive As System.Windows.Forms.CheckBox
    Friend WithEvents txtQBReportPassword As System.Windows.Forms.TextBox
    Friend WithEvents txtQBReportUser As System.Windows.Forms.TextBox
    Friend WithEvents lblQBReportingPassword As System.Windows.Forms.Label
    Friend WithEvents lblQBReportUser As System.Windows.Forms.Label
    Friend WithEvents lblQBVersion As System.Windows.Forms.Label
    Friend WithEvents txtQBVersion As System.Windows.Forms.TextBox
    Friend WithEvents lblQBPathOrRealm As System.Windows.Forms.Label
    Friend WithEvents txtQBPathOrRealm As System.Windows.Forms.TextBox
    Friend WithEvents btnSaveQBFiles As System.Windows.Forms.Button
    Friend WithEvents lblQBCompanyFile As System.Windows.Forms.Label
    Friend WithEvents txtQBCompanyName As System.Windows.Forms.TextBox
    Friend WithEvents lbQBFiles As System.Windows.Forms.ListBox
    Friend WithEvents lblSummarySalesCOGS As System.Windows.Forms.Label
    Friend WithEvents cbDetailSalesCOGS As System.Windows.Forms.CheckBox
    Friend WithEvents btnUpdate As System.Windows.Forms.Button
    Friend WithEvents lblShopKey As System.Windows.Forms.Label
    Friend WithEvents txtShopKey As System.Windows.Forms.TextBox
    Friend WithEvents btnAPITest As System.Windows.Forms.Button
    Friend WithEvents gbSalesReceipts As System.Windows.Forms.GroupBox
    Friend WithEvents lblDeliveryFee As System.Windows.Forms.Label
    Friend WithEvents cmbDeliveryFeesItem As System.Windows.Forms.ComboBox
    Friend WithEvents cmbLoyaltyItem As System.Windows.Forms.ComboBox
    Friend WithEvents lblLoyaltyItem As System.Windows.Forms.Label
    Friend WithEvents cmbAdjustmentItem As System.Windows.Forms.ComboBox
    Friend WithEvents lblAdjustmentItem As System.Windows.Forms.Label
    Friend WithEvents cmbCreditItem As System.Windows.Forms.ComboBox
    Friend WithEvents lblCreditItem As System.Windows.Forms.Label
    Friend WithEvents cmbCardFeesItem As System.Windows.Forms.ComboBox
    Friend WithEvents lblFeesItem As System.Windows.Forms.Label
    Friend WithEvents lnkMapPayments As System.Windows.Forms.LinkLabel
    Friend WithEvents lnkMapTaxes As System.Windows.Forms.LinkLabel
    Friend WithEvents cmbReturnItem As System.Windows.Forms.ComboBox
    Friend WithEvents lblReturnItem As System.Windows.Forms.Label
    Friend WithEvents lblShowReturns As System.Windows.Forms.Label
    Friend WithEvents cbShowReturn As System.Windows.Forms.CheckBox
    Friend WithEvents cmbDiscountItem As System.Windows.Forms.ComboBox
    Friend WithEvents lblDiscountItem As System.Windows.Forms.Label
    Friend WithEvents cmbTotalSalesOffestItem As System.Windows.Forms.ComboBox
    Friend WithEvents lblTotalSalesOffsetItem As System.Windows.Forms.Label
    Friend WithEvents cmbSubtotalItem As System.Windows.Forms.ComboBox
    Friend WithEvents lblSubtotalItem As System.Windows.Forms.Label
    Friend WithEvents cmbSalesRecCustomer As System.Windows.Forms.ComboBox
    Friend WithEvents lblSalesRecCustomer As System.Windows.Forms.Label
    Friend WithEvents dtReceiptLastProcessed As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblReceiptLastProcessed As System.Windows.Forms.Label
    Friend WithEvents lbAdultMedical As System.Windows.Forms.Label
    Friend WithEvents cbBreakoutAdultMedical As System.Windows.Forms.CheckBox
    Friend WithEvents cmbGroupAdultMedicalBy As System.Windows.Forms.ComboBox
    Friend WithEvents cmbGroupMedicalThirdParty As System.Windows.Forms.ComboBox
    Friend WithEvents lblGroupMed3rdParty As System.Windows.Forms.Label
    Friend WithEvents lblMedicalGroupBy As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents cbTrxLogging As System.Windows.Forms.CheckBox
    Friend WithEvents lnkMapProducts As System.Windows.Forms.LinkLabel
    Friend WithEvents lbEntity As System.Windows.Forms.ListBox
    Friend WithEvents lblQBFileID As System.Windows.Forms.Label
    Friend WithEvents txtQBFileID As System.Windows.Forms.TextBox
    Friend WithEvents lblQBDepartment As System.Windows.Forms.Label
    Friend WithEvents cmbQBDepartment As System.Windows.Forms.ComboBox
    Friend WithEvents cmbRoundUpItem As System.Windows.Forms.ComboBox
    Friend WithEvents lblRoundUpItem As System.Windows.Forms.Label
    Friend WithEvents cbRoundUp As System.Windows.Forms.CheckBox
    Friend WithEvents lblRoundUp As System.Windows.Forms.Label
    Friend WithEvents txtThirdPartyUseSuffix As System.Windows.Forms.TextBox
    Friend WithEvents txtMedUseSuffix As System.Windows.Forms.TextBox
    Friend WithEvents lblthirdPartyUseSuffix As System.Windows.Forms.Label
    Friend WithEvents lblMedUseSuffix As System.Windows.Forms.Label
    Friend WithEvents lblAdultUseSuffix As System.Windows.Forms.Label
    Friend WithEvents txtAdultUseSuffix As System.Windows.Forms.TextBox
    Friend WithEvents lblExciseinSaleAmt As System.Windows.Forms.Label
    Friend WithEvents cbExciseinSaleAmt As System.Windows.Forms.CheckBox
    Friend WithEvents cmbBillFeesAccount As System.Windows.Forms.ComboBox
    Friend WithEvents lblFees As System.Windows.Forms.Label
    Friend WithEvents lblSeparateTax As System.Windows.Forms.Label
    Friend WithEvents cbSeparateTax As System.Windows.Forms.CheckBox
    Friend WithEvents cmbAdjItem As System.Windows.Forms.ComboBox
    Friend WithEvents lblAdjItem As System.Windows.Forms.Label
    Friend WithEvents LnkMapInvAssetAccts As System.Windows.Forms.LinkLabel
    Friend WithEvents cmbTipsItem As System.Windows.Forms.ComboBox
    Friend WithEvents lblTips As System.Windows.Forms.Label
    Friend WithEvents cmbDeliveryDiscountItem As System.Windows.Forms.ComboBox
    Friend WithEvents lblDeliveryDiscount As System.Windows.Forms.Label
    Friend WithEvents cbAlwaysUsePONo As System.Windows.Forms.CheckBox
    Friend WithEvents cmbBillDate As System.Windows.Forms.ComboBox
End Class
