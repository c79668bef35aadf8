' Handlers on a settings form that copy control and grid edits into the shared currentEntity
' object and maintain the list of QuickBooks file records. Two cross-reference grids, one for cash
' drops and one for inventory adjustments, check each row for a non-blank, case-insensitively
' unique Blaze value and a chosen account before it commits. Once a row commits, the whole list is
' rebuilt from the grid, sorted, and assigned to currentEntity. The QB Files section loads a
' selected record from saved settings into text boxes, copies the boxes back into
' currentQBFileInfo, and persists the list through SaveSettings. The shared initializing flag
' makes handlers skip their work while code changes controls, so any handler that sets it must
' clear it again.
Imports System.IO
Imports Intuit.Ipp.Data
Imports Blaze_to_QBO.AppClassHelper
Imports QBOnlineHelper.QBOnlineHelper
Imports Blaze_to_QBO.CommonMethod
Imports Blaze_to_QBO.AppMethodHelper

Partial Public Class AppSettingsTree
    Inherits System.Windows.Forms.Form

#Region "Cash Drop Xref Table"

    ''' <summary>
    ''' Runs before a row commits; setting e.Cancel keeps focus on the row until it is fixed.
    ''' Comparisons use the trimmed, upper-cased FormattedValue, so " bank" and "BANK" count as the
    ''' same Blaze value. The grid's uncommitted new row is never checked.
    ''' </summary>
    Private Sub dgvDropXref_RowValidating(sender As Object, e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles dgvDropXref.RowValidating
        If Not initializing Then
            If Not (dgvDropXref.Rows(e.RowIndex).IsNewRow) Then
                Dim blaze_value As String = dgvDropXref.Rows(e.RowIndex).Cells(BlazeCashDropToFromIdx).FormattedValue.ToString.Trim.ToUpper
                Dim qb_account As String = ""
                ' An account cell with no selection holds Nothing, and calling ToString on it
                ' would throw, so it is left as the empty string instead.
                If Not (dgvDropXref.Rows(e.RowIndex).Cells(qbCashDropAcctIdx).Value Is Nothing) Then
                    qb_account = dgvDropXref.Rows(e.RowIndex).Cells(qbCashDropAcctIdx).Value.ToString.Trim.ToUpper
                End If

                ' Or evaluates both tests. When both values are blank, only the blank Blaze value
                ' message is shown.
                If String.IsNullOrEmpty(blaze_value) Or String.IsNullOrEmpty(qb_account) Then
                    If String.IsNullOrEmpty(blaze_value) Then
                        MessageBox.Show("The Blaze To/From value cannot be blank")
                    Else
                        MessageBox.Show("Please select a QuickBooks G/L Account")
                    End If
                    e.Cancel = True
                Else
                    ' For Each gives no index, so i counts rows in Rows order and equals each
                    ' row's index. This lets the row being edited be skipped so it does not match
                    ' itself. For example, when editing row 2 of rows 0 to 3, only rows 0, 1 and 3
                    ' are compared.
                    Dim i As Integer = 0
                    For Each row As DataGridViewRow In dgvDropXref.Rows
                        If Not (row.IsNewRow) And (e.RowIndex <> i) Then
                            ' The loop does not stop at the first match, so every other row
                            ' holding the same value raises its own message.
                            If row.Cells(BlazeCashDropToFromIdx).FormattedValue.ToString.Trim.ToUpper = blaze_value Then
                                MessageBox.Show("The Blaze To/From value '" & row.Cells(BlazeCashDropToFromIdx).FormattedValue.ToString.Trim & "' is already in the cross reference table.")
                                e.Cancel = True
                            End If
                        End If
                        i = i + 1
                    Next
                End If
            End If
        End If


    End Sub

    ''' <summary>
    ''' Rebuilds the complete list from every committed row instead of patching one entry, so edits
    ''' and removals are all reflected. Uses Value rather than FormattedValue, and calls ToString on
    ''' both cells, so each committed row needs non-Nothing cells.
    ''' </summary>
    Private Sub dgvDropXref_RowValidated(sender As Object, e As DataGridViewCellEventArgs) Handles dgvDropXref.RowValidated
        If Not initializing Then
            Dim xref As New List(Of BlazeXref)

            For Each row As DataGridViewRow In dgvDropXref.Rows
                If Not (row.IsNewRow) Then
                    Dim entry As New BlazeXref
                    entry.BlazeValue = row.Cells(BlazeCashDropToFromIdx).Value.ToString.Trim
                    entry.QBListID = row.Cells(qbCashDropAcctIdx).Value.ToString
                    xref.Add(entry)
                End If
            Next
            'sort here
            If xref.Count > 1 Then
                xref.Sort(Function(x, y) x.BlazeValue.ToUpper.CompareTo(y.BlazeValue.ToUpper))
            End If
            ' Replaces the entity's list wholesale with the freshly built one.
            currentEntity.CashDropXref = xref
        End If
    End Sub

    ''' <summary>
    ''' Puts an empty string rather than Nothing in the new row's account cell. Later reads of that
    ''' cell therefore see "" until an account is chosen.
    ''' </summary>
    Private Sub dgvDropXref_RowEnter(sender As Object, e As DataGridViewCellEventArgs) Handles dgvDropXref.RowEnter
        If Not (initializing) Then
            If (dgvDropXref.Rows(e.RowIndex).IsNewRow) Then
                dgvDropXref.Rows(e.RowIndex).Cells(qbCashDropAcctIdx).Value = ""
            End If
        End If

    End Sub

    ''' <summary>
    ''' Stores the chosen account's SelectedValue, not its display text.
    ''' </summary>
    Private Sub cmbDropClearingAccount_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbDropClearingAccount.SelectedIndexChanged
        If Not initializing Then
            currentEntity.QBDropClearingAccountID = CStr(cmbDropClearingAccount.SelectedValue)
        End If
    End Sub

#End Region

#Region "Inventory Adjustment Xref Table"

    ''' <summary>
    ''' Same checks as the cash drop grid, applied to the inventory adjustment reason column and its
    ''' COGS account column.
    ''' </summary>
    Private Sub dgvInvAdjustXref_RowValidating(sender As Object, e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles dgvInvAdjustXref.RowValidating
        If Not initializing Then
            If Not (dgvInvAdjustXref.Rows(e.RowIndex).IsNewRow) Then
                Dim blaze_value As String = dgvInvAdjustXref.Rows(e.RowIndex).Cells(BlazeInvAdjustReasonIdx).FormattedValue.ToString.Trim.ToUpper
                Dim qb_account As String = ""
                If Not (dgvInvAdjustXref.Rows(e.RowIndex).Cells(qbInvAdjustReasonAcctIdx).Value Is Nothing) Then
                    qb_account = dgvInvAdjustXref.Rows(e.RowIndex).Cells(qbInvAdjustReasonAcctIdx).Value.ToString.Trim.ToUpper
                End If

                If String.IsNullOrEmpty(blaze_value) Or String.IsNullOrEmpty(qb_account) Then
                    If String.IsNullOrEmpty(blaze_value) Then
                        MessageBox.Show("The Blaze Inv Adjust Reason value cannot be blank")
                    Else
                        MessageBox.Show("Please select a QuickBooks COGS Account")
                    End If
                    e.Cancel = True
                Else
                    ' i tracks the row index, so the edited row is skipped when looking for
                    ' duplicates.
                    Dim i As Integer = 0
                    For Each row As DataGridViewRow In dgvInvAdjustXref.Rows
                        If Not (row.IsNewRow) And (e.RowIndex <> i) Then
                            If row.Cells(BlazeInvAdjustReasonIdx).FormattedValue.ToString.Trim.ToUpper = blaze_value Then
                                MessageBox.Show("The Blaze Inventory Adjust value '" & row.Cells(BlazeInvAdjustReasonIdx).FormattedValue.ToString.Trim & "' is already in the cross reference table.")
                                e.Cancel = True
                            End If
                        End If
                        i = i + 1
                    Next
                End If
            End If
        End If


    End Sub

    ''' <summary>
    ''' Rebuilds, sorts case-insensitively, and assigns the full inventory adjustment list, exactly
    ''' as the cash drop grid does.
    ''' </summary>
    Private Sub dgvInvAdjustXref_RowValidated(sender As Object, e As DataGridViewCellEventArgs) Handles dgvInvAdjustXref.RowValidated
        If Not initializing Then
            Dim xref As New List(Of BlazeXref)

            For Each row As DataGridViewRow In dgvInvAdjustXref.Rows
                If Not (row.IsNewRow) Then
                    Dim entry As New BlazeXref
                    entry.BlazeValue = row.Cells(BlazeInvAdjustReasonIdx).Value.ToString.Trim
                    entry.QBListID = row.Cells(qbInvAdjustReasonAcctIdx).Value.ToString
                    xref.Add(entry)
                End If
            Next
            'sort here
            If xref.Count > 1 Then
                xref.Sort(Function(x, y) x.BlazeValue.ToUpper.CompareTo(y.BlazeValue.ToUpper))
            End If
            currentEntity.InvAdjustXref = xref
        End If
    End Sub

    ''' <summary>
    ''' Pre-fills the account cell of the new row with an empty string, as the cash drop grid does.
    ''' </summary>
    Private Sub dgvInvAdjustXref_RowEnter(sender As Object, e As DataGridViewCellEventArgs) Handles dgvInvAdjustXref.RowEnter
        If Not (initializing) Then
            If (dgvInvAdjustXref.Rows(e.RowIndex).IsNewRow) Then
                dgvInvAdjustXref.Rows(e.RowIndex).Cells(qbInvAdjustReasonAcctIdx).Value = ""
            End If
        End If

    End Sub

#End Region

#Region "Maintain Files (QB Files tabpage)"


    ''' <summary>
    ''' Fills the screen from the first CompanyInfo and the auth ticket, so compInfoList must hold
    ''' at least one entry or Item(0) throws. The path label is switched to "QBO Realm" because the
    ''' box now holds the realm id. Enabling Save lets the fetched values be stored.
    ''' </summary>
    Private Sub UpdateOnLineScreenFields(_authTicketInfo As AuthTicketInfo, compInfoList As List(Of CompanyInfo))
        txtQBCompanyName.Text = compInfoList.Item(0).CompanyName
        lblQBPathOrRealm.Text = "QBO Realm"
        txtQBPathOrRealm.Text = _authTicketInfo.realmId
        txtQBVersion.Text = compInfoList.Item(0).domain
        TxtAuthTicket.Text = _authTicketInfo.authTicket
        TxtRefreshToken.Text = _authTicketInfo.refreshToken

        btnSaveQBFiles.Enabled = True
    End Sub
    ''' <summary>
    ''' With a list item selected, that record is removed and the rebuilt one is added, which
    ''' replaces the record instead of duplicating it. This relies on the list box index matching
    ''' the record's position in qbFileInfoList. A blank company name skips the list update, but
    ''' settings are still saved and the screen is still reset.
    ''' </summary>
    Private Sub btnSaveQBFiles_Click(sender As Object, e As EventArgs) Handles btnSaveQBFiles.Click
        changemode = True
        If txtQBCompanyName.Text <> "" Then
            If (lbQBFiles.SelectedIndex >= 0) Then
                qbFileInfoList.RemoveAt(lbQBFiles.SelectedIndex)
            End If

            SetQBFileFromEntry()
            qbFileInfoList.Add(currentQBFileInfo)
            ' String.CompareTo is culture-aware and case-sensitive, so the order follows the
            ' current culture's rules.
            qbFileInfoList.Sort(Function(x, y) x.QBCompanyname.CompareTo(y.QBCompanyname))
        End If
        SaveSettings()
        ResetQBFilesListbox()
        ClearQBInfoFields()
        btnDelete.Enabled = False
    End Sub

    ''' <summary>
    ''' Copies every QB file text box into currentQBFileInfo and creates the object first if it is
    ''' Nothing.
    ''' </summary>
    Private Sub SetQBFileFromEntry()
        If currentQBFileInfo Is Nothing Then currentQBFileInfo = New QBFileInfo
        Dim tempID As Guid = Guid.Empty

        ' TryParse leaves tempID as Guid.Empty when the text is not a GUID. Any unparsable id,
        ' such as "abc", therefore gets a brand-new Guid in the next step.
        Guid.TryParse(txtQBFileID.Text, tempID)

        If String.IsNullOrEmpty(txtQBFileID.Text) Or tempID = Guid.Empty Then
            currentQBFileInfo.Id = Guid.NewGuid
        Else
            currentQBFileInfo.Id = tempID
        End If
        currentQBFileInfo.QBCompanyname = txtQBCompanyName.Text
        currentQBFileInfo.QBPathOrRealm = txtQBPathOrRealm.Text
        currentQBFileInfo.QBVersion = txtQBVersion.Text
        currentQBFileInfo.ReportingUser = txtQBReportUser.Text
        currentQBFileInfo.ReportingPassword = txtQBReportPassword.Text
        currentQBFileInfo.AuthTicket = TxtAuthTicket.Text
        currentQBFileInfo.RefreshToken = TxtRefreshToken.Text
        ' Active is stored as the inverse of the Inactive check box.
        If cbInactive.Checked Then
            currentQBFileInfo.Active = False
        Else
            'should be active
            currentQBFileInfo.Active = True
        End If
    End Sub

    ''' <summary>
    ''' Removes the record at the list box index, saves, and resets the screen; nothing happens when
    ''' no item is selected.
    ''' </summary>
    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        If (lbQBFiles.SelectedIndex >= 0) Then
            qbFileInfoList.RemoveAt(lbQBFiles.SelectedIndex)
            changemode = False
            SaveSettings()
            ResetQBFilesListbox()
            ClearQBInfoFields()
            btnDelete.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Before switching records, this checks for unsaved edits by comparing the initial and current
    ''' records, ignoring ValidTransferAccounts. Answering No restores the previous selection and
    ''' leaves the edits in place. Otherwise the chosen record is reloaded from the saved settings
    ''' file and shown.
    ''' </summary>
    Private Sub lbQBFiles_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lbQBFiles.SelectedIndexChanged
        If initializing Then Exit Sub

        Dim strKey As String = ""

        strKey = ""


        btnDelete.Enabled = True
        btnSaveQBFiles.Enabled = True
        Dim ignorelist As New List(Of String)

        ignorelist.Add("ValidTransferAccounts")


        If Not (CompareObjects(initialQBFileInfo, currentQBFileInfo, ignorelist)) Then

            Dim result = MessageBox.Show("Cancel current changes?", "Pending Changes", MessageBoxButtons.YesNo)
            Select Case result
                Case DialogResult.Yes
                    'if yes , continue.
                Case DialogResult.No

                    ' Setting SelectedIndex raises this handler again. With initializing True,
                    ' that nested call exits at its first line, so the revert cannot prompt a
                    ' second time.
                    initializing = True
                    lbQBFiles.SelectedIndex = lbQBFileInfoLastIndex
                    initializing = False
                    Return
            End Select

        End If


        If (lbQBFiles.SelectedIndex >= 0) Then
            ' Drops the in-memory record so pending edits are discarded before the reload.
            currentQBFileInfo = New QBFileInfo
            btnSaveQBFiles.Enabled = False
            ' Reads settings again from CommonDataFolder, so the shown record matches what is
            ' saved rather than earlier unsaved edits.
            appSettings = New AppSettings(My.Settings.CommonDataFolder)

            ' Skips the reload when the selected item's text already equals the displayed company
            ' name, ignoring case.
            If Not (lbQBFiles.Text.ToUpper = txtQBCompanyName.Text.Trim.ToUpper) Then
                Dim qbfile As QBFileInfo = appSettings.GetQBFile(lbQBFiles.SelectedItem.Id)
                If Not String.IsNullOrEmpty(qbfile.QBCompanyname) Then
                    ' initializing stays True while the boxes and check box are filled, so their
                    ' change handlers do not write to the entity.
                    initializing = True
                    Dim id = qbfile.Id
                    If Not qbfile.Id.HasValue Then
                        lbQBFiles.Text = ""
                    Else
                        lbQBFiles.Text = qbfile.Id.ToString
                    End If

                    txtQBFileID.Text = qbfile.Id.Value.ToString
                    txtQBCompanyName.Text = qbfile.QBCompanyname
                    txtQBPathOrRealm.Text = qbfile.QBPathOrRealm
                    txtQBVersion.Text = qbfile.QBVersion
                    '2020-09-18
                    txtQBReportUser.Text = qbfile.ReportingUser
                    txtQBReportPassword.Text = qbfile.ReportingPassword
                    TxtAuthTicket.Text = qbfile.AuthTicket
                    TxtRefreshToken.Text = qbfile.RefreshToken
                    If qbfile.Active Then
                        cbInactive.Checked = False
                    Else
                        cbInactive.Checked = True
                    End If
                    ' Set the currentQBFileInfo to be the same as the display
                    SetQBFileFromEntry()

                    initializing = False

                End If
            End If

            ' Remembers this index so a later No answer can restore it.
            lbQBFileInfoLastIndex = lbQBFiles.SelectedIndex
        Else
            btnSaveQBFiles.Enabled = False
            btnDelete.Enabled = False

        End If

        If (lbQBFiles.SelectedIndex < 0) Then
            btnDelete.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Shows the box's full text as a tooltip on hover.
    ''' </summary>
    Private Sub txtQBPathOrRealm_MouseHover(sender As System.Object, e As System.EventArgs) Handles txtQBPathOrRealm.MouseHover
        ToolTip1.SetToolTip(txtQBPathOrRealm, txtQBPathOrRealm.Text)
    End Sub


#End Region

    ''' <summary>
    ''' The map dialog gets this form through LoadSettings before it opens. ShowDialog blocks until
    ''' the dialog closes. A form shown with ShowDialog is not disposed when it closes, so Dispose
    ''' is called here.
    ''' </summary>
    Private Sub lnkMapPayments_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lnkMapPayments.LinkClicked
        Dim map As New PaymentItemMap
        map.LoadSettings(Me)
        map.ShowDialog()
        map.Dispose()
        lnkMapPayments.LinkVisited = True

    End Sub

    Private Sub lnkMapTaxes_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lnkMapTaxes.LinkClicked
        Dim map As New TaxItemMap
        map.LoadSettings(Me)
        map.ShowDialog()
        map.Dispose()
        lnkMapTaxes.LinkVisited = True

    End Sub

    ''' <summary>
    ''' Builds the settings file path as the shared folder plus the product name with ".XML". When
    ''' that file exists, appSettings is replaced with its contents. The folder is then stored in
    ''' My.Settings before the folder setup and SaveSettings run, and the form closes.
    ''' </summary>
    Private Sub btnUpdate_Click(sender As Object, e As EventArgs) Handles btnUpdate.Click
        strXMLAppSettingsFullFileName = CStr(BuildFullFilename(txtSharedFolder.Text, My.Application.Info.ProductName & ".XML", "\"))
        If File.Exists(strXMLAppSettingsFullFileName) Then
            appSettings = Deserialize(Of AppSettings)(strXMLAppSettingsFullFileName)
        End If
        My.Settings.CommonDataFolder = txtSharedFolder.Text.Trim
        My.Settings.Save()

        EstablishFoldersAndFiles()
        SaveSettings()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Both IsShopKeyValid and currentEntity.ShopKeyValid are set on every result, so a failed
    ''' retest revokes an earlier success and disables the mapping links again. A failure shows no
    ''' message.
    ''' </summary>
    Private Sub btnAPITest_Click(sender As Object, e As EventArgs) Handles btnAPITest.Click
        Dim rslt As Boolean
        rslt = BlazeAPIHelper.BlazeAPI.TestConnection("YOUR_PARTNER_API_KEY", txtShopKey.Text)

        If rslt Then
            MessageBox.Show("API Connection Successful")
            lnkMapPayments.Enabled = True
            lnkMapTaxes.Enabled = True
            IsShopKeyValid = True
            currentEntity.ShopKeyValid = True
        Else
            IsShopKeyValid = False
            lnkMapPayments.Enabled = False
            lnkMapTaxes.Enabled = False
            currentEntity.ShopKeyValid = False
        End If
    End Sub

    ''' <summary>
    ''' Unchecking clears both grouping choices. Every toggle, in either direction, empties all
    ''' three suffix boxes and the entity's suffixes.
    ''' </summary>
    Private Sub cbBreakoutAdultMedical_CheckedChanged(sender As Object, e As EventArgs) Handles cbBreakoutAdultMedical.CheckedChanged
        If Not initializing Then

            If Not cbBreakoutAdultMedical.Checked Then
                ' Setting SelectedIndex to -1 raises the grouping combo's handler while
                ' initializing is False. That handler writes CStr of the missing item to the
                ' entity, so the entity's value is reset to "" right afterwards.
                cmbGroupAdultMedicalBy.SelectedIndex = -1
                currentEntity.GroupAdultMedicalBy = ""
            End If


            If Not cbBreakoutAdultMedical.Checked Then
                cmbGroupMedicalThirdParty.SelectedIndex = -1
                currentEntity.GroupMedicalThirdPartyBy = ""
            End If

            ' Visibility of every grouping and suffix control follows the check box.
            currentEntity.BreakoutAdultMedical = cbBreakoutAdultMedical.Checked
            lblMedicalGroupBy.Visible = cbBreakoutAdultMedical.Checked
            cmbGroupAdultMedicalBy.Visible = cbBreakoutAdultMedical.Checked
            currentEntity.BreakoutAdultMedical = cbBreakoutAdultMedical.Checked

            lblGroupMed3rdParty.Visible = cbBreakoutAdultMedical.Checked
            cmbGroupMedicalThirdParty.Visible = cbBreakoutAdultMedical.Checked
            lblAdultUseSuffix.Visible = cbBreakoutAdultMedical.Checked

            txtAdultUseSuffix.Visible = cbBreakoutAdultMedical.Checked
            lblMedUseSuffix.Visible = cbBreakoutAdultMedical.Checked
            txtMedUseSuffix.Visible = cbBreakoutAdultMedical.Checked
            lblthirdPartyUseSuffix.Visible = cbBreakoutAdultMedical.Checked
            txtThirdPartyUseSuffix.Visible = cbBreakoutAdultMedical.Checked
            txtAdultUseSuffix.Text = ""
            txtMedUseSuffix.Text = ""
            txtThirdPartyUseSuffix.Text = ""
            currentEntity.AdultUseSuffix = ""
            currentEntity.MedUseSuffix = ""
            currentEntity.ThirdpartyUseSuffix = ""

        End If
    End Sub

    ''' <summary>
    ''' Stores the chosen item's text. A cleared selection gives CStr of Nothing.
    ''' </summary>
    Private Sub cmbGroupAdultMedicalBy_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbGroupAdultMedicalBy.SelectedIndexChanged
        If Not initializing Then
            currentEntity.GroupAdultMedicalBy = CStr(cmbGroupAdultMedicalBy.SelectedItem)
        End If
    End Sub

    ''' <summary>
    ''' Also raised when the breakout check box clears this combo to -1. In that case SelectedItem
    ''' is Nothing, the test fails, and the else branch hides and empties the suffix.
    ''' </summary>
    Private Sub cmbGroupMedicalThirdParty_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbGroupMedicalThirdParty.SelectedIndexChanged
        If Not initializing Then
            currentEntity.GroupMedicalThirdPartyBy = CStr(cmbGroupMedicalThirdParty.SelectedItem)
            ' Only the "Standalone" grouping shows the third-party suffix. Any other choice hides
            ' it and empties its text box and the entity's suffix.
            If (cmbGroupMedicalThirdParty.SelectedItem = "Standalone") Then
                lblthirdPartyUseSuffix.Visible = True
                txtThirdPartyUseSuffix.Visible = True
            Else
                lblthirdPartyUseSuffix.Visible = False
                txtThirdPartyUseSuffix.Visible = False
                txtThirdPartyUseSuffix.Text = ""
                currentEntity.ThirdpartyUseSuffix = ""
            End If
        End If
    End Sub

    ''' <summary>
    ''' One draw handler shared by every listed combo box. Index -1 means there is no item to draw,
    ''' so it is skipped.
    ''' </summary>
    Private Sub cmbEntityQBFile_DrawItem(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) _
    Handles _
        cmbEntityQBFile.DrawItem,
        cmbReturnItem.DrawItem, cmbDiscountItem.DrawItem, cmbTotalSalesOffestItem.DrawItem,
        cmbSubtotalItem.DrawItem, cmbSalesRecCustomer.DrawItem, cmbQBDepartment.DrawItem, cmbRoundUpItem.DrawItem,
        cmbBillFeesAccount.DrawItem, cmbAdjItem.DrawItem, cmbTipsItem.DrawItem,
        cmbLoyaltyItem.DrawItem, cmbDeliveryFeesItem.DrawItem, cmbDeliveryDiscountItem.DrawItem,
        cmbBillAPAccount.DrawItem, cmbBillOverrideAccount.DrawItem, cmbDropClearingAccount.DrawItem,
        cmbInvAdjustCOGSAccount.DrawItem, cmbInvAdjustInvAssetAccount.DrawItem, cmbQBClass.DrawItem,
         cmbBillExciseCOGSAccount.DrawItem, cmbCardFeesItem.DrawItem

        If e.Index >= 0 Then
            Dim Box As ComboBox = TryCast(sender, ComboBox)

            Dim item As Object = Box.Items(e.Index)
            ' GetItemText applies the box's display settings, so the drawn text matches what the
            ' box would show.
            Dim itemtext As String = Box.GetItemText(item)

            ' Draw the default background.
            e.DrawBackground()

            ' Draw the text for the item.
            Using brush As SolidBrush = New SolidBrush(e.ForeColor)
                e.Graphics.DrawString(itemtext, e.Font, brush, e.Bounds)
            End Using

            ' Each draw call shows this item's full text as a tooltip for 2000 ms, which keeps
            ' long names readable. The DropDownClosed handler hides it.
            ToolTip1.Show(itemtext, Box, 2000)
        End If

    End Sub

    ''' <summary>
    ''' The tooltip raised while drawing items is hidden when the list closes.
    ''' </summary>
    Private Sub cmbEntityQBFile_DropDownClosed(ByVal sender As System.Object, ByVal e As System.EventArgs) _
   Handles _
       cmbEntityQBFile.DropDownClosed,
       cmbReturnItem.DropDownClosed, cmbDiscountItem.DropDownClosed, cmbTotalSalesOffestItem.DropDownClosed,
       cmbSubtotalItem.DropDownClosed, cmbSalesRecCustomer.DropDownClosed, cmbQBDepartment.DropDownClosed,
       cmbRoundUpItem.DropDownClosed, cmbBillFeesAccount.DropDownClosed, cmbAdjItem.DropDownClosed,
       cmbTipsItem.DropDownClosed, cmbLoyaltyItem.DropDownClosed, cmbDeliveryFeesItem.DropDownClosed,
       cmbDeliveryDiscountItem.DropDownClosed,
        cmbBillAPAccount.DropDownClosed, cmbBillOverrideAccount.DropDownClosed, cmbDropClearingAccount.DropDownClosed,
        cmbInvAdjustCOGSAccount.DropDownClosed, cmbInvAdjustInvAssetAccount.DropDownClosed, cmbQBClass.DropDownClosed,
        cmbBillExciseCOGSAccount.DropDownClosed, cmbCardFeesItem.DropDownClosed

        Dim Box As ComboBox = TryCast(sender, ComboBox)

        ToolTip1.Hide(Box)

    End Sub

    ''' <summary>
    ''' Opens the product map dialog in the same load, show, dispose sequence as the other map
    ''' links.
    ''' </summary>
    Private Sub lnkMapProducts_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lnkMapProducts.LinkClicked
        Dim map As New ProductItemMap
        map.LoadSettings(Me)
        map.ShowDialog()
        map.Dispose()
        lnkMapProducts.LinkVisited = True
    End Sub

    ''' <summary>
    ''' Validated fires only after focus leaves the box and validation passes. The entity is
    ''' therefore updated once per edit rather than on every keystroke, and this handler does not
    ''' check initializing.
    ''' </summary>
    Private Sub txtAdultUseSuffix_Validated(sender As Object, e As EventArgs) Handles txtAdultUseSuffix.Validated
        currentEntity.AdultUseSuffix = txtAdultUseSuffix.Text
    End Sub

    Private Sub txtMedUseSuffix_Validated(sender As Object, e As EventArgs) Handles txtMedUseSuffix.Validated
        currentEntity.MedUseSuffix = txtMedUseSuffix.Text
    End Sub


    Private Sub txtThirdPartyUseSuffix_Validated(sender As Object, e As EventArgs) Handles txtThirdPartyUseSuffix.Validated
        currentEntity.ThirdpartyUseSuffix = txtThirdPartyUseSuffix.Text
    End Sub


    ''' <summary>
    ''' Copies the check box state to the entity, except while initializing.
    ''' </summary>
    Private Sub cbExciseinSaleAmt_CheckedChanged(sender As Object, e As EventArgs) Handles cbExciseinSaleAmt.CheckedChanged
        If Not initializing Then
            currentEntity.ExciseinSaleAmount = cbExciseinSaleAmt.Checked
        End If
    End Sub

    ''' <summary>
    ''' Copies the separate-tax check box state to the entity, except while initializing.
    ''' </summary>
    Private Sub cbSeparateTax_CheckedChanged(sender As Object, e As EventArgs) Handles cbSeparateTax.CheckedChanged
        If Not initializing Then
            currentEntity.SeparateTax = cbSeparateTax.Checked
        End If
    End Sub

    ''' <summary>
    ''' Opens the inventory asset account map dialog using the same sequence as the other map links.
    ''' </summary>
    Private Sub LnkMapInvAssetAccts_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LnkMapInvAssetAccts.LinkClicked
        Dim map As New InvAssetAcctMap
        map.LoadSettings(Me)
        map.ShowDialog()
        map.Dispose()
        LnkMapInvAssetAccts.LinkVisited = True
    End Sub

    ''' <summary>
    ''' Copies the check box state to AlwaysUsePONo, except while initializing.
    ''' </summary>
    Private Sub cbAlwaysUsePONo_CheckedChanged(sender As Object, e As EventArgs) Handles cbAlwaysUsePONo.CheckedChanged
        If Not initializing Then currentEntity.AlwaysUsePONo = cbAlwaysUsePONo.Checked
    End Sub

    Private Sub cmbBillDate_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbBillDate.SelectedIndexChanged
        ' Both conditions are always evaluated because And does not short-circuit. The Entity page
        ' replaces currentEntity when it is first shown.
        If Not initializing And Not IsNothing(currentEntity) Then
            currentEntity.BillDate = CStr(cmbBillDate.SelectedItem)
        End If
    End Sub

End Class
