' Event handlers for the entity settings panel copy each control's value into currentEntity, and
' the panel's Validating handler compares currentEntity with initialEntity before focus leaves the
' panel. Most handlers return at once while the shared initializing flag is set, so filling the
' controls from a stored entity does not write back into it. The comparison checks the plain
' properties first and then each cross-reference list, and it ends by asking the user to add,
' update or discard the edits. The QuickBooks file combo also moves the application-wide active
' realm, passes stored tokens through UpdateQBOControls and saves the settings file.
Imports System.ComponentModel

Partial Public Class AppSettingsTree
    Inherits Form

    ''' <summary>
    ''' Setting e.Cancel is the only way this handler keeps focus inside the panel. A No answer, a
    ''' successful save or an unchanged entity all let focus move on. Nothing is checked when no row
    ''' of lbEntity is selected.
    ''' </summary>
    Private Sub panEntity_Validating(sender As Object, e As CancelEventArgs) Handles panEntity.Validating
        'This event is handled for validation of the data before the Expander changes

        If Me.lbEntity.SelectedIndex = -1 Then Exit Sub

        'Check if any changes were made
        Dim anyChanges As Boolean = False
        ' strAction is used only to word the prompt. The later Update test reads the button
        ' caption again instead of this variable.
        Dim strAction As String = ""
        ' The button caption decides the mode. "Add" gives "add", and any other caption is worded
        ' as "update".
        If Me.btnEntityAddUpdate.Text = "Add" Then
            strAction = "add"
        Else
            strAction = "update"
        End If
        'ignore these lists in the first comparison, they are checked below
        Dim ignoreList As New List(Of String)
        ' These six cross-reference lists are left out of the property-by-property comparison.
        ' Each one is compared below by its content, independent of the order its elements were
        ' added in.
        ignoreList.Add("ProductXref")
        ignoreList.Add("InvAssetProductXref")
        ignoreList.Add("PaymentItemXref")
        ignoreList.Add("TaxItemXref")
        ignoreList.Add("CashDropXref")
        ignoreList.Add("InvAdjustXref")
        ' anyChanges is True while the two entities still match. Each later block sets it to False
        ' when it finds a difference, and the prompt at the end runs only when it is False. The
        ' True result of CompareObjects is therefore taken as equality.
        anyChanges = AppMethodHelper.CompareObjects(Me.initialEntity, Me.currentEntity, ignoreList)

        'CashDropXref
        If anyChanges Then
            ' Nothing and an empty list count as the same. For example, initial Nothing with 2
            ' current items is a difference, but initial Nothing with 0 current items is not.
            If Me.initialEntity.CashDropXref Is Nothing AndAlso Me.currentEntity.CashDropXref Is Nothing Then
                'Both empty - no change
            ElseIf Me.initialEntity.CashDropXref Is Nothing Or Me.currentEntity.CashDropXref Is Nothing Then
                If Me.initialEntity.CashDropXref Is Nothing Then
                    If Me.currentEntity.CashDropXref.Count > 0 Then
                        anyChanges = False
                    End If
                Else
                    If Me.initialEntity.CashDropXref.Count > 0 Then
                        anyChanges = False
                    End If
                End If
            Else
                ' Lists of different lengths are a difference without any element being compared.
                If Me.initialEntity.CashDropXref.Count <> Me.currentEntity.CashDropXref.Count Then
                    anyChanges = False
                Else
                    'Check each object
                    Dim listInitialEntitySorted As List(Of AppClassHelper.BlazeXref) = Me.initialEntity.CashDropXref
                    ' The list variables refer to the entities' own lists, so Sort reorders
                    ' CashDropXref on both entities in place. Both are sorted by trimmed,
                    ' upper-cased BlazeValue so that element i of one lines up with element i of
                    ' the other. For example, " b1" and "B1" both sort under the key "B1".
                    listInitialEntitySorted.Sort(Function(x, y) x.BlazeValue.Trim.ToUpper.CompareTo(y.BlazeValue.Trim.ToUpper))

                    Dim listCurrentEntitySorted As List(Of AppClassHelper.BlazeXref) = Me.currentEntity.CashDropXref
                    listCurrentEntitySorted.Sort(Function(x, y) x.BlazeValue.Trim.ToUpper.CompareTo(y.BlazeValue.Trim.ToUpper))

                    ' Pairs are compared with no ignore list, and the loop stops at the first
                    ' mismatched pair with anyChanges False. Two empty lists skip the loop and
                    ' keep the flag True.
                    For i As Integer = 0 To listInitialEntitySorted.Count - 1
                        anyChanges = AppMethodHelper.CompareObjects(listInitialEntitySorted(i), listCurrentEntitySorted(i), Nothing)
                        If Not anyChanges Then Exit For
                    Next
                End If
            End If
        End If

        'InvAdjustXref
        If anyChanges Then
            ' InvAdjustXref goes through the same Nothing, empty, count and sorted element checks
            ' as CashDropXref.
            If Me.initialEntity.InvAdjustXref Is Nothing AndAlso Me.currentEntity.InvAdjustXref Is Nothing Then
                'Both empty - no change
            ElseIf Me.initialEntity.InvAdjustXref Is Nothing Or Me.currentEntity.InvAdjustXref Is Nothing Then
                If Me.initialEntity.InvAdjustXref Is Nothing Then
                    If Me.currentEntity.InvAdjustXref.Count > 0 Then
                        anyChanges = False
                    End If
                Else
                    If Me.initialEntity.InvAdjustXref.Count > 0 Then
                        anyChanges = False
                    End If
                End If
            Else
                If Me.initialEntity.InvAdjustXref.Count <> Me.currentEntity.InvAdjustXref.Count Then
                    anyChanges = False
                Else
                    'Check each object
                    Dim listInitialEntitySorted As List(Of AppClassHelper.BlazeXref) = Me.initialEntity.InvAdjustXref
                    ' Like the block above, this sorts the entity's own list in place.
                    listInitialEntitySorted.Sort(Function(x, y) x.BlazeValue.Trim.ToUpper.CompareTo(y.BlazeValue.Trim.ToUpper))

                    Dim listCurrentEntitySorted As List(Of AppClassHelper.BlazeXref) = Me.currentEntity.InvAdjustXref
                    listCurrentEntitySorted.Sort(Function(x, y) x.BlazeValue.Trim.ToUpper.CompareTo(y.BlazeValue.Trim.ToUpper))

                    For i As Integer = 0 To listInitialEntitySorted.Count - 1
                        anyChanges = AppMethodHelper.CompareObjects(listInitialEntitySorted(i), listCurrentEntitySorted(i), Nothing)
                        If Not anyChanges Then Exit For
                    Next
                End If
            End If
        End If

        'ProductXref
        If anyChanges Then
            ' ProductXref holds ProductXref elements, but they are still sorted and paired by
            ' BlazeValue.
            If Me.initialEntity.ProductXref Is Nothing AndAlso Me.currentEntity.ProductXref Is Nothing Then
                'Both empty - no change
            ElseIf Me.initialEntity.ProductXref Is Nothing Or Me.currentEntity.ProductXref Is Nothing Then
                If Me.initialEntity.ProductXref Is Nothing Then
                    If Me.currentEntity.ProductXref.Count > 0 Then
                        anyChanges = False
                    End If
                Else
                    If Me.initialEntity.ProductXref.Count > 0 Then
                        anyChanges = False
                    End If
                End If
            Else
                If Me.initialEntity.ProductXref.Count <> Me.currentEntity.ProductXref.Count Then
                    anyChanges = False
                Else
                    'Check each object
                    Dim listInitialEntitySorted As List(Of AppClassHelper.ProductXref) = Me.initialEntity.ProductXref
                    listInitialEntitySorted.Sort(Function(x, y) x.BlazeValue.Trim.ToUpper.CompareTo(y.BlazeValue.Trim.ToUpper))

                    Dim listCurrentEntitySorted As List(Of AppClassHelper.ProductXref) = Me.currentEntity.ProductXref
                    listCurrentEntitySorted.Sort(Function(x, y) x.BlazeValue.Trim.ToUpper.CompareTo(y.BlazeValue.Trim.ToUpper))

                    For i As Integer = 0 To listInitialEntitySorted.Count - 1
                        anyChanges = AppMethodHelper.CompareObjects(listInitialEntitySorted(i), listCurrentEntitySorted(i), Nothing)
                        If Not anyChanges Then Exit For
                    Next
                End If
            End If
        End If

        'InvAssetProductXref
        If anyChanges Then
            ' InvAssetProductXref is compared the same way, with its own element type.
            If Me.initialEntity.InvAssetProductXref Is Nothing AndAlso Me.currentEntity.InvAssetProductXref Is Nothing Then
                'Both empty - no change
            ElseIf Me.initialEntity.InvAssetProductXref Is Nothing Or Me.currentEntity.InvAssetProductXref Is Nothing Then
                If Me.initialEntity.InvAssetProductXref Is Nothing Then
                    If Me.currentEntity.InvAssetProductXref.Count > 0 Then
                        anyChanges = False
                    End If
                Else
                    If Me.initialEntity.InvAssetProductXref.Count > 0 Then
                        anyChanges = False
                    End If
                End If
            Else
                If Me.initialEntity.InvAssetProductXref.Count <> Me.currentEntity.InvAssetProductXref.Count Then
                    anyChanges = False
                Else
                    'Check each object
                    Dim listInitialEntitySorted As List(Of AppClassHelper.InvAssetProductXref) = Me.initialEntity.InvAssetProductXref
                    listInitialEntitySorted.Sort(Function(x, y) x.BlazeValue.Trim.ToUpper.CompareTo(y.BlazeValue.Trim.ToUpper))

                    Dim listCurrentEntitySorted As List(Of AppClassHelper.InvAssetProductXref) = Me.currentEntity.InvAssetProductXref
                    listCurrentEntitySorted.Sort(Function(x, y) x.BlazeValue.Trim.ToUpper.CompareTo(y.BlazeValue.Trim.ToUpper))

                    For i As Integer = 0 To listInitialEntitySorted.Count - 1
                        anyChanges = AppMethodHelper.CompareObjects(listInitialEntitySorted(i), listCurrentEntitySorted(i), Nothing)
                        If Not anyChanges Then Exit For
                    Next
                End If
            End If
        End If

        'PaymentItemXref
        If anyChanges Then
            ' PaymentItemXref holds PaymentXref elements, and they are paired by BlazeValue like
            ' the other lists.
            If Me.initialEntity.PaymentItemXref Is Nothing AndAlso Me.currentEntity.PaymentItemXref Is Nothing Then
                'Both empty - no change
            ElseIf Me.initialEntity.PaymentItemXref Is Nothing Or Me.currentEntity.PaymentItemXref Is Nothing Then
                If Me.initialEntity.PaymentItemXref Is Nothing Then
                    If Me.currentEntity.PaymentItemXref.Count > 0 Then
                        anyChanges = False
                    End If
                Else
                    If Me.initialEntity.PaymentItemXref.Count > 0 Then
                        anyChanges = False
                    End If
                End If
            Else
                If Me.initialEntity.PaymentItemXref.Count <> Me.currentEntity.PaymentItemXref.Count Then
                    anyChanges = False
                Else
                    'Check each object
                    Dim listInitialEntitySorted As List(Of AppClassHelper.PaymentXref) = Me.initialEntity.PaymentItemXref
                    listInitialEntitySorted.Sort(Function(x, y) x.BlazeValue.Trim.ToUpper.CompareTo(y.BlazeValue.Trim.ToUpper))

                    Dim listCurrentEntitySorted As List(Of AppClassHelper.PaymentXref) = Me.currentEntity.PaymentItemXref
                    listCurrentEntitySorted.Sort(Function(x, y) x.BlazeValue.Trim.ToUpper.CompareTo(y.BlazeValue.Trim.ToUpper))

                    For i As Integer = 0 To listInitialEntitySorted.Count - 1
                        anyChanges = AppMethodHelper.CompareObjects(listInitialEntitySorted(i), listCurrentEntitySorted(i), Nothing)
                        If Not anyChanges Then Exit For
                    Next
                End If
            End If
        End If

        'TaxItemXref
        If anyChanges Then
            ' TaxItemXref is the last list checked, and it is reached only if everything before it
            ' matched.
            If Me.initialEntity.TaxItemXref Is Nothing AndAlso Me.currentEntity.TaxItemXref Is Nothing Then
                'Both empty - no change
            ElseIf Me.initialEntity.TaxItemXref Is Nothing Or Me.currentEntity.TaxItemXref Is Nothing Then
                If Me.initialEntity.TaxItemXref Is Nothing Then
                    If Me.currentEntity.TaxItemXref.Count > 0 Then
                        anyChanges = False
                    End If
                Else
                    If Me.initialEntity.TaxItemXref.Count > 0 Then
                        anyChanges = False
                    End If
                End If
            Else
                If Me.initialEntity.TaxItemXref.Count <> Me.currentEntity.TaxItemXref.Count Then
                    anyChanges = False
                Else
                    'Check each object
                    Dim listInitialEntitySorted As List(Of AppClassHelper.BlazeXref) = Me.initialEntity.TaxItemXref
                    listInitialEntitySorted.Sort(Function(x, y) x.BlazeValue.Trim.ToUpper.CompareTo(y.BlazeValue.Trim.ToUpper))

                    Dim listCurrentEntitySorted As List(Of AppClassHelper.BlazeXref) = Me.currentEntity.TaxItemXref
                    listCurrentEntitySorted.Sort(Function(x, y) x.BlazeValue.Trim.ToUpper.CompareTo(y.BlazeValue.Trim.ToUpper))

                    For i As Integer = 0 To listInitialEntitySorted.Count - 1
                        anyChanges = AppMethodHelper.CompareObjects(listInitialEntitySorted(i), listCurrentEntitySorted(i), Nothing)
                        If Not anyChanges Then Exit For
                    Next
                End If
            End If
        End If

        ' The flag is False here only when some property or list differs.
        If Not anyChanges Then
            ' A Yes answer validates and stores the entity, and a No answer drops the edits.
            If MessageBox.Show("Entity changes have been made. Do you want to " & strAction & "  the changes?", "Unsaved changes", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes Then
                ' An empty result means the entity passed. Any text returned is the list of
                ' problems shown to the user.
                Dim strError As String = ValidateSettings("Entity")
                If String.IsNullOrEmpty(strError) Then
                    ' On update, the old copy is removed before the new one is added, so the list
                    ' never holds the entity twice. The removal uses the list box's selected
                    ' index, so the list box rows must follow the same order as
                    ' entitySettingsList.
                    If Me.btnEntityAddUpdate.Text = "Update" Then
                        entitySettingsList.RemoveAt(Me.lbEntity.SelectedIndex)
                    End If
                    ' A new entity, or one whose Id is missing or empty, gets a fresh Guid before
                    ' it is stored.
                    If Me.currentEntity.Id Is Nothing OrElse Me.currentEntity.Id = Guid.Empty Then Me.currentEntity.Id = Guid.NewGuid
                    entitySettingsList.Add(currentEntity)
                    ' Re-sorting by EntityName keeps entitySettingsList in name order after the
                    ' add, before the list box and the edit fields are reset.
                    entitySettingsList.Sort(Function(x, y) x.EntityName.CompareTo(y.EntityName))
                    ResetEntityListbox()
                    ResetEntity()
                Else
                    MessageBox.Show("Please correct the following validation issues:" & vbLf & vbLf & strError)
                    ' Cancelling keeps focus in the panel so the user can correct the fields.
                    ' entitySettingsList is left untouched.
                    e.Cancel = True
                End If
            Else
                ' Answering No resets the entity fields, which drops the pending edits.
                ResetEntity()
            End If
        End If

    End Sub

    ''' <summary>
    ''' This handler has no initializing guard and runs on Validated. The shop key is therefore
    ''' copied only once the box loses focus and passes validation, not on each keystroke.
    ''' </summary>
    Private Sub txtShopKey_Validated(sender As Object, e As EventArgs) Handles txtShopKey.Validated

        Me.currentEntity.ShopKey = Me.txtShopKey.Text

    End Sub


    Private Sub cbExciseInCOGS_CheckedChanged(sender As Object, e As EventArgs) Handles cbExciseInCOGS.CheckedChanged

        ' Every guarded handler returns early during initializing, so loading values into the
        ' controls does not overwrite currentEntity.
        If Me.initializing Then Exit Sub

        Me.currentEntity.ExciseInCOGS = Me.cbExciseInCOGS.Checked

    End Sub

    ''' <summary>
    ''' Choosing a QuickBooks Online company updates currentEntity, and it also moves the
    ''' application-wide active realm, closing the previous one first.
    ''' </summary>
    Private Sub cmbEntityQBFile_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbEntityQBFile.SelectedIndexChanged

        If Me.initializing Then Exit Sub

        'Set global variable and disconnect from previous
        currentEntity.QBORealmID = Me.cmbEntityQBFile.SelectedValue

        'Disconnect from previous file
        If Not String.Equals(Me.currentEntity.QBORealmID, AppMethodHelper.ActiveQBORealmID) Then
            ' The closing notice appears only when some realm was active. In this code, clearing
            ' ActiveQBORealmID is the step that releases it.
            If Not String.IsNullOrEmpty(AppMethodHelper.ActiveQBORealmID) Then
                'Close connection to previous file
                Me.lblQBFileStatus.ForeColor = Color.Red
                Me.lblQBFileStatus.Text = "Closing Connection to " & currentEntity.EntityName
                ' Refresh repaints the label at once. The handler holds the UI thread, so without
                ' it the intermediate text would not be seen.
                Me.lblQBFileStatus.Refresh()
                AppMethodHelper.ActiveQBORealmID = ""
                Me.lblQBFileStatus.Text = "Not Connected"
                Me.lblQBFileStatus.Refresh()
            End If
        End If

        'No file selected - reset the entity
        If String.IsNullOrEmpty(Me.cmbEntityQBFile.SelectedValue) Then
            ' With no file chosen, the entity fields are reset and no tokens are looked up.
            ResetEntity()
        Else
            'Update any matching entities with the set tokens
            'Get the selected items - can only be one because it's unique
            Dim realm As String = Me.cmbEntityQBFile.SelectedItem.QBPathOrRealm
            Dim authTicketInfo As New QBOnlineHelper.QBOnlineHelper.AuthTicketInfo With {
                .realmId = realm
            }

            'Update the refreshtoken and authticket if there was a matching authticket for the reamid
            Dim qboInfoList = From akey In AppMethodHelper.appSettings.QBFileInfoList Where akey.QBPathOrRealm = authTicketInfo.realmId
            If qboInfoList.Count = 1 Then
                authTicketInfo.refreshToken = qboInfoList.Single().RefreshToken
                authTicketInfo.authTicket = qboInfoList.Single().AuthTicket
            End If

            'Update active root control variables
            UpdateQBOControls(authTicketInfo, Nothing)

            'If a match found and the tokens differed, update the appsettings
            If qboInfoList.Count = 1 Then
                qboInfoList.Single().RefreshToken = authTicketInfo.refreshToken
                qboInfoList.Single().AuthTicket = authTicketInfo.authTicket
                ' The settings path is rebuilt from the shared folder box and the application's
                ' product name plus ".XML", and the application-wide file name is updated to
                ' match.
                AppMethodHelper.strXMLAppSettingsFullFileName = CommonMethod.BuildFullFilename(Me.txtSharedFolder.Text, My.Application.Info.ProductName & ".XML", "\")
                'Save settings to the shared folder file
                Try
                    AppMethodHelper.appSettings.Save(AppMethodHelper.strXMLAppSettingsFullFileName)
                Catch ex As Exception
                    Dim strMessage As String = "Error saving the updated Settings data" & vbLf & vbLf
                    ' When an inner exception exists, its message and stack trace are shown
                    ' instead of the outer exception's.
                    If ex.InnerException Is Nothing Then
                        strMessage = strMessage & ex.Message & vbLf & vbLf & ex.StackTrace
                    Else
                        strMessage = strMessage & ex.InnerException.Message & vbLf & vbLf & ex.InnerException.StackTrace
                    End If
                    ' A failed save is only reported. The in-memory tokens stay updated, and the
                    ' handler goes on to set the active realm.
                    MessageBox.Show(strMessage, "Settings File Save Error", MessageBoxButtons.OK)
                End Try
            End If
        End If

        ' The active realm is set after the optional reset, so it takes whatever QBORealmID
        ' currentEntity holds at this point.
        AppMethodHelper.ActiveQBORealmID = Me.currentEntity.QBORealmID

        ' The three mapping links are usable only while a realm is selected. LinkVisited is
        ' cleared either way, so every realm change starts with unvisited links.
        If String.IsNullOrEmpty(Me.currentEntity.QBORealmID) Then
            Me.lnkMapProducts.Enabled = False
            Me.lnkMapProducts.LinkVisited = False
            Me.lnkMapPayments.Enabled = False
            Me.lnkMapPayments.LinkVisited = False
            Me.lnkMapTaxes.Enabled = False
            Me.lnkMapTaxes.LinkVisited = False
        Else
            Me.lnkMapProducts.Enabled = True
            Me.lnkMapProducts.LinkVisited = False
            Me.lnkMapPayments.Enabled = True
            Me.lnkMapPayments.LinkVisited = False
            Me.lnkMapTaxes.Enabled = True
            Me.lnkMapTaxes.LinkVisited = False
        End If

    End Sub

    Private Sub cmbQBClass_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbQBClass.SelectedIndexChanged

        If Me.initializing Then Exit Sub
        ' SelectedValue is assigned as is. A combo with no selection therefore stores Nothing
        ' rather than an empty string, and the same holds for the plain combo handlers below.
        currentEntity.QBClassID = Me.cmbQBClass.SelectedValue

    End Sub

    Private Sub cmbQBDepartment_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbQBDepartment.SelectedIndexChanged

        If Me.initializing Then Exit Sub
        currentEntity.QBDepartmentID = Me.cmbQBDepartment.SelectedValue

    End Sub

    Private Sub dtReceiptLastProcessed_ValueChanged(sender As Object, e As EventArgs) Handles dtReceiptLastProcessed.ValueChanged

        If Me.initializing Then Exit Sub
        ' .Date drops the time part, so a pick at 15:45 is stored as midnight of that day. The
        ' other last-processed pickers below do the same.
        currentEntity.ReceiptLastProcessed = Me.dtReceiptLastProcessed.Value.Date

    End Sub

    Private Sub dtBillLastProcessed_ValueChanged(sender As Object, e As EventArgs) Handles dtBillLastProcessed.ValueChanged

        If Me.initializing Then Exit Sub
        currentEntity.BillLastProcessed = Me.dtBillLastProcessed.Value.Date

    End Sub

    Private Sub dtBillCreditLastProcessed_ValueChanged(sender As Object, e As EventArgs) Handles dtBillCreditLastProcessed.ValueChanged

        If Me.initializing Then Exit Sub
        currentEntity.BillCreditLastProcessed = Me.dtBillCreditLastProcessed.Value.Date

    End Sub

    Private Sub dtDropLastProcessed_ValueChanged(sender As Object, e As EventArgs) Handles dtDropLastProcessed.ValueChanged
        If Me.initializing Then Exit Sub
        currentEntity.DropLastProcessed = Me.dtDropLastProcessed.Value.Date

    End Sub

    Private Sub dtInvAdjustProcessed_ValueChanged(sender As Object, e As EventArgs) Handles dtInvAdjustProcessed.ValueChanged

        If Me.initializing Then Exit Sub
        currentEntity.InvAdjustLastProcessed = Me.dtInvAdjustProcessed.Value.Date

    End Sub

    Private Sub cmbSalesRecCustomer_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbSalesRecCustomer.SelectedIndexChanged

        If Me.initializing Then Exit Sub
        ' This combo and the following account and item combos each write one ID into
        ' currentEntity, with no further checks.
        currentEntity.QBReceiptCustomerItemID = Me.cmbSalesRecCustomer.SelectedValue

    End Sub

    Private Sub cmbDepositToAcct_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbDepositToAcct.SelectedIndexChanged

        If Me.initializing Then Exit Sub
        currentEntity.QBDepositToAccountID = Me.cmbDepositToAcct.SelectedValue

    End Sub

    Private Sub cmbCardFeesItem_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbCardFeesItem.SelectedIndexChanged

        If Me.initializing Then Exit Sub
        currentEntity.QBCardFeesItemID = Me.cmbCardFeesItem.SelectedValue

    End Sub

    Private Sub cmbDeliveryFeesItem_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbDeliveryFeesItem.SelectedIndexChanged

        If Me.initializing Then Exit Sub
        currentEntity.QBDeliveryFeesItemID = Me.cmbDeliveryFeesItem.SelectedValue

    End Sub

    Private Sub cmbCreditItem_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbCreditItem.SelectedIndexChanged

        If Me.initializing Then Exit Sub
        currentEntity.QBCreditItemID = Me.cmbCreditItem.SelectedValue

    End Sub

    Private Sub cmbAdjustmentItem_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbAdjustmentItem.SelectedIndexChanged

        If Me.initializing Then Exit Sub
        currentEntity.QBAdjustmentItemID = Me.cmbAdjustmentItem.SelectedValue

    End Sub

    Private Sub cmbTotalSalesOffestItem_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbTotalSalesOffestItem.SelectedIndexChanged

        If Me.initializing Then Exit Sub
        ' The handler and control name use "Offest", while the entity property is
        ' QBTotalSalesOffsetItemID.
        currentEntity.QBTotalSalesOffsetItemID = Me.cmbTotalSalesOffestItem.SelectedValue

    End Sub

    Private Sub cbShowDiscount_CheckedChanged(sender As Object, e As EventArgs) Handles cbShowDiscount.CheckedChanged

        ' The guard runs before the availability check, so while initializing, a checked box is
        ' accepted even with no discount items.
        If Me.initializing Then Exit Sub

        'Check if items are available for valid control
        If Me.qboDiscountItemList.Count = 0 And Me.cbShowDiscount.Checked Then
            Me.cbShowDiscount.Checked = False
            MessageBox.Show("Discounts cannot be shown." & vbLf & "QuickBooks does not have an active Discount item.", "Show Discounts", MessageBoxButtons.OK)
        End If

        'add show discount to current entity record
        Me.currentEntity.ShowDiscount = Me.cbShowDiscount.Checked

        ' The discount item combo is hidden while the box is checked and shown while it is
        ' unchecked. The return and round-up boxes below work the other way round.
        If Me.cbShowDiscount.Checked Then
            Me.cmbDiscountItem.Visible = False
            Me.lblDiscountItem.Visible = False
        Else
            Me.cmbDiscountItem.Visible = True
            Me.lblDiscountItem.Visible = True
        End If
    End Sub

    Private Sub cmbDiscountItem_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbDiscountItem.SelectedIndexChanged

        If Me.initializing Then Exit Sub
        currentEntity.QBDiscountItemID = Me.cmbDiscountItem.SelectedValue

    End Sub

    Private Sub cbShowReturn_CheckedChanged(sender As Object, e As EventArgs) Handles cbShowReturn.CheckedChanged

        If Me.initializing Then Exit Sub

        'Check if items are available for valid control
        If Me.qboReturnItemList.Count = 0 And Me.cbShowReturn.Checked Then
            Me.cbShowReturn.Checked = False
            MessageBox.Show("Returns cannot be shown." & vbLf & "QuickBooks does not have an active item.", "Show Returns", MessageBoxButtons.OK)
        End If

        ' Unchecking clears both the selection and the stored return item ID, so the hidden combo
        ' never keeps an item. Setting SelectedIndex to -1 also raises
        ' cmbReturnItem_SelectedIndexChanged, which stores the same empty string.
        If Me.cbShowReturn.Checked = False Then
            Me.cmbReturnItem.SelectedIndex = -1
            Me.currentEntity.QBReturnItemID = ""
        End If
        'add show return to current entity record
        Me.currentEntity.ShowReturn = Me.cbShowReturn.Checked
        ' The label and combo are visible exactly while the box is checked.
        Me.lblReturnItem.Visible = Me.cbShowReturn.Checked
        Me.cmbReturnItem.Visible = Me.cbShowReturn.Checked

    End Sub
    Private Sub cbRoundUp_CheckedChanged(sender As Object, e As EventArgs) Handles cbRoundUp.CheckedChanged

        If Me.initializing Then Exit Sub

        'Check if items are available for valid control
        If Me.qboRoundUpItemList.Count = 0 And Me.cbRoundUp.Checked Then
            Me.cbRoundUp.Checked = False
            MessageBox.Show("Round Up cannot be shown." & vbLf & "QuickBooks does not have an active item.", "Show Round Up", MessageBoxButtons.OK)
        End If

        ' Unchecking clears the round-up selection and its stored ID. The nested cmbRoundUpItem
        ' handler also writes the empty string.
        If Me.cbRoundUp.Checked = False Then
            Me.cmbRoundUpItem.SelectedIndex = -1
            Me.currentEntity.QbRoundUpItemID = ""
        End If
        'add show round up to current entity record
        Me.currentEntity.ShowRoundUp = Me.cbRoundUp.Checked
        Me.lblRoundUpItem.Visible = Me.cbRoundUp.Checked
        Me.cmbRoundUpItem.Visible = Me.cbRoundUp.Checked

    End Sub
    Private Sub cbDetailSalesCOGS_CheckedChanged(sender As Object, e As EventArgs) Handles cbDetailSalesCOGS.CheckedChanged

        If Me.initializing Then Exit Sub

        'add DetailSalesCOGS to current entity record
        Me.currentEntity.DetailSalesCOGS = Me.cbDetailSalesCOGS.Checked

    End Sub

    Private Sub cmbReturnItem_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbReturnItem.SelectedIndexChanged

        If Me.initializing Then Exit Sub

        ' A cleared combo stores an empty string rather than SelectedValue, which is Nothing when
        ' nothing is selected. This keeps a cleared return item as "" to match the value the
        ' checkbox handler writes.
        If Me.cmbReturnItem.SelectedIndex >= 0 Then
            currentEntity.QBReturnItemID = cmbReturnItem.SelectedValue
        Else
            currentEntity.QBReturnItemID = ""
        End If

    End Sub

    Private Sub cmbRoundUpItem_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbRoundUpItem.SelectedIndexChanged

        If Me.initializing Then Exit Sub

        ' The round-up item uses the same rule: index -1 stores "", and any selection stores its
        ' value.
        If Me.cmbRoundUpItem.SelectedIndex >= 0 Then
            currentEntity.QbRoundUpItemID = cmbRoundUpItem.SelectedValue
        Else
            currentEntity.QbRoundUpItemID = ""
        End If

    End Sub

    Private Sub cmbAdjItem_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbAdjItem.SelectedIndexChanged

        If Me.initializing Then Exit Sub

        ' The adjustment item combo stores "" when cleared, in the same way.
        If Me.cmbAdjItem.SelectedIndex >= 0 Then
            currentEntity.QbAdjItemID = cmbAdjItem.SelectedValue
        Else
            currentEntity.QbAdjItemID = ""
        End If

    End Sub

    Private Sub cmbTipsItems_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbTipsItem.SelectedIndexChanged

        If Me.initializing Then Exit Sub

        ' The tips item combo stores "" when cleared, in the same way.
        If Me.cmbTipsItem.SelectedIndex >= 0 Then
            currentEntity.QbTipsItemID = cmbTipsItem.SelectedValue
        Else
            currentEntity.QbTipsItemID = ""
        End If

    End Sub
    Private Sub cmbDeliveryDiscountItems_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbDeliveryDiscountItem.SelectedIndexChanged

        If Me.initializing Then Exit Sub

        ' The delivery discount item combo stores "" when cleared, in the same way.
        If Me.cmbDeliveryDiscountItem.SelectedIndex >= 0 Then
            currentEntity.QbDeliveryDiscountItemID = cmbDeliveryDiscountItem.SelectedValue
        Else
            currentEntity.QbDeliveryDiscountItemID = ""
        End If

    End Sub

    Private Sub cmbBillAPAccount_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbBillAPAccount.SelectedIndexChanged

        If Me.initializing Then Exit Sub

        ' The bill account combos store SelectedValue directly, without the empty-string handling
        ' used for the item combos above.
        currentEntity.QBBillAPAccountID = Me.cmbBillAPAccount.SelectedValue

    End Sub

    Private Sub cmbBillExciseCOGSAccount_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbBillExciseCOGSAccount.SelectedIndexChanged

        If Me.initializing Then Exit Sub

        currentEntity.QBBillExciseCOGSAccountID = Me.cmbBillExciseCOGSAccount.SelectedValue

    End Sub

    Private Sub cmbBillFeesAccount_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbBillFeesAccount.SelectedIndexChanged

        If Me.initializing Then Exit Sub

        ' The fees account ID is written to QbBillFeesAccountID. That property's casing differs
        ' from the neighbouring QBBill properties.
        currentEntity.QbBillFeesAccountID = Me.cmbBillFeesAccount.SelectedValue

    End Sub

    Private Sub cmbBillOverrideAccount_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbBillOverrideAccount.SelectedIndexChanged

        If Me.initializing Then Exit Sub

        ' The override account is the last bill setting. Like the others, it is written only when
        ' not initializing.
        currentEntity.QBBillOverrideAccountID = Me.cmbBillOverrideAccount.SelectedValue

    End Sub


End Class
