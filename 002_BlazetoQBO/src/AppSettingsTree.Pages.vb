' Drives the pages of a settings form whose tree selection shows one of three panels: a shared
' folder page, a list of QB file records and per-entity settings. Opening a page rebuilds its
' working list from the in-memory appSettings and rebinds the list and combo controls. The
' initializing flag stays raised while this happens, and the last remembered list position is
' restored. On the Entity page, when the entity points at a different QBO realm than the active
' one, stored tokens are passed through UpdateQBOControls and written back to the settings XML in
' the shared folder. The form's control values are then copied into currentEntity and, once only,
' into the initialEntity snapshot; the other handlers browse for the shared folder, confirm exit
' and delegate saving.
Imports System.IO
Imports System.Xml.Serialization
Imports ZALROVIOEncryption
Imports Intuit.Ipp.Data
Imports BlazeAPIHelper
Imports System.Management
Imports QBOnlineHelper
Imports APIHelper
Imports Blaze_to_QBO.AppClassHelper
Imports Blaze_to_QBO.AppMethodHelper
Partial Public Class AppSettingsTree
    Inherits System.Windows.Forms.Form

#Region "TreeView Event Handlers"
    ''' <summary>
    ''' Runs on every tree selection; only level-1 nodes open a page, and the page is picked by the
    ''' node's exact text, so a node whose text differs from these strings opens no page at all.
    ''' </summary>
    Private Sub tvSettings_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles tvSettings.AfterSelect
        If e.Node.Level = 1 Then
            If e.Node.Text = "General" Then
                PanQBFiles.Visible = False
                panEntity.Visible = False
                panSharedFolder.Visible = True
                panSharedFolder.BringToFront()
            ElseIf e.Node.Text = "QB Files" Then
                panSharedFolder.Visible = False
                panEntity.Visible = False
                PanQBFiles.Visible = True
                PanQBFiles.BringToFront()
                ' Refresh repaints the label at once, because the work below runs on the UI thread
                ' and the status would otherwise not appear until the handler returns.
                lblStatus.Text = "Retrieving QB Files ..."
                lblStatus.Refresh()
                'next code builds the list of QBFileInfo objects from the main code
                qbFileInfoList = New List(Of QBFileInfo)
                If Not IsNothing(appSettings.QBFileInfoList) Then
                    For Each qbfi As QBFileInfo In appSettings.QBFileInfoList
                        qbFileInfoList.Add(qbfi)
                    Next
                    ' A fresh currentQBFileInfo is made only when the settings hold a list; with
                    ' no list the previous current record is kept.
                    currentQBFileInfo = New QBFileInfo
                End If
                ResetQBFilesListbox()
                ' initializing stays True while the remembered position is set in code; a stored
                ' index of -1 leaves the list with no selection.
                initializing = True
                If lbQBFileInfoLastIndex >= 0 Then
                    lbQBFiles.SelectedIndex = lbQBFileInfoLastIndex
                Else
                    lbQBFiles.SelectedIndex = -1
                End If
                ' Delete and Save start disabled whatever the restored selection is, so the user
                ' must act before either can run.
                btnDelete.Enabled = False
                btnSaveQBFiles.Enabled = False
                initializing = False
                lblStatus.Text = ""
                lblStatus.Refresh()
            ElseIf e.Node.Text = "Entity" Then
                panSharedFolder.Visible = False
                PanQBFiles.Visible = False
                panEntity.Visible = True
                panEntity.BringToFront()
                ' Unlike the QB Files page, the entity list and currentEntity are built only on
                ' the first visit; later visits keep the working list and the entity being edited.
                If entitySettingsList Is Nothing Then
                    lblStatus.Text = "Retrieving data for Entity settings ..."
                    lblStatus.Refresh()
                    entitySettingsList = New List(Of BlazeEntity)
                    'iterate through the Entities on the in-memory app settings
                    If appSettings.BlazeEntitySettings IsNot Nothing Then
                        For Each be As BlazeEntity In appSettings.BlazeEntitySettings
                            entitySettingsList.Add(be)
                        Next
                    End If
                    currentEntity = New BlazeEntity
                End If
                ResetEntityListbox()
                initializing = True
                If lbEntityLastIndex >= 0 Then
                    lbEntity.SelectedIndex = lbEntityLastIndex
                Else
                    lbEntity.SelectedIndex = -1
                End If
                initializing = False
                ' The combo source is rebuilt only when there is no list yet or the combo was
                ' never bound. The items are new QBFileInfo objects filled field by field, so
                ' changes made through the combo's list do not reach the appSettings records.
                If qbFileInfoList Is Nothing OrElse cmbEntityQBFile.DataSource Is Nothing Then
                    qbFileInfoList = New List(Of QBFileInfo)
                    If appSettings.QBFileInfoList IsNot Nothing Then
                        For Each qbfi As QBFileInfo In appSettings.QBFileInfoList
                            Dim newQBFI As New QBFileInfo
                            newQBFI.Id = qbfi.Id
                            newQBFI.QBCompanyname = qbfi.QBCompanyname
                            newQBFI.QBPathOrRealm = qbfi.QBPathOrRealm
                            newQBFI.QBVersion = qbfi.QBVersion
                            newQBFI.Active = qbfi.Active
                            newQBFI.ReportingUser = qbfi.ReportingUser
                            newQBFI.ReportingPassword = qbfi.ReportingPassword
                            newQBFI.AuthTicket = qbfi.AuthTicket
                            newQBFI.RefreshToken = qbfi.RefreshToken
                            qbFileInfoList.Add(newQBFI)
                        Next
                    End If
                    ' Sorting happens before the insert below, so the "<None>" entry sits at index
                    ' 0 whatever the company names are; "Beta" and "Alpha" become "<None>",
                    ' "Alpha", "Beta".
                    qbFileInfoList.Sort(Function(x, y) x.QBCompanyname.CompareTo(y.QBCompanyname))

                    Dim foundQBFileInfoList = From a In qbFileInfoList
                                              Where a.QBCompanyname = "<None>"

                    ' "<None>" is added only when no record already has that name, so the combo
                    ' never shows it twice.
                    If foundQBFileInfoList.Count = 0 Then
                        Dim none As New QBFileInfo
                        none.QBCompanyname = "<None>"
                        none.QBPathOrRealm = ""
                        qbFileInfoList.Insert(0, none)
                    End If

                    initializing = True
                    Dim qbRealmID As String
                    ' In VB string comparison a Nothing QBORealmID counts as "", so this test and
                    ' the matching one below are False both for Nothing and for an empty realm.
                    If currentEntity.QBORealmID > "" Then
                        qbRealmID = cmbEntityQBFile.SelectedValue
                    End If
                    'then the cleaner is cmbEntityQBFile, setting its .datasource to nothing which forces
                    'a re-Load after altering qbFileInfoList...
                    cmbEntityQBFile.DataSource = Nothing 'cleans previous use on code
                    cmbEntityQBFile.DataSource = qbFileInfoList
                    ' ValueMember is QBPathOrRealm, so SelectedValue returns the realm string;
                    ' that is the form QBORealmID is stored in and matched by when selecting
                    ' below.
                    cmbEntityQBFile.DisplayMember = "QBCompanyname"
                    cmbEntityQBFile.ValueMember = "QBPathOrRealm"
                    If currentEntity.QBORealmID > "" Then
                        cmbEntityQBFile.SelectedValue = currentEntity.QBORealmID
                    Else
                        ' With no stored realm the first entry is chosen, which is "<None>"
                        ' whenever it was inserted above.
                        cmbEntityQBFile.SelectedIndex = 0
                    End If
                    initializing = False
                End If

                ' Button labels follow the edit state: an empty name disables Add and Delete; a
                ' name with a remembered list position means Update/Reset on an existing record; a
                ' name without one means Add/Clear for a new record.
                If String.IsNullOrEmpty(txtEntityName.Text) Then
                    'special case: all fields empty (should mean new entity setup)
                    btnEntityAddUpdate.Enabled = False
                    btnEntityDelete.Enabled = False
                    btnEntityAddUpdate.Text = "Add"
                    btnEntityClear.Text = "Clear"
                Else
                    'if EntityName is not blank then the user is working on some Entity record(s)
                    If lbEntityLastIndex >= 0 Then
                        btnEntityAddUpdate.Text = "Update"
                        btnEntityClear.Text = "Reset"
                    Else
                        btnEntityAddUpdate.Text = "Add"
                        btnEntityClear.Text = "Clear"
                    End If
                End If

                'next code determines if the newly selected QB file for this Entity
                'Blaze is different from the currently connected QB file, if so
                'the connection is closed and a new connection is opened to the newly
                'selected QB file for save updates to the QB data.
                If Not currentEntity.QBORealmID Is Nothing AndAlso
                    Not currentEntity.QBORealmID.Equals(ActiveQBORealmID) Then
                    ' Only a non-Nothing realm that differs from ActiveQBORealmID reaches this
                    ' block. "Closing" here only updates the status label and clears
                    ' ActiveQBORealmID.
                    If Not String.IsNullOrEmpty(ActiveQBORealmID) Then
                        lblQBFileStatus.ForeColor = Color.Red
                        lblQBFileStatus.Text = "Closing Connection to " & currentEntity.EntityName
                        lblQBFileStatus.Refresh()
                        ActiveQBORealmID = ""
                        lblQBFileStatus.Text = "Not Connected"
                        lblQBFileStatus.Refresh()
                    End If

                    ' The ticket's realm comes from the combo's selected item, not from
                    ' currentEntity. Stored tokens are copied in only when exactly one settings
                    ' record has that realm; with zero or several matches the ticket carries the
                    ' realm alone.
                    Dim ati As New QBOnlineHelper.QBOnlineHelper.AuthTicketInfo
                    ati.realmId = cmbEntityQBFile.SelectedItem.QBPathOrRealm
                    Dim foundQBFI = appSettings.QBFileInfoList.Where(Function(fi) fi.QBPathOrRealm = ati.realmId)
                    If foundQBFI.Count = 1 Then
                        ati.refreshToken = foundQBFI.Single.RefreshToken
                        ati.authTicket = foundQBFI.Single.AuthTicket
                    End If
                    ' ati is read again after UpdateQBOControls, so whatever tokens it then holds
                    ' are copied back to the matching settings record and the whole settings
                    ' object is saved straight away.
                    UpdateQBOControls(ati, Nothing)
                    If foundQBFI.Count = 1 Then
                        foundQBFI.Single.RefreshToken = ati.refreshToken
                        foundQBFI.Single.AuthTicket = ati.authTicket

                        ' The settings path is built from the shared folder text, the product name
                        ' plus ".XML", and a backslash separator. A failure to save is reported
                        ' but not rethrown, so the page still opens and the refreshed tokens stay
                        ' in memory.
                        strXMLAppSettingsFullFileName = CommonMethod.BuildFullFilename(txtSharedFolder.Text, My.Application.Info.ProductName & ".XML", "\")
                        Try
                            appSettings.Save(strXMLAppSettingsFullFileName)
                        Catch ex As Exception
                            Dim msg As String = "Error saving the updated Settings data" & vbLf & vbLf
                            If ex.InnerException Is Nothing Then
                                msg = msg & ex.Message & vbLf & vbLf & ex.StackTrace
                            Else
                                msg = msg & ex.InnerException.Message & vbLf & vbLf & ex.InnerException.StackTrace
                            End If
                            MessageBox.Show(msg, "Settings File Save Error", MessageBoxButtons.OK)
                        End Try
                    End If
                End If
                ' Set whether or not the switch above ran, so the next visit compares against this
                ' entity's realm; a Nothing realm leaves ActiveQBORealmID as Nothing.
                ActiveQBORealmID = currentEntity.QBORealmID

                ' Each visit copies the visible controls into currentEntity, so it mirrors what
                ' the fields show now; a combo with no selection gives Nothing through
                ' SelectedValue.
                currentEntity.EntityName = txtEntityName.Text.Trim
                currentEntity.ShopKey = txtShopKey.Text
                currentEntity.ShopKeyValid = IsShopKeyValid
                ' The payment and tax mapping links are usable only while the shop key is marked
                ' valid.
                If IsShopKeyValid Then
                    lnkMapPayments.Enabled = True
                    lnkMapTaxes.Enabled = True
                Else
                    lnkMapPayments.Enabled = False
                    lnkMapTaxes.Enabled = False
                End If
                currentEntity.ExciseInCOGS = cbExciseInCOGS.Checked
                currentEntity.ShowDiscount = cbShowDiscount.Checked
                currentEntity.ShowReturn = cbShowReturn.Checked
                currentEntity.ShowRoundUp = cbRoundUp.Checked
                currentEntity.SeparateTax = cbSeparateTax.Checked
                currentEntity.ExciseinSaleAmount = cbExciseinSaleAmt.Checked
                currentEntity.DetailSalesCOGS = cbDetailSalesCOGS.Checked
                ' Assigned only after the connection check above, so that check compared the realm
                ' currentEntity held before this visit.
                currentEntity.QBORealmID = cmbEntityQBFile.SelectedValue
                currentEntity.ReceiptLastProcessed = dtReceiptLastProcessed.Value.Date
                currentEntity.QBClassID = cmbQBClass.SelectedValue
                currentEntity.QBDepartmentID = cmbQBDepartment.SelectedValue
                currentEntity.QBReceiptCustomerItemID = cmbSalesRecCustomer.SelectedValue
                currentEntity.QBDepositToAccountID = cmbDepositToAcct.SelectedValue
                currentEntity.QBSubtotalItemID = cmbSubtotalItem.SelectedValue
                currentEntity.QBLoyaltyItemID = cmbLoyaltyItem.SelectedValue
                currentEntity.QBCardFeesItemID = cmbCardFeesItem.SelectedValue
                currentEntity.QBDeliveryFeesItemID = cmbDeliveryFeesItem.SelectedValue
                currentEntity.QBCreditItemID = cmbCreditItem.SelectedValue
                currentEntity.QBAdjustmentItemID = cmbAdjustmentItem.SelectedValue
                currentEntity.QBTotalSalesOffsetItemID = cmbTotalSalesOffestItem.SelectedValue
                currentEntity.QbAdjItemID = cmbAdjItem.SelectedValue
                currentEntity.QbTipsItemID = cmbTipsItem.SelectedValue
                currentEntity.QbDeliveryDiscountItemID = cmbDeliveryDiscountItem.SelectedValue
                currentEntity.QBDiscountItemID = cmbDiscountItem.SelectedValue
                ' The return and round-up items are taken only when their boxes are checked;
                ' otherwise the entity keeps its earlier item IDs.
                If cbShowReturn.Checked Then currentEntity.QBReturnItemID = cmbReturnItem.SelectedValue
                If cbRoundUp.Checked Then currentEntity.QbRoundUpItemID = cmbRoundUpItem.SelectedValue
                currentEntity.BreakoutAdultMedical = cbBreakoutAdultMedical.Checked
                ' The grouping and suffix fields are likewise copied only while breakout is
                ' checked, leaving earlier values in place when it is not.
                If cbBreakoutAdultMedical.Checked Then
                    currentEntity.GroupAdultMedicalBy = cmbGroupAdultMedicalBy.SelectedItem
                    currentEntity.GroupMedicalThirdPartyBy = cmbGroupMedicalThirdParty.SelectedItem
                    currentEntity.AdultUseSuffix = txtAdultUseSuffix.Text
                    currentEntity.MedUseSuffix = txtMedUseSuffix.Text
                    currentEntity.ThirdpartyUseSuffix = txtThirdPartyUseSuffix.Text
                End If
                ' The bill, cash drop and inventory adjustment fields are copied only when the
                ' matching processing flag is set; the vendor credit date also needs
                ' processingBills.
                If processingBills Then
                    currentEntity.QBBillAPAccountID = cmbBillAPAccount.SelectedValue
                    currentEntity.QBBillExciseCOGSAccountID = cmbBillExciseCOGSAccount.SelectedValue
                    currentEntity.QbBillFeesAccountID = cmbBillFeesAccount.SelectedValue
                    currentEntity.QBBillOverrideAccountID = cmbBillOverrideAccount.SelectedValue
                    currentEntity.BillLastProcessed = dtBillLastProcessed.Value.Date
                    currentEntity.AlwaysUsePONo = cbAlwaysUsePONo.Checked
                    currentEntity.BillDate = cmbBillDate.SelectedItem
                    If processingVendorCredits Then
                        currentEntity.BillCreditLastProcessed = dtBillCreditLastProcessed.Value.Date
                    End If
                End If
                If processingCashDrop Then
                    currentEntity.QBDropClearingAccountID = cmbDropClearingAccount.SelectedValue
                    currentEntity.DropLastProcessed = dtDropLastProcessed.Value.Date
                End If
                If processingInvAdjustment Then
                    currentEntity.InvAdjustLastProcessed = dtInvAdjustProcessed.Value.Date
                End If
                ' initialEntity is filled only while it is Nothing, so it holds the form's values
                ' as first seen on this page, and later visits leave it unchanged.
                If initialEntity Is Nothing Then
                    lblEntityID.Text = ""
                    initialEntity = New BlazeEntity
                    'need to save initial conditions
                    initialEntity.EntityName = txtEntityName.Text.Trim
                    initialEntity.ShopKey = txtShopKey.Text
                    initialEntity.ShopKeyValid = IsShopKeyValid
                    initialEntity.ExciseInCOGS = cbExciseInCOGS.Checked
                    initialEntity.ShowDiscount = cbShowDiscount.Checked
                    initialEntity.ShowReturn = cbShowReturn.Checked
                    initialEntity.ShowRoundUp = cbRoundUp.Checked
                    initialEntity.SeparateTax = cbSeparateTax.Checked
                    initialEntity.ExciseinSaleAmount = cbExciseinSaleAmt.Checked
                    initialEntity.DetailSalesCOGS = cbDetailSalesCOGS.Checked
                    initialEntity.QBORealmID = cmbEntityQBFile.SelectedValue
                    initialEntity.ReceiptLastProcessed = dtReceiptLastProcessed.Value.Date
                    initialEntity.QBClassID = cmbQBClass.SelectedValue
                    initialEntity.QBDepartmentID = cmbQBDepartment.SelectedValue
                    initialEntity.QBReceiptCustomerItemID = cmbSalesRecCustomer.SelectedValue
                    initialEntity.QBDepositToAccountID = cmbDepositToAcct.SelectedValue
                    initialEntity.QBSubtotalItemID = cmbSubtotalItem.SelectedValue
                    initialEntity.QBLoyaltyItemID = cmbLoyaltyItem.SelectedValue
                    initialEntity.QBCardFeesItemID = cmbCardFeesItem.SelectedValue
                    initialEntity.QBDeliveryFeesItemID = cmbDeliveryFeesItem.SelectedValue
                    initialEntity.QBCreditItemID = cmbCreditItem.SelectedValue
                    initialEntity.QBAdjustmentItemID = cmbAdjustmentItem.SelectedValue
                    initialEntity.QBTotalSalesOffsetItemID = cmbTotalSalesOffestItem.SelectedValue
                    initialEntity.QbAdjItemID = cmbAdjItem.SelectedValue
                    initialEntity.QbTipsItemID = cmbTipsItem.SelectedValue
                    initialEntity.QbDeliveryDiscountItemID = cmbDeliveryDiscountItem.SelectedValue
                    initialEntity.QBDiscountItemID = cmbDiscountItem.SelectedValue
                    ' Unlike currentEntity, the snapshot stores "" for the return and round-up
                    ' items when their combos have no selection, whatever their check boxes show.
                    If Not cmbReturnItem.SelectedIndex < 0 Then
                        initialEntity.QBReturnItemID = cmbReturnItem.SelectedValue
                    Else
                        initialEntity.QBReturnItemID = ""
                    End If
                    If Not cmbRoundUpItem.SelectedIndex < 0 Then
                        initialEntity.QbRoundUpItemID = cmbRoundUpItem.SelectedValue
                    Else
                        initialEntity.QbRoundUpItemID = ""
                    End If
                    initialEntity.BreakoutAdultMedical = cbBreakoutAdultMedical.Checked
                    ' The grouping and suffix fields are captured from the combo selections
                    ' whatever cbBreakoutAdultMedical shows. The adult and medical suffixes follow
                    ' the adult/medical combo, the third-party suffix follows its own combo, and
                    ' each falls back to "" when its combo has no selection.
                    If Not cmbGroupAdultMedicalBy.SelectedIndex < 0 Then
                        initialEntity.GroupAdultMedicalBy = cmbGroupAdultMedicalBy.SelectedItem
                        initialEntity.AdultUseSuffix = txtAdultUseSuffix.Text
                        initialEntity.MedUseSuffix = txtMedUseSuffix.Text
                    Else
                        initialEntity.GroupAdultMedicalBy = ""
                        initialEntity.AdultUseSuffix = ""
                        initialEntity.MedUseSuffix = ""
                    End If
                    If Not cmbGroupMedicalThirdParty.SelectedIndex < 0 Then
                        initialEntity.GroupMedicalThirdPartyBy = cmbGroupMedicalThirdParty.SelectedItem
                        initialEntity.ThirdpartyUseSuffix = txtThirdPartyUseSuffix.Text
                    Else
                        initialEntity.GroupMedicalThirdPartyBy = ""
                        initialEntity.ThirdpartyUseSuffix = ""
                    End If
                    If processingBills Then
                        initialEntity.BillLastProcessed = dtBillLastProcessed.Value.Date
                        initialEntity.QBBillAPAccountID = cmbBillAPAccount.SelectedValue
                        initialEntity.QBBillExciseCOGSAccountID = cmbBillExciseCOGSAccount.SelectedValue
                        initialEntity.QbBillFeesAccountID = cmbBillFeesAccount.SelectedValue
                        initialEntity.QBBillOverrideAccountID = cmbBillOverrideAccount.SelectedValue
                        initialEntity.AlwaysUsePONo = cbAlwaysUsePONo.Checked
                        initialEntity.BillDate = cmbBillDate.SelectedItem
                        If processingVendorCredits Then
                            initialEntity.BillCreditLastProcessed = dtBillCreditLastProcessed.Value.Date
                        End If
                    End If
                    If processingCashDrop Then
                        initialEntity.DropLastProcessed = dtDropLastProcessed.Value.Date
                        initialEntity.QBDropClearingAccountID = cmbDropClearingAccount.SelectedValue
                    End If
                    If processingInvAdjustment Then
                        initialEntity.InvAdjustLastProcessed = dtInvAdjustProcessed.Value.Date
                    End If
                End If
                lblStatus.Text = ""
                lblStatus.Refresh()
                ' Selecting the name text and focusing it lets the user type over the name right
                ' away.
                txtEntityName.SelectAll()
                txtEntityName.Focus()
            End If
        Else
            ' Root nodes and any deeper nodes hide all three panels, so no page is shown.
            panSharedFolder.Visible = False
            PanQBFiles.Visible = False
            panEntity.Visible = False
        End If
    End Sub
    Private Sub ResetQBFilesListbox()
        'resets contents of lbQBFiles with the qbFileInfoList
        'may be called after changing settings for some QBFileInfo
        'record. This method is called on setup of the QB Files page
        'and after adding or deleting a QBFileInfo record.
        initializing = True
        ' Skipping the sort when there is no list lets the page bind Nothing, which leaves the
        ' list box empty.
        If Not qbFileInfoList Is Nothing Then
            qbFileInfoList.Sort(Function(x, y) x.QBCompanyname.CompareTo(y.QBCompanyname))
        End If
        lbQBFiles.DataSource = Nothing
        ' A new binding context, so a list that has shrunk is not read at its old position.
        lbQBFiles.BindingContext = New BindingContext
        lbQBFiles.DataSource = qbFileInfoList
        lbQBFiles.DisplayMember = "QBCompanyname"
        lbQBFiles.ValueMember = "Id"
        ' Binding a data source selects its first row, so the selection is cleared here; callers
        ' restore any remembered position afterwards.
        lbQBFiles.SelectedIndex = -1
        initializing = False
    End Sub
    ''' <summary>
    ''' Empties the QB file editor and leaves no record current: currentQBFileInfo becomes Nothing,
    ''' and cmbBillDate goes back to its first entry, which needs the combo to hold at least one
    ''' item.
    ''' </summary>
    Private Sub ClearQBInfoFields()
        txtQBCompanyName.Text = ""
        txtQBPathOrRealm.Text = ""
        txtQBVersion.Text = ""
        txtQBReportPassword.Text = ""
        txtQBReportUser.Text = ""
        TxtAuthTicket.Text = ""
        TxtRefreshToken.Text = ""
        btnSaveQBFiles.Enabled = False
        btnDelete.Enabled = False
        lbQBFiles.SelectedIndex = -1
        cmbBillDate.SelectedIndex = 0
        currentQBFileInfo = Nothing
    End Sub
#End Region
    ''' <summary>
    ''' The browser starts in the folder of qbPathAndFileName when that is set, otherwise in
    ''' appFolder; defaultSharedFolderPath is cleared first and ends up holding whatever the text
    ''' box finally shows.
    ''' </summary>
    Private Sub btnBrowseSharedFolder_Click(sender As Object, e As EventArgs) Handles btnBrowseSharedFolder.Click
        Try
            defaultSharedFolderPath = ""
            Dim dialog As New FolderBrowserDialog
            If Not String.IsNullOrEmpty(qbPathAndFileName) Then
                dialog.SelectedPath = Path.GetDirectoryName(qbPathAndFileName)
            Else
                dialog.SelectedPath = appFolder
            End If

            ' The inner handlers rethrow every error as a plain Exception that carries only the
            ' message, so the original type and stack trace are gone by the time the outer handler
            ' shows it.
            Try
                dialog.ShowNewFolderButton = True
                Dim result = dialog.ShowDialog
                ' Cancelling keeps the path already in txtSharedFolder.
                If result = Windows.Forms.DialogResult.OK Then
                    defaultSharedFolderPath = dialog.SelectedPath
                Else
                    defaultSharedFolderPath = txtSharedFolder.Text
                End If

                txtSharedFolder.Text = defaultSharedFolderPath
            Catch AVex As AccessViolationException
                ' The rethrown exception carries the original message, which the outer message
                ' box shows.
                Throw New Exception(AVex.Message)
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        Catch ex As Exception
            MessageBox.Show("Error browsing for Shared Folder:" & vbLf & vbLf & ex.Message, "Browse Directory Error", MessageBoxButtons.OK)
        End Try
    End Sub
    ''' <summary>
    ''' Exit closes at once when dataChanged is False; otherwise only a Yes answer closes the form,
    ''' and No keeps it open with the edits intact.
    ''' </summary>
    Private Sub btnExit_Click(sender As Object, e As EventArgs) Handles btnExit.Click
        If dataChanged Then
            If MessageBox.Show("Do you want to exit without saving?", "Data Changed", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes Then
                Me.Close()
            End If
        Else
            Me.Close()
        End If
    End Sub
    Private Sub BlazeToQBSettingsTree_FormClosed(sender As Object, e As FormClosedEventArgs)

    End Sub
    ''' <summary>
    ''' Saving is handed entirely to SaveSettings; this handler adds no checks of its own.
    ''' </summary>
    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        SaveSettings()
    End Sub
End Class
