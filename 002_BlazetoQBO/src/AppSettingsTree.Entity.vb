' Resets the entity settings form to a blank, unconnected state, builds a BlazeEntity snapshot
' from whatever the form's controls hold, and deletes the selected entity. ResetEntity clears the
' controls and the cached QuickBooks Online lists while the initializing flag is set. After the
' flag is cleared, it takes two snapshots through SetEntityFromEntry, so currentEntity and
' initialEntity start out equal. Deleting an entity removes it from entitySettingsList, saves,
' rebinds the listbox and then calls ResetEntity, in that order. The bill, cash drop and inventory
' adjustment controls are only touched when processingBills, processingCashDrop or
' processingInvAdjustment is set.
Imports AppClassHelper
Imports APIHelper
Imports BlazeAPIHelper
Imports QBOnlineHelper
Imports System.Management
Imports ApplicationUpdater.UpdateService
Imports Intuit.Ipp.Data

Partial Public Class AppSettingsTree
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds initializing at True while every control is cleared, and sets it back to False only
    ''' after EmptyLists, just before the entity snapshots are built from the blank form.
    ''' </summary>
    Private Sub ResetEntity()

		' Closes the connection to the entity currently open
		'
		initializing = True
		' Each status change is followed by Refresh so the label repaints at once, because the
		' method keeps the UI thread busy until it ends.
		lblQBFileStatus.ForeColor = Color.Red
		lblQBFileStatus.Text = "Closing Connection to " + txtEntityName.Text
		lblQBFileStatus.Refresh()
		ActiveQBORealmID = ""

		' Clears all of the controlls and reinitializes the interface
		lblQBFileStatus.Text = "Not Connected"
		lblQBFileStatus.Refresh()
		lnkMapPayments.Enabled = False
		lnkMapTaxes.Enabled = False
		lblEntityID.Text = ""
		txtEntityName.Text = ""
		txtShopKey.Text = ""
		IsShopKeyValid = False
		txtAdultUseSuffix.Text = ""
		txtMedUseSuffix.Text = ""
		txtThirdPartyUseSuffix.Text = ""
		cbExciseInCOGS.Checked = False
		cbShowDiscount.Checked = False
		cbShowReturn.Checked = False
		' Each Visible setting copies the Checked value just set to False, so the dependent label
		' and combo always end up hidden.
		lblReturnItem.Visible = cbShowReturn.Checked
		cmbReturnItem.Visible = cbShowReturn.Checked
		cbRoundUp.Checked = False
		lblRoundUpItem.Visible = cbRoundUp.Checked
		cmbRoundUpItem.Visible = cbRoundUp.Checked
		cbSeparateTax.Checked = False
		cbExciseinSaleAmt.Checked = False
		cbBreakoutAdultMedical.Checked = False
		' All six adult/medical grouping labels, combos and suffix boxes follow the breakout
		' checkbox, which is now unchecked, so the whole group is hidden.
		lblMedicalGroupBy.Visible = cbBreakoutAdultMedical.Checked
		lblGroupMed3rdParty.Visible = cbBreakoutAdultMedical.Checked
		cmbGroupAdultMedicalBy.Visible = cbBreakoutAdultMedical.Checked
		cmbGroupMedicalThirdParty.Visible = cbBreakoutAdultMedical.Checked
		lblAdultUseSuffix.Visible = cbBreakoutAdultMedical.Checked
		txtAdultUseSuffix.Visible = cbBreakoutAdultMedical.Checked
		lblMedUseSuffix.Visible = cbBreakoutAdultMedical.Checked
		txtMedUseSuffix.Visible = cbBreakoutAdultMedical.Checked
		lblthirdPartyUseSuffix.Visible = cbBreakoutAdultMedical.Checked
		txtThirdPartyUseSuffix.Visible = cbBreakoutAdultMedical.Checked
		cbDetailSalesCOGS.Checked = False
		lbEntity.SelectedIndex = -1
		' Stores -1 as the last index, so the listbox records that no entity is selected.
		lbEntityLastIndex = lbEntity.SelectedIndex
		' Selecting index 0 needs at least one item in the QB file combo; an empty combo would
		' throw ArgumentOutOfRangeException here.
		cmbEntityQBFile.SelectedIndex = 0
		' MinDate stands for "not yet processed". SetEntityFromEntry reads these pickers with
		' .Date, so the blank snapshot carries MinDate for all five dates.
		dtReceiptLastProcessed.Value = dtReceiptLastProcessed.MinDate
		dtBillLastProcessed.Value = dtBillLastProcessed.MinDate
		dtBillCreditLastProcessed.Value = dtBillCreditLastProcessed.MinDate
		dtDropLastProcessed.Value = dtDropLastProcessed.MinDate
		dtInvAdjustProcessed.Value = dtInvAdjustProcessed.MinDate
		cbAlwaysUsePONo.Checked = False
		' With no entity loaded, the main button goes back to adding a new entity and delete is
		' disabled, which keeps btnEntityDelete_Click from running with SelectedIndex -1.
		btnEntityAddUpdate.Text = "Add"
		btnEntityClear.Text = "Clear"
		btnEntityDelete.Enabled = False
		ClearComboBox(cmbSalesRecCustomer)
		ClearComboBox(cmbQBClass)
		ClearComboBox(cmbQBDepartment)
		ClearComboBox(cmbCardFeesItem)
		ClearComboBox(cmbDeliveryFeesItem)
		ClearComboBox(cmbTotalSalesOffestItem)
		ClearComboBox(cmbDiscountItem)
		ClearComboBox(cmbReturnItem)
		ClearComboBox(cmbRoundUpItem)
		ClearComboBox(cmbAdjItem)
		ClearComboBox(cmbTipsItem)
		ClearComboBox(cmbBillAPAccount)
		ClearComboBox(cmbBillExciseCOGSAccount)
		ClearComboBox(cmbBillFeesAccount)
		ClearComboBox(cmbDropClearingAccount)
		ClearComboBox(cmbDeliveryDiscountItem)
		' The AP, excise COGS and fees combos were emptied just above, so their count guards skip
		' them. Only cmbBillOverrideAccount, which is not cleared here, can still get its first
		' entry selected.
		If processingBills Then
			If cmbBillAPAccount.Items.Count > 0 Then cmbBillAPAccount.SelectedIndex = 0
			If cmbBillExciseCOGSAccount.Items.Count > 0 Then cmbBillExciseCOGSAccount.SelectedIndex = 0
			If cmbBillFeesAccount.Items.Count > 0 Then cmbBillFeesAccount.SelectedIndex = 0
			If cmbBillOverrideAccount.Items.Count > 0 Then cmbBillOverrideAccount.SelectedIndex = 0
		End If
		If processingCashDrop Then
			qboCashDropAccountList = Nothing
			' Columns are cleared before the source is detached, so the grid ends with neither
			' data nor a column layout.
			dgvDropXref.Columns.Clear()
			dgvDropXref.DataSource = Nothing
		End If
		If processingInvAdjustment Then															'INVENTORY ITEM PROCESSING
			qboInvAdjustAccountList = Nothing													'INVENTORY ITEM PROCESSING
			dgvInvAdjustXref.Columns.Clear()													'INVENTORY ITEM PROCESSING
			dgvInvAdjustXref.DataSource = Nothing												'INVENTORY ITEM PROCESSING
		End If																					'INVENTORY ITEM PROCESSING
		EmptyLists()
		initializing = False
		' Two separate calls return two distinct objects, so later edits to currentEntity leave
		' initialEntity as the baseline for comparison.
		currentEntity = SetEntityFromEntry()
		initialEntity = SetEntityFromEntry()
		' SetEntityFromEntry never fills the product, asset, payment or tax cross-references, so
		' each snapshot gets its own empty list here instead of Nothing.
		currentEntity.ProductXref = New List(Of ProductXref)
		initialEntity.ProductXref = New List(Of ProductXref)

        currentEntity.InvAssetProductXref = New List(Of AppClassHelper.InvAssetProductXref)
        initialEntity.InvAssetProductXref = New List(Of AppClassHelper.InvAssetProductXref)

        currentEntity.PaymentItemXref = New List(Of PaymentXref)
		initialEntity.PaymentItemXref = New List(Of PaymentXref)
		currentEntity.TaxItemXref = New List(Of BlazeXref)
		initialEntity.TaxItemXref = New List(Of BlazeXref)
        txtEntityName.SelectAll()
		txtEntityName.Focus()
	End Sub
	''' <summary>
	''' Items cannot be changed while a DataSource is set, so a bound combo is unbound first and
	''' then its item collection is emptied.
	''' </summary>
	Private Sub ClearComboBox(ByRef comboBox As ComboBox)
		If comboBox.DataSource Is Nothing Then
			comboBox.Items.Clear()
		Else
			comboBox.DataSource = Nothing
			comboBox.Items.Add("")
			comboBox.Items.Clear()
		End If
	End Sub
	''' <summary>
	''' Assigns new empty lists instead of clearing the old ones, so any code still holding a
	''' previous list keeps its contents.
	''' </summary>
	Private Sub EmptyLists()
		qboClassList = New List(Of [Class])
		qboDepartmentList = New List(Of Department)
		qboCustomerList = New List(Of Customer)
		qboPaymentMethodList = New List(Of PaymentMethod)
		qboDepositAccountList = New List(Of Account)
		qboPaymentMethodList = New List(Of PaymentMethod)
		qboDepositAccountList = New List(Of Account)
		qboPaymentOffsetItemList = New List(Of Item)
		qboRefundItemList = New List(Of Item)
		qboDeliveryFeesItemList = New List(Of Item)
		qboCardFeesItemList = New List(Of Item)
		qboTotalSalesOffsetItemList = New List(Of Item)
		qboDiscountItemList = New List(Of Item)
		qboReturnItemList = New List(Of Item)
		qboRoundUpItemList = New List(Of Item)
		qboAdjItemList = New List(Of Item)
		qboBillAPAccountList = New List(Of Account)
		qboBillExciseCOGSAccountList = New List(Of Account)
		qboBillFeesAccountList = New List(Of Account)
		qboDropClearingAccountList = New List(Of Account)
		qboCashDropAccountList = New List(Of Account)
		qboInvAdjustAccountList = New List(Of Account)
		qboNonInventoryItemList = New List(Of Item)											' INVENTORY ITEM PROCESSING 
		qboInvAssetAccountList = New List(Of Account)										' INVENTORY ITEM PROCESSING 
		qboCOGSAccountList = New List(Of Account)											' INVENTORY ITEM PROCESSING 
	End Sub
	''' <summary>
	''' Reads the current control values into a new BlazeEntity. A blank ID label gives Id =
	''' Nothing, and any other text must parse as a GUID or Guid.Parse throws FormatException. A
	''' combo with no selection gives Nothing for SelectedValue.
	''' </summary>
	Private Function SetEntityFromEntry() As BlazeEntity
		Dim entityReturn As New BlazeEntity
		If String.IsNullOrEmpty(lblEntityID.Text) Then
			entityReturn.Id = Nothing
		Else
			entityReturn.Id = Guid.Parse(lblEntityID.Text)
		End If
		entityReturn.EntityName = txtEntityName.Text.Trim
		entityReturn.ShopKey = txtShopKey.Text.Trim
		entityReturn.ShopKeyValid = IsShopKeyValid
		entityReturn.ExciseInCOGS = cbExciseInCOGS.Checked
		entityReturn.QBORealmID = cmbEntityQBFile.SelectedValue
		entityReturn.QBClassID = cmbQBClass.SelectedValue
		entityReturn.QBDepartmentID = cmbQBDepartment.SelectedValue
		entityReturn.ShowDiscount = cbShowDiscount.Checked
		entityReturn.ShowReturn = cbShowReturn.Checked
		entityReturn.ShowRoundUp = cbRoundUp.Checked
		entityReturn.SeparateTax = cbSeparateTax.Checked
		entityReturn.ExciseinSaleAmount = cbExciseinSaleAmt.Checked
		entityReturn.DetailSalesCOGS = cbDetailSalesCOGS.Checked
		' .Date drops the time of day, so only the calendar date is stored.
		entityReturn.ReceiptLastProcessed = dtReceiptLastProcessed.Value.Date
		entityReturn.BillLastProcessed = dtBillLastProcessed.Value.Date
		entityReturn.BillCreditLastProcessed = dtBillCreditLastProcessed.Value.Date
		entityReturn.DropLastProcessed = dtDropLastProcessed.Value.Date
		entityReturn.InvAdjustLastProcessed = dtInvAdjustProcessed.Value.Date
		entityReturn.QBReceiptCustomerItemID = cmbSalesRecCustomer.SelectedValue
		entityReturn.QBDepositToAccountID = cmbDepositToAcct.SelectedValue
		entityReturn.QBCardFeesItemID = cmbCardFeesItem.SelectedValue
		entityReturn.QBDeliveryFeesItemID = cmbDeliveryFeesItem.SelectedValue
		entityReturn.QBCreditItemID = cmbCreditItem.SelectedValue
		entityReturn.QBAdjustmentItemID = cmbAdjustmentItem.SelectedValue
        entityReturn.QBTotalSalesOffsetItemID = cmbTotalSalesOffestItem.SelectedValue
		entityReturn.QBDiscountItemID = cmbDiscountItem.SelectedValue

        ' With no return item chosen (SelectedIndex -1), the ID is stored as an empty string
        ' instead of Nothing. The round-up item below follows the same rule.
        If Not cmbReturnItem.SelectedIndex < 0 Then
            entityReturn.QBReturnItemID = cmbReturnItem.SelectedValue
        Else
            entityReturn.QBReturnItemID = ""
        End If
		If Not cmbRoundUpItem.SelectedIndex < 0 Then
			entityReturn.QbRoundUpItemID = cmbRoundUpItem.SelectedValue
		Else
			entityReturn.QbRoundUpItemID = ""
		End If
		entityReturn.QbAdjItemID = cmbAdjItem.SelectedValue
		entityReturn.QbTipsItemID = cmbTipsItem.SelectedValue
		entityReturn.QbDeliveryDiscountItemID = cmbDeliveryDiscountItem.SelectedValue
		entityReturn.BreakoutAdultMedical = cbBreakoutAdultMedical.Checked
		' The suffixes are kept only when a grouping is chosen. For example, with no adult/medical
		' grouping selected, typed text such as "AU" is still saved as "" for AdultUseSuffix.
		If Not cmbGroupAdultMedicalBy.SelectedIndex < 0 Then
			entityReturn.GroupAdultMedicalBy = cmbGroupAdultMedicalBy.SelectedItem
			entityReturn.AdultUseSuffix = txtAdultUseSuffix.Text.Trim
			entityReturn.MedUseSuffix = txtMedUseSuffix.Text.Trim
		Else
			entityReturn.GroupAdultMedicalBy = ""
            entityReturn.AdultUseSuffix = ""
            entityReturn.MedUseSuffix = ""
		End If
		If Not cmbGroupMedicalThirdParty.SelectedIndex < 0 Then
			entityReturn.GroupMedicalThirdPartyBy = cmbGroupMedicalThirdParty.SelectedItem
            entityReturn.ThirdpartyUseSuffix = txtThirdPartyUseSuffix.Text.Trim
		Else
			entityReturn.GroupMedicalThirdPartyBy = ""
            entityReturn.ThirdpartyUseSuffix = ""
        End If
        ' When bills are not being processed, these fields are not assigned and keep whatever a
        ' new BlazeEntity holds by default.
        If processingBills Then
            entityReturn.QBBillAPAccountID = cmbBillAPAccount.SelectedValue
            entityReturn.QBBillExciseCOGSAccountID = cmbBillExciseCOGSAccount.SelectedValue
            entityReturn.QbBillFeesAccountID = cmbBillFeesAccount.SelectedValue
            entityReturn.QBBillOverrideAccountID = cmbBillOverrideAccount.SelectedValue
            entityReturn.AlwaysUsePONo = cbAlwaysUsePONo.Checked
            entityReturn.BillDate = cmbBillDate.SelectedItem
        End If
        If processingCashDrop Then
            entityReturn.QBDropClearingAccountID = cmbDropClearingAccount.SelectedValue
            ' Turns each data row of the cash drop grid into a Blaze value / QuickBooks list ID
            ' pair.
            Dim newXref As List(Of BlazeXref) = New List(Of BlazeXref)
            Dim rx As BlazeXref
            For Each row As DataGridViewRow In dgvDropXref.Rows
                If Not row.IsNewRow Then
                    rx = New BlazeXref
                    ' An empty cell is saved as "". The placeholder new row is skipped.
                    rx.BlazeValue = Convert.ToString(row.Cells(BlazeCashDropToFromIdx).Value).Trim
                    rx.QBListID = Convert.ToString(row.Cells(qbCashDropAcctIdx).Value)
                    newXref.Add(rx)
                End If
            Next
            ' Sorts without regard to case by comparing upper-cased values. For example, "safe",
            ' "Bank" and "atm" become "atm", "Bank", "safe". Lists of zero or one entry are left
            ' as they are.
            If newXref.Count > 1 Then newXref.Sort(Function(x, y) x.BlazeValue.ToUpper.CompareTo(y.BlazeValue.ToUpper))
            entityReturn.CashDropXref = newXref
        End If
        ' Builds the inventory adjustment cross-reference from its grid in the same way as the
        ' cash drop list, with the same case-insensitive sort.
        If processingInvAdjustment Then
            Dim newXref As List(Of BlazeXref) = New List(Of BlazeXref)
            Dim rx As BlazeXref
            For Each row As DataGridViewRow In dgvInvAdjustXref.Rows
                If Not row.IsNewRow Then
                    rx = New BlazeXref
                    rx.BlazeValue = Convert.ToString(row.Cells(BlazeInvAdjustReasonIdx).Value).Trim
                    rx.QBListID = Convert.ToString(row.Cells(qbInvAdjustReasonAcctIdx).Value)
                    newXref.Add(rx)
                End If
            Next
            If newXref.Count > 1 Then newXref.Sort(Function(x, y) x.BlazeValue.ToUpper.CompareTo(y.BlazeValue.ToUpper))
            entityReturn.InvAdjustXref = newXref
        End If
        Return entityReturn
	End Function
	''' <summary>
	''' Removes the entry at the listbox's selected index, which requires a selection. SaveSettings
	''' then persists the shorter list, the listbox is rebound to it, and ResetEntity clears the
	''' form last.
	''' </summary>
	Private Sub btnEntityDelete_Click(sender As Object, e As EventArgs) Handles btnEntityDelete.Click
		entitySettingsList.RemoveAt(lbEntity.SelectedIndex)
		SaveSettings()
		ResetEntityListbox()
		ResetEntity()
	End Sub
	''' <summary>
	''' Rebinds the listbox to entitySettingsList while initializing is True. Setting DataSource to
	''' Nothing first makes the listbox drop its old binding before the same list is attached again.
	''' </summary>
	Private Sub ResetEntityListbox()
		initializing = True
		lbEntity.DataSource = Nothing
		' A new binding context, so a list that has shrunk is not read at its old position.
		lbEntity.BindingContext = New BindingContext
		lbEntity.DataSource = entitySettingsList
		lbEntity.DisplayMember = "EntityName"
		lbEntity.ValueMember = "Id"
		initializing = False
	End Sub
End Class
