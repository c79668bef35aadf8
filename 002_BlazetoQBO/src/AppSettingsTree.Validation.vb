' Backs the settings form's save and validation: checks the shared folder, the log retention and
' the entity fields, then writes the app settings to an XML file in the shared folder. Each
' Validate routine takes the error text so far and hands it back with its own problems added, so
' SaveSettings and the entity button show every problem in one message box. Adding or updating an
' entity changes entitySettingsList and then calls SaveSettings, which keeps that list in place of
' the one on disk. Changing the shared folder can either switch the app to data already stored
' there or mark that folder as the original one.
Imports System.IO
Imports APIHelper
Imports AppClassHelper
Imports AppMethodHelper

Partial Public Class AppSettingsTree
    Inherits System.Windows.Forms.Form

#Region "Save and Validation"
    ''' <summary>
    ''' Validation runs only when changemode is set; otherwise valResult stays empty and the save
    ''' goes ahead with the form's current values.
    ''' </summary>
    Private Sub SaveSettings()
        Dim valResult As String = ""
        If changemode Then valResult = ValidateSettings()
        If String.IsNullOrEmpty(valResult) Then
            ' settingsToSave is filled one member at a time below, from the form or from the
            ' settings just loaded from the chosen folder.
            Dim settingsToSave As New AppSettings
            My.Settings.CommonDataFolder = txtSharedFolder.Text.Trim
            My.Settings.Save()
            appFolder = My.Settings.CommonDataFolder
            ' Reloads the settings from the chosen folder so the choices below can fall back on
            ' what that folder already holds.
            appSettings = New AppSettings(appFolder)
            ' The typed retention is kept when the folder is unchanged or the loaded retention is
            ' 0; otherwise the folder's stored value wins. Example: switching to a folder whose
            ' settings hold 30 keeps 30, even if the box says 7.
            If appFolder = origAppFolder Or appSettings.LogFileRetention = 0 Then
                settingsToSave.LogFileRetention = CInt(txtLogRetention.Text)
            Else
                settingsToSave.LogFileRetention = appSettings.LogFileRetention
            End If
            If cbTrxLogging.Checked Then
                settingsToSave.TrxLogging = True
            Else
                cbTrxLogging.Checked = False
            End If
            'save Quickbooks file info with <None> excluded. Or, if the list was never loaded, then save existing Quickbooks info
            If qbFileInfoList Is Nothing Then
                settingsToSave.QBFileInfoList = appSettings.QBFileInfoList
            Else
                Dim saveInfoList As New List(Of QBFileInfo)
                For Each qbInfo In qbFileInfoList
                    ' "<None>" is a placeholder entry and is left out of the saved list.
                    If Not qbInfo.QBCompanyname = "<None>" Then saveInfoList.Add(qbInfo)
                Next
                settingsToSave.QBFileInfoList = saveInfoList

            End If

            ' save entity info
            If entitySettingsList Is Nothing Then
                settingsToSave.BlazeEntitySettings = appSettings.BlazeEntitySettings
            Else
                settingsToSave.BlazeEntitySettings = entitySettingsList
            End If

            'save settings to XML file in shared data folder
            strXMLAppSettingsFullFileName = BuildFullFilename(txtSharedFolder.Text, My.Application.Info.ProductName & ".XML", "\")
            Try
                ' On success the settings are read back into memory and dataChanged is cleared; on
                ' failure dataChanged stays set and only a message is shown.
                settingsToSave.Save(strXMLAppSettingsFullFileName)
                'save blaze info in memory
                appSettings = New AppSettings(My.Settings.CommonDataFolder)
                dataChanged = False
            Catch ex As Exception
                MessageBox.Show("Error saving the updated Settings data", "Settings File Save Error", MessageBoxButtons.OK)
            End Try
            ' The QuickBooks list box and fields are reset whether or not the file write
            ' succeeded.
            ResetQBFilesListbox()
            ClearQBInfoFields()
        Else
            MessageBox.Show("Please correct the following validation issues:" & vbLf & vbLf & valResult)
        End If
    End Sub

    ''' <summary>
    ''' "SharedFolder" and the empty default run the same two checks; "Entity" runs only the entity
    ''' checks. Any other value returns an empty string, which callers treat as valid.
    ''' </summary>
    Private Function ValidateSettings(Optional validationType As String = "") As String
        Dim errorMessage As String
        errorMessage = ""
        If validationType = "SharedFolder" Then
            errorMessage = ValidateSharedFolder(errorMessage)
            errorMessage = ValidateLogRetention(errorMessage)
        ElseIf validationType = "Entity" Then
            errorMessage = ValidateEntity(errorMessage)
        ElseIf validationType = "" Then
            errorMessage = ValidateSharedFolder(errorMessage)
            errorMessage = ValidateLogRetention(errorMessage)
        End If
        Return errorMessage
    End Function

    ''' <summary>
    ''' Joins messages with a line feed but puts none before the first one. Example: "" and "A" give
    ''' "A"; "A" and "B" give "A" + vbLf + "B".
    ''' </summary>
    Private Function UpdateErrorMessage(errorMsg As String, newError As String) As String
        If Not String.IsNullOrEmpty(errorMsg) Then errorMsg &= vbLf
        errorMsg &= newError
        Return errorMsg
    End Function

    Private Function ValidateSharedFolder(errorMsg) As String
        ' A blank box gives only the blank message; a non-blank path is trimmed before the
        ' existence check.
        If String.IsNullOrEmpty(txtSharedFolder.Text) Then
            errorMsg = UpdateErrorMessage(errorMsg, "Shared Folder cannot be blank.")
        ElseIf Not System.IO.Directory.Exists(txtSharedFolder.Text.Trim) Then
            errorMsg = UpdateErrorMessage(errorMsg, "Shared Folder name is invalid.")
        End If
        Return errorMsg
    End Function

    Private Function ValidateLogRetention(errorMsg) As String
        Dim outInt As Integer
        ' "abc" or "2147483648" fails to parse and gives the positive-integer message; "0" or "-3"
        ' parses and gives the greater-than-zero message.
        If Int32.TryParse(txtLogRetention.Text, outInt) Then
            If Not outInt > 0 Then
                errorMsg = UpdateErrorMessage(errorMsg, "Log Retention Days must be greater than zero.")
            End If
        Else
            errorMsg = UpdateErrorMessage(errorMsg, "Log Retention Days must be a positive integer.")
        End If
        Return errorMsg
    End Function

    Private Function ValidateEntity(errorMsg) As String
        If String.IsNullOrEmpty(txtEntityName.Text) Then errorMsg = UpdateErrorMessage(errorMsg, "Entity Name is required.")
        If String.IsNullOrEmpty(txtShopKey.Text) Then errorMsg = UpdateErrorMessage(errorMsg, "Shop Key is required.")
        ' Index 0 is taken to be the placeholder row of the QuickBooks file combo.
        If cmbEntityQBFile.SelectedIndex = 0 Then errorMsg = UpdateErrorMessage(errorMsg, "QuickBooks File selection is required.")
        'Check for unique name change
        If lbEntity.SelectedIndex >= 0 Then
            ' Once set, nameIsDup stays true and the loop exits after adding the message once.
            Dim nameIsDup As Boolean = False
            For Each entity As BlazeEntity In lbEntity.Items
                If entity.EntityName.ToUpper = txtEntityName.Text.Trim.ToUpper Then
                    ' A listed entity with no Id can only be the one being edited when the form
                    ' also shows no Id; if the form shows an Id, the match is a different entity.
                    If entity.Id Is Nothing Then
                        If Not String.IsNullOrEmpty(lblEntityID.Text) Then nameIsDup = True ' not a new entity
                    Else
                        If String.IsNullOrEmpty(lblEntityID.Text) Then
                            nameIsDup = True ' name is changing for an entity with an Id
                        ElseIf entity.Id <> Guid.Parse(lblEntityID.Text) Then
                            nameIsDup = True ' name is dup and id is not the same
                        End If
                    End If
                End If
                If nameIsDup Then
                    errorMsg = UpdateErrorMessage(errorMsg, "Entity Name is already used.")
                    Exit For
                End If
            Next
        Else
            ' With nothing selected this is a new entity, so any case-insensitive match on a
            ' listed name is a duplicate.
            For Each entity As BlazeEntity In lbEntity.Items
                If entity.EntityName.ToUpper = txtEntityName.Text.Trim.ToUpper Then
                    errorMsg = UpdateErrorMessage(errorMsg, "Entity Name is already used.")
                    Exit For
                End If
            Next
        End If
        ' A real class or department choice (index above 0) needs the matching tracking flag to be
        ' enabled in the QBO company settings.
        If cmbQBClass.SelectedIndex > 0 Then
            If Not classTrackingEnabled Then errorMsg = UpdateErrorMessage(errorMsg, "QBO Company settings for Class Tracking must be enabled.")
        End If
        If cmbQBDepartment.SelectedIndex > 0 Then
            If Not departmentTrackingEnabled Then errorMsg = UpdateErrorMessage(errorMsg, "QBO Company settings for Department/Location Tracking must be enabled.")
        End If
        ' This combo pattern fails on no selection, or on index 0 when index 0 is a placeholder.
        ' Index 0 passes only as the sole item and not "<Not Selected>". Items {"<Not Selected>",
        ' "Sales"} at index 0 fails, while {"Sales"} at index 0 passes. The placeholder is known
        ' by its FullyQualifiedName.
        If cmbSalesRecCustomer.SelectedIndex < 0 OrElse (cmbSalesRecCustomer.SelectedIndex = 0 And (cmbSalesRecCustomer.Items.Count > 1 Or cmbSalesRecCustomer.SelectedItem.FullyQualifiedName = "<Not Selected>")) Then
            errorMsg = UpdateErrorMessage(errorMsg, "QBO Invoice Customer selection is required.")
        End If
        ' The discount item is required only when cbShowDiscount is unchecked.
        If Not cbShowDiscount.Checked Then
            If cmbDiscountItem.SelectedIndex < 0 OrElse (cmbDiscountItem.SelectedIndex = 0 And (cmbDiscountItem.Items.Count > 1 Or cmbDiscountItem.SelectedItem.FullyQualifiedName = "<Not Selected>")) Then
                errorMsg = UpdateErrorMessage(errorMsg, "QBO Discount Item selection is required.")
            End If
        End If
        If cmbCardFeesItem.SelectedIndex < 0 OrElse (cmbCardFeesItem.SelectedIndex = 0 And (cmbCardFeesItem.Items.Count > 1 Or cmbCardFeesItem.SelectedItem.FullyQualifiedName = "<Not Selected>")) Then
            errorMsg = UpdateErrorMessage(errorMsg, "QBO Card Fees Item selection is required.")
        End If
        If cmbDeliveryFeesItem.SelectedIndex < 0 OrElse (cmbDeliveryFeesItem.SelectedIndex = 0 And (cmbDeliveryFeesItem.Items.Count > 1 Or cmbDeliveryFeesItem.SelectedItem.FullyQualifiedName = "<Not Selected>")) Then
            errorMsg = UpdateErrorMessage(errorMsg, "QBO Delivery Fees Item selection is required.")
        End If
        If cmbTotalSalesOffestItem.SelectedIndex < 0 OrElse (cmbTotalSalesOffestItem.SelectedIndex = 0 And (cmbTotalSalesOffestItem.Items.Count > 1 Or cmbTotalSalesOffestItem.SelectedItem.FullyQualifiedName = "<Not Selected>")) Then
            errorMsg = UpdateErrorMessage(errorMsg, "QBO Sales Tax Offset Item selection is required.")
        End If
        ' The return item is checked only when returns are shown, and the round-up item only when
        ' round-up is on, using the same placeholder pattern.
        If cbShowReturn.Checked AndAlso (cmbReturnItem.SelectedIndex < 0 OrElse (cmbReturnItem.SelectedIndex = 0 AndAlso (cmbReturnItem.Items.Count > 1 OrElse cmbReturnItem.SelectedItem.FullyQualifiedName = "<Not Selected>"))) Then
            errorMsg = UpdateErrorMessage(errorMsg, "QBO Item selection is required to show returns.")
        End If
        If cbRoundUp.Checked Then
            If cmbRoundUpItem.SelectedIndex < 0 OrElse (cmbRoundUpItem.SelectedIndex = 0 AndAlso (cmbRoundUpItem.Items.Count > 1 OrElse cmbRoundUpItem.SelectedItem.FullyQualifiedName = "<Not Selected>")) Then
                errorMsg = UpdateErrorMessage(errorMsg, "QBO Item selection is required to show the Round Up.")
            End If
        End If

        If cmbAdjItem.SelectedIndex < 0 OrElse (cmbAdjItem.SelectedIndex = 0 And (cmbAdjItem.Items.Count > 1 Or cmbAdjItem.SelectedItem.FullyQualifiedName = "<Not Selected>")) Then
            errorMsg = UpdateErrorMessage(errorMsg, "QBO Adjustment Item selection is required.")
        End If
        If cmbTipsItem.SelectedIndex < 0 OrElse (cmbTipsItem.SelectedIndex = 0 And (cmbTipsItem.Items.Count > 1 Or cmbTipsItem.SelectedItem.FullyQualifiedName = "<Not Selected>")) Then
            errorMsg = UpdateErrorMessage(errorMsg, "QBO Tips Item selection is required.")
        End If
        If cmbDeliveryDiscountItem.SelectedIndex < 0 OrElse (cmbDeliveryDiscountItem.SelectedIndex = 0 And (cmbDeliveryDiscountItem.Items.Count > 1 Or cmbDeliveryDiscountItem.SelectedItem.FullyQualifiedName = "<Not Selected>")) Then
            errorMsg = UpdateErrorMessage(errorMsg, "QBO Delivery Discount Item selection is required.")
        End If

        ' Breaking out adult and medical sales needs a grouping choice and both suffixes. Grouping
        ' by "Class" also needs class tracking per row.
        If cbBreakoutAdultMedical.Checked Then
            If cmbGroupAdultMedicalBy.SelectedIndex < 0 Then
                errorMsg = UpdateErrorMessage(errorMsg, "Adult/Medical grouping is required")
            ElseIf cmbGroupAdultMedicalBy.SelectedItem = "Class" Then
                If Not classTrackingByLine Then errorMsg = UpdateErrorMessage(errorMsg, "QBO Company settings for Class Tracking per row must be enabled.")
            End If
            If String.IsNullOrEmpty(txtAdultUseSuffix.Text) Then errorMsg = UpdateErrorMessage(errorMsg, "Adult Use Suffix is required.")
            If String.IsNullOrEmpty(txtMedUseSuffix.Text) Then errorMsg = UpdateErrorMessage(errorMsg, "Med Use Suffix is required.")
        End If

        ' With breakout on, a medical third-party choice is required; a third-party suffix is
        ' required only when that choice is "Standalone".
        If cbBreakoutAdultMedical.Checked AndAlso cmbGroupMedicalThirdParty.SelectedIndex < 0 Then
            errorMsg = UpdateErrorMessage(errorMsg, "Medical 3rd Party selection is required")
        End If

        If cbBreakoutAdultMedical.Checked AndAlso String.IsNullOrEmpty(txtThirdPartyUseSuffix.Text) AndAlso cmbGroupMedicalThirdParty.SelectedItem = "Standalone" Then
            errorMsg = UpdateErrorMessage(errorMsg, "Third Party Use Suffix is required.")
        End If

        ' Bill accounts and bill date are required only when processingBills is set, and the
        ' clearing account only when processingCashDrop is set.
        If processingBills Then
            If cmbBillAPAccount.SelectedIndex < 0 OrElse (cmbBillAPAccount.SelectedIndex = 0 And (cmbBillAPAccount.Items.Count > 1 Or cmbBillAPAccount.SelectedItem.FullyQualifiedName = "<Not Selected>")) Then
                errorMsg = UpdateErrorMessage(errorMsg, "QBO Bill A/P Account selection is required.")
            End If
            If cmbBillExciseCOGSAccount.SelectedIndex < 0 OrElse (cmbBillExciseCOGSAccount.SelectedIndex = 0 And (cmbBillExciseCOGSAccount.Items.Count > 1 Or cmbBillExciseCOGSAccount.SelectedItem.FullyQualifiedName = "<Not Selected>")) Then
                errorMsg = UpdateErrorMessage(errorMsg, "QBO Bill Excise COGS Account selection is required.")
            End If
            ' Bill date items are compared as strings, not by FullyQualifiedName.
            If cmbBillDate.SelectedIndex < 0 OrElse (cmbBillDate.SelectedIndex = 0 And (cmbBillDate.Items.Count > 1 Or cmbBillDate.SelectedItem = "<Not Selected>")) Then
                errorMsg = UpdateErrorMessage(errorMsg, "Bill Date selection is required.")
            End If
        End If

        If processingCashDrop Then
            If cmbDropClearingAccount.SelectedIndex < 0 OrElse (cmbDropClearingAccount.SelectedIndex = 0 And (cmbDropClearingAccount.Items.Count > 1 Or cmbDropClearingAccount.SelectedItem.FullyQualifiedName = "<Not Selected>")) Then
                errorMsg = UpdateErrorMessage(errorMsg, "QBO Asset Clearing Account selection is required.")
            End If
        End If
        Return errorMsg
    End Function

    ''' <summary>
    ''' Runs only after initialization. If the typed folder already holds this product's XML file,
    ''' the user either switches to it (saved and the form closes) or the folder becomes
    ''' origAppFolder, so SaveSettings later keeps the typed log retention for it.
    ''' </summary>
    Private Sub txtSharedFolder_TextChanged(sender As Object, e As EventArgs)
        If Not initializing Then
            If File.Exists(Path.Combine(txtSharedFolder.Text, My.Application.Info.ProductName & ".XML")) Then
                If MessageBox.Show("Do you want to use the shared data found in the selected folder?", "Shared Data", MessageBoxButtons.YesNo) = DialogResult.Yes Then
                    My.Settings.CommonDataFolder = txtSharedFolder.Text.Trim
                    My.Settings.Save()
                    Me.Close()
                Else
                    origAppFolder = txtSharedFolder.Text.Trim()
                End If
            End If
            ' Any edit after initialization marks the form as changed, even when the form is
            ' closing.
            dataChanged = True
        End If
    End Sub

    ''' <summary>
    ''' The button caption follows the list box selection: "Add"/"Clear" with no entity selected,
    ''' "Update"/"Reset" while one is being edited.
    ''' </summary>
    Private Sub txtEntityName_TextChanged(sender As Object, e As EventArgs) Handles txtEntityName.TextChanged
        If String.IsNullOrEmpty(txtEntityName.Text) Then
            btnEntityAddUpdate.Enabled = False
        Else
            btnEntityAddUpdate.Enabled = True
        End If
        If lbEntity.SelectedIndex < 0 Then
            ' add a new entity
            btnEntityAddUpdate.Text = "Add"
            btnEntityClear.Text = "Clear"
        Else
            ' update existing entity
            btnEntityAddUpdate.Text = "Update"
            btnEntityClear.Text = "Reset"
        End If
        ' currentEntity is written only after initialization, so filling the field while loading
        ' does not write back into it.
        If Not initializing Then
            currentEntity.EntityName = txtEntityName.Text.Trim
        End If
    End Sub

    Private Sub btnEntityAddUpdate_Click(sender As Object, e As EventArgs) Handles btnEntityAddUpdate.Click
        ' Only the entity checks run here; the folder and retention checks run in SaveSettings
        ' only when changemode is set.
        Dim valResult As String = ValidateSettings("Entity")
        If String.IsNullOrEmpty(valResult) Then
            ' remove existing copy since it was changed
            If btnEntityAddUpdate.Text = "Update" Then entitySettingsList.RemoveAt(lbEntity.SelectedIndex)
            ' gen unique id
            If currentEntity.Id Is Nothing OrElse currentEntity.Id = Guid.Empty Then currentEntity.Id = Guid.NewGuid
            ' save the new values
            entitySettingsList.Add(currentEntity)
            ' Keeps the list sorted by name so the rebuilt list box shows the same order as
            ' entitySettingsList.
            entitySettingsList.Sort(Function(x, y) x.EntityName.CompareTo(y.EntityName))
            ResetEntityListbox()
            ResetEntity()
            ' Saving at once writes the changed entity list to the shared XML file, since
            ' entitySettingsList is no longer Nothing.
            SaveSettings()
        Else
            MessageBox.Show("Please correct the following validation issues:" & vbLf & vbLf & valResult)
        End If
    End Sub

    ''' <summary>
    ''' Both the "Clear" and "Reset" captions lead to ResetEntity.
    ''' </summary>
    Private Sub btnEntityClear_Click(sender As Object, e As EventArgs) Handles btnEntityClear.Click
        'clear Entity Info
        ResetEntity()
    End Sub

#End Region


End Class
