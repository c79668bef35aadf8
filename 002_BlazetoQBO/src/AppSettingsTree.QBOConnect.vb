' Loads a selected entity's stored settings into the form and reconnects to its QuickBooks Online
' company, and handles the interactive QuickBooks Online login that identifies a company file. On
' an entity selection, the handler copies the entity's values from entitySettingsList into the
' controls. It then refreshes the access tokens for the realm shown in cmbEntityQBFile, writes any
' new tokens back into appSettings and saves them to the shared XML file. The login button handler
' creates qboConnection when it is still Nothing, which the entity handler needs before it can
' build its helper. Both handlers share the initializing flag, lbEntityLastIndex, ActiveQBORealmID
' and QBORealmID with the rest of the form.
Imports System.IO
Imports QBOnlineHelper.QBOnlineHelper
Imports APIHelper
Imports BlazeAPIHelper.BlazeAPI
Imports System.Threading
Imports Intuit.Ipp.Data

Partial Public Class AppSettingsTree
    Inherits Form

    Private Async Sub lbEntity_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lbEntity.SelectedIndexChanged

        ' The flag is raised whenever the code itself changes lbEntity, so that change does not
        ' rerun this handler.
        If initializing Then
            Exit Sub
        End If
        ' An enabled button labelled "Add" is taken to mean there are unsaved edits. On Cancel the
        ' previous index is restored with the flag set, so the handler is not entered again.
        If btnEntityAddUpdate.Enabled And btnEntityAddUpdate.Text = "Add" Then
            'Add button is enabled to make changes to the current Entity
            If MessageBox.Show("Current changes will be lost.",
                                           "Lost Data", MessageBoxButtons.OKCancel) = DialogResult.Cancel Then
                initializing = True
                lbEntity.SelectedIndex = lbEntityLastIndex
                initializing = False
                Exit Sub
            End If
        End If

        ' This runs every time the guards are passed, even when the selected index has not
        ' changed.
        EmptyLists()

        If lbEntityLastIndex <> lbEntity.SelectedIndex Then

            ' The names are compared trimmed and without regard to case. If lbEntity shows "Main
            ' Store" and the name box holds "main store ", loading is skipped, but the last index
            ' is still recorded below.
            If lbEntity.Text.ToUpper <> txtEntityName.Text.Trim.ToUpper Then
                txtEntityName.Text = lbEntity.Text

                ' Unlike the check above, this match is exact and case-sensitive.
                Dim foundEntities = From x In entitySettingsList
                       Where x.EntityName = lbEntity.Text
                       Select x

                ' Only a single match is loaded. With zero or duplicate matches the controls keep
                ' their old values, and the map links follow whatever IsShopKeyValid already held.
                If foundEntities.Count = 1 Then
                    'One Entity selected
                    Dim myAuthTick As AuthTicketInfo
                    ' The flag stays set while the controls below are filled, so handlers that
                    ' consult it treat these changes as programmatic.
                    initializing = True
                    ' The links stay disabled while loading and are turned back on after it only
                    ' if the shop key is valid.
                    lnkMapProducts.Enabled = False
                    lnkMapPayments.Enabled = False
                    lnkMapTaxes.Enabled = False

                    If foundEntities.Single.Id Is Nothing Then
                        lblEntityID.Text = ""
                    Else
                        lblEntityID.Text = foundEntities.Single.Id.ToString
                    End If

                    ' An empty shop key forces the key to be treated as invalid, whatever
                    ' ShopKeyValid is stored.
                    If String.IsNullOrEmpty(foundEntities.Single.ShopKey) Then
                        txtShopKey.Text = ""
                        IsShopKeyValid = False
                    Else
                        txtShopKey.Text = foundEntities.Single.ShopKey
                        IsShopKeyValid = foundEntities.Single.ShopKeyValid
                    End If


                    ' Each nullable setting that is Nothing is shown unchecked, and the same
                    ' pattern repeats below.
                    If foundEntities.Single.ExciseInCOGS Is Nothing Then
                        cbExciseInCOGS.Checked = False
                    Else
                        cbExciseInCOGS.Checked = foundEntities.Single.ExciseInCOGS
                    End If


                    ' When no realm is stored, the combo keeps its previous selection, and that
                    ' value is what the token lookup below uses.
                    If foundEntities.Single.QBORealmID IsNot Nothing Then
                        cmbEntityQBFile.SelectedValue = foundEntities.Single.QBORealmID
                    End If

                    ' DateTime.MinValue marks "never processed". It is shown as the picker's
                    ' MinDate because a DateTimePicker rejects a Value earlier than its MinDate.
                    If foundEntities.Single.ReceiptLastProcessed = DateTime.MinValue Then
                        dtReceiptLastProcessed.Value = dtReceiptLastProcessed.MinDate
                    Else
                        dtReceiptLastProcessed.Value = foundEntities.Single.ReceiptLastProcessed
                    End If

                    ' The bill dates and bill options are loaded only when bill processing is in
                    ' use; otherwise those controls keep their old values.
                    If processingBills Then
                        If foundEntities.Single.BillLastProcessed = DateTime.MinValue Then
                            dtBillLastProcessed.Value = dtBillLastProcessed.MinDate
                        Else
                            dtBillLastProcessed.Value = foundEntities.Single.BillLastProcessed
                        End If
                        If foundEntities.Single.BillCreditLastProcessed = DateTime.MinValue Then
                            dtBillCreditLastProcessed.Value = dtBillCreditLastProcessed.MinDate
                        Else
                            dtBillCreditLastProcessed.Value = foundEntities.Single.BillCreditLastProcessed
                        End If
                        If foundEntities.Single.AlwaysUsePONo Is Nothing Then
                            cbAlwaysUsePONo.Checked = False
                        Else
                            cbAlwaysUsePONo.Checked = foundEntities.Single.AlwaysUsePONo
                        End If

                        If foundEntities.Single.BillDate IsNot Nothing Then
                            cmbBillDate.SelectedItem = foundEntities.Single.BillDate
                        End If
                    End If

                    If foundEntities.Single.InvAdjustLastProcessed = DateTime.MinValue Then
                        dtInvAdjustProcessed.Value = dtInvAdjustProcessed.MinDate
                    Else
                        dtInvAdjustProcessed.Value = foundEntities.Single.InvAdjustLastProcessed
                    End If

                    If foundEntities.Single.ShowDiscount Is Nothing Then
                        cbShowDiscount.Checked = False
                    Else
                        cbShowDiscount.Checked = foundEntities.Single.ShowDiscount
                    End If

                    If foundEntities.Single.ShowReturn Is Nothing Then
                        cbShowReturn.Checked = False
                    Else
                        cbShowReturn.Checked = foundEntities.Single.ShowReturn
                    End If
                    ' The return item selector is shown only when returns are enabled.
                    lblReturnItem.Visible = cbShowReturn.Checked
                    cmbReturnItem.Visible = cbShowReturn.Checked

                    If foundEntities.Single.ShowRoundUp Is Nothing Then
                        cbRoundUp.Checked = False
                    Else
                        cbRoundUp.Checked = foundEntities.Single.ShowRoundUp
                    End If
                    lblRoundUpItem.Visible = cbRoundUp.Checked
                    cmbRoundUpItem.Visible = cbRoundUp.Checked

                    If foundEntities.Single.SeparateTax Is Nothing Then
                        cbSeparateTax.Checked = False
                    Else
                        cbSeparateTax.Checked = foundEntities.Single.SeparateTax
                    End If

                    If foundEntities.Single.ExciseinSaleAmount Is Nothing Then
                        cbExciseinSaleAmt.Checked = False
                    Else
                        cbExciseinSaleAmt.Checked = foundEntities.Single.ExciseinSaleAmount
                    End If

                    If foundEntities.Single.DetailSalesCOGS Is Nothing Then
                        cbDetailSalesCOGS.Checked = False
                    Else
                        cbDetailSalesCOGS.Checked = foundEntities.Single.DetailSalesCOGS
                    End If

                    If processingCashDrop Then
                        If foundEntities.Single.DropLastProcessed = DateTime.MinValue Then
                            dtDropLastProcessed.Value = dtDropLastProcessed.MinDate
                        Else
                            dtDropLastProcessed.Value = foundEntities.Single.DropLastProcessed
                        End If
                    End If

                    If foundEntities.Single.BreakoutAdultMedical Is Nothing Then
                        cbBreakoutAdultMedical.Checked = False
                    Else
                        cbBreakoutAdultMedical.Checked = foundEntities.Single.BreakoutAdultMedical
                    End If
                    cmbGroupAdultMedicalBy.Visible = cbBreakoutAdultMedical.Checked
                    cmbGroupMedicalThirdParty.Visible = cbBreakoutAdultMedical.Checked
                    txtAdultUseSuffix.Visible = cbBreakoutAdultMedical.Checked
                    txtMedUseSuffix.Visible = cbBreakoutAdultMedical.Checked
                    ' The third-party suffix box changes visibility only when grouping is
                    ' "Standalone"; otherwise it keeps its current visibility.
                    If cmbGroupMedicalThirdParty.SelectedItem = "Standalone" Then txtThirdPartyUseSuffix.Visible = cbBreakoutAdultMedical.Checked

                    If String.IsNullOrEmpty(foundEntities.Single.AdultUseSuffix) Then
                        txtAdultUseSuffix.Text = ""
                    Else
                        txtAdultUseSuffix.Text = foundEntities.Single.AdultUseSuffix
                    End If
                    If String.IsNullOrEmpty(foundEntities.Single.MedUseSuffix) Then
                        txtMedUseSuffix.Text = ""
                    Else
                        txtMedUseSuffix.Text = foundEntities.Single.MedUseSuffix
                    End If
                    If String.IsNullOrEmpty(foundEntities.Single.ThirdpartyUseSuffix) Then
                        txtThirdPartyUseSuffix.Text = ""
                    Else
                        txtThirdPartyUseSuffix.Text = foundEntities.Single.ThirdpartyUseSuffix
                    End If

                    ' String.Equals treats two Nothing values as equal, so two entities without a
                    ' realm do not trigger the disconnect message. The closing message shows the
                    ' name held in currentEntity.
                    If Not String.Equals(foundEntities.Single.QBORealmID, ActiveQBORealmID) Then
                        'Closing the QB File
                        If Not String.IsNullOrEmpty(ActiveQBORealmID) Then
                            lblQBFileStatus.ForeColor = Color.Red
                            lblQBFileStatus.Text = "Closing Connection to " & currentEntity.EntityName
                            ' Refresh repaints the label at once, since the handler is still
                            ' running on the UI thread.
                            lblQBFileStatus.Refresh()

                            ActiveQBORealmID = ""
                            lblQBFileStatus.Text = "Not Connected"
                            lblQBFileStatus.Refresh()
                        End If
                    End If

                    ' The realm comes from the combo box, and the stored tokens come from the one
                    ' QBFileInfoList entry with that realm. If no such entry exists, the ticket
                    ' carries only the realm.
                    myAuthTick = New AuthTicketInfo
                    myAuthTick.realmId = cmbEntityQBFile.SelectedValue

                    Dim myQBFiles = From x In appSettings.QBFileInfoList
                                    Where x.QBPathOrRealm = myAuthTick.realmId
                                    Select x
                    If myQBFiles.Count = 1 Then
                        myAuthTick.refreshToken = myQBFiles.Single.RefreshToken
                        myAuthTick.authTicket = myQBFiles.Single.AuthTicket
                    End If

                    Dim qboHelper = New QBOnlineHelper.QBOnlineHelper(qboConnection.ClientID, qboConnection.ClientSecret, qboConnection.RedirectURL, qboEnvironment, qboConnection.QueryBaseURL, "", "")

                    Try
                        ' The helper may return refreshed tokens. They are copied back into the
                        ' matching entry and saved, so a later session starts with the current
                        ' tokens.
                        myAuthTick = Await qboHelper.getAuthTicketInfo(myAuthTick)
                        Thread.Sleep(2000)

                        ' QBORealmID becomes the realm of the returned ticket. On any failure it
                        ' is set to "" instead, and that value is copied into ActiveQBORealmID
                        ' below.
                        QBORealmID = myAuthTick.realmId

                        If myQBFiles.Count = 1 Then
                            myQBFiles.Single.RefreshToken = myAuthTick.refreshToken
                            myQBFiles.Single.AuthTicket = myAuthTick.authTicket

                            ' The settings file lives in the shared folder and is named after the
                            ' product with an ".XML" extension.
                            strXMLAppSettingsFullFileName = BuildFullFilename(txtSharedFolder.Text, My.Application.Info.ProductName & ".XML", "\")
                            Try
                                appSettings.Save(strXMLAppSettingsFullFileName)
                            Catch myError As Exception
                                Dim errMsg As String = "Error saving the updated Settings data" & vbLf & vbLf
                                ' The inner exception is reported when there is one, since it
                                ' usually carries the underlying cause.
                                If myError.InnerException Is Nothing Then
                                    errMsg = errMsg & myError.Message & vbLf & vbLf & myError.StackTrace
                                Else
                                    errMsg = errMsg & myError.InnerException.Message & vbLf & vbLf & myError.InnerException.StackTrace
                                End If
                                MessageBox.Show(errMsg, "Settings File Save Error", MessageBoxButtons.OK)
                            End Try

                        End If

                    Catch myerror As Exception
                        ' The failure is not reported. UpdateQBOControls then receives the ticket
                        ' as it was before the call, and the empty realm marks the entity as not
                        ' connected.
                        QBORealmID = ""
                    End Try

                    UpdateQBOControls(myAuthTick, foundEntities)
                    ActiveQBORealmID = QBORealmID

                End If
                ' This block runs for any changed entity name, even one without a single match, so
                ' the links reflect the current value of IsShopKeyValid.
                If IsShopKeyValid Then
                    lnkMapProducts.Enabled = True
                    lnkMapPayments.Enabled = True
                    lnkMapTaxes.Enabled = True
                Else
                    lnkMapProducts.Enabled = False
                    lnkMapPayments.Enabled = False
                    lnkMapTaxes.Enabled = False
                End If
                ' Resetting LinkVisited makes each mapping link look unvisited for the newly
                ' selected entity.
                lnkMapProducts.LinkVisited = False
                lnkMapPayments.LinkVisited = False
                lnkMapTaxes.LinkVisited = False
            End If

            ' The index is recorded even when loading was skipped, so reselecting the same entry
            ' later does nothing.
            lbEntityLastIndex = lbEntity.SelectedIndex
            btnEntityDelete.Enabled = True
        End If

    End Sub
    Private Async Sub btnQBOnLine_Click(sender As Object, e As EventArgs) Handles btnQBOnLine.Click

        ' The connection is created on first use and reused after that.
        If qboConnection Is Nothing Then
            qboConnection = CheckinModule.QBOApplicationConnection(CInt(PRODID), isTestWebAPI, isQBOSandbox, "https://vendor-site.example")
        End If

        ' Without a client ID the button does nothing.
        If Not String.IsNullOrEmpty(qboConnection.ClientID) Then

            Dim myAuthTick = New AuthTicketInfo

            Try
                Dim qboHelper = New QBOnlineHelper.QBOnlineHelper(qboConnection.ClientID, qboConnection.ClientSecret, qboConnection.RedirectURL, qboEnvironment, qboConnection.QueryBaseURL, "", "")

                ' This runs the interactive login and returns a ticket for whichever company the
                ' user picked.
                myAuthTick = Await qboHelper.getAuthTicketInfoFromLogin(qboEnvironment)

                Thread.Sleep(1000)

                ' An empty realm means the login produced no company, so the displayed file
                ' details are cleared.
                If Not String.IsNullOrEmpty(myAuthTick.realmId) Then

                    Dim myQuery = "SELECT * FROM CompanyInfo  "
                    ' The CompanyInfo query result is passed to UpdateOnLineScreenFields in every
                    ' branch below.
                    Dim companyInfoList = qboHelper.GetList(Of CompanyInfo)(myQuery, myAuthTick, "CompanyInfo")

                    ' A missing file list is handled the same way as an unknown realm.
                    If Not IsNothing(qbFileInfoList) Then
                        btnSaveQBFiles.Enabled = True
                        Dim myQBFileInfo = From x In Me.qbFileInfoList
                                       Where x.QBPathOrRealm = myAuthTick.realmId
                                       Select x

                        ' Single needs exactly one entry for the realm; more than one would throw
                        ' and end in the error message below.
                        If myQBFileInfo.Count > 0 Then

                            ' FindString returns the first entry whose text starts with the
                            ' company name, ignoring case, or -1 when none does.
                            Dim idx As Integer = lbQBFiles.FindString(myQBFileInfo.Single.QBCompanyname)
                            ' The index is assigned only when it differs, so the list's
                            ' selection-change handling is not raised without need.
                            If lbQBFiles.SelectedIndex <> idx Then lbQBFiles.SelectedIndex = idx

                            UpdateOnLineScreenFields(myAuthTick, companyInfoList)
                            ' The stored Id is nullable, and Value reads it directly.
                            txtQBFileID.Text = myQBFileInfo.Single.Id.Value.ToString
                        Else
                            UpdateOnLineScreenFields(myAuthTick, companyInfoList)
                            'Add file to list 

                            currentQBFileInfo = Nothing
                            ' With no current file and no list selection, the company is shown as
                            ' a new, unsaved file.
                            txtQBFileID.Text = ""
                            lbQBFiles.SelectedIndex = -1
                            btnSaveQBFiles.Enabled = True

                        End If
                    Else
                        UpdateOnLineScreenFields(myAuthTick, companyInfoList)
                        'Add file to list 

                        currentQBFileInfo = Nothing
                        txtQBFileID.Text = ""
                        lbQBFiles.SelectedIndex = -1
                        btnSaveQBFiles.Enabled = True

                    End If
                    ' The form repaints so the newly filled fields appear straight away.
                    Refresh()
                Else
                    ClearQBInfoFields()

                End If

            Catch myerror As Exception
                ' Any failure during login or the query ends here, with the exception's message.
                MessageBox.Show("There was an error accessing QuickBooks Online " & vbLf & vbLf & myerror.Message, "File Selection", MessageBoxButtons.OK)
            End Try

        End If

    End Sub
End Class
