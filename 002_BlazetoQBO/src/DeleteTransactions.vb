' A Windows Forms dialog that deletes one location's sales records from QuickBooks Online for a
' chosen date or date range. LoadSettings fills the entity combo box, and picking an entity
' connects through ConnectQBO and ConnectToQBO, which renew and save the stored tokens, then reads
' company preferences to set the class-tracking mode and the closing date. The date pickers keep
' the start date after the closing date and the end date no earlier than the start. Process
' deletes payments, credit memos and invoices, then "Sales COGS" journal entries, filtered by the
' class-tracking mode. All steps share Main._authTicketInfo and Main._qBOnlineHelper, and an empty
' realm ID on the ticket makes every delete step do nothing.
Imports Blaze_to_QBO.AppClassHelper
Imports Blaze_to_QBO.AppMethodHelper
Imports Blaze_to_QBO.CommonMethod
Imports Intuit.Ipp.Data
Imports System.Windows.Forms

''' <summary>
''' Form state is kept in class fields that the selection handler fills and the delete methods read,
''' so an entity must be selected before Process is pressed.
''' </summary>
Public Class DeleteTransactions

#Region "Class Variables"

    ''' <summary>
    ''' Text of the entity chosen in the combo box. It is set on each selection that is not the
    ''' placeholder.
    ''' </summary>
    Dim selectedBlazeLocation As String

    ''' <summary>
    ''' Data source for cmbSelectLocation. Index 0 is always a placeholder entity named "&lt;Select
    ''' Entity&gt;", and the configured entities follow it.
    ''' </summary>
    Dim BlazeEntityList As List(Of BlazeEntity)
    ''' <summary>
    ''' Set to the current date and time on load and used as the first value of both date pickers.
    ''' </summary>
    Dim defaultProcessDate As Date
    ''' <summary>
    ''' True while LoadSettings assigns control values, so the CheckedChanged and ValueChanged
    ''' handlers skip their checks during that time.
    ''' </summary>
    Dim initializing As Boolean
    Dim lbEntityLastIndex As Integer

    'QBO classes and properties used in application
    Dim companyPreferences As Preferences
    ''' <summary>
    ''' Last closed accounting date from company preferences, or Nothing when preferences or the
    ''' date are missing. When it is set, dtStartDelete_ValueChanged refuses start dates on or
    ''' before it.
    ''' </summary>
    Dim bookCloseDate As Date?
    ''' <summary>
    ''' At most one of the per-transaction and per-line flags is set on a selection, and
    ''' classTrackingEnabled is True exactly when one of them is.
    ''' </summary>
    Dim classTrackingEnabled As Boolean
    Dim classTrackingPerTxn As Boolean
    Dim classTrackingPerLine As Boolean
    ''' <summary>
    ''' The selected entity's QBClassID while class tracking is enabled, otherwise "". The credit
    ''' memo filter compares against this value.
    ''' </summary>
    Dim classID As String
    Dim departmentTrackingEnabled As Boolean
    Dim departmentLabel As String
    Dim departmentID As String

#End Region

#Region "Form Setup and Location Selection"

    ''' <summary>
    ''' Resets the form to its start state: no connection shown, placeholder entity selected,
    ''' pickers on today, check boxes cleared and Process disabled.
    ''' </summary>
    Friend Sub LoadSettings()
        Try
            ' Date.Now keeps the time of day, so the pickers' values carry a time part too. The
            ' comparisons between the two pickers include that time.
            defaultProcessDate = Date.Now
            bookCloseDate = Nothing

            lblStatus.Text = ""
            lblQBFileStatus.ForeColor = Color.Red
            lblQBFileStatus.Text = "Not Connected"

            ' This runs before initializing is set to True. Any SelectedIndexChanged raised while
            ' the combo box is bound therefore reaches the handler, which sees index 0 and resets
            ' the location.
            SetupLocationSelection()
            lbEntityLastIndex = -1

            ' The flag is raised only around the picker and check box assignments below, so their
            ' handlers ignore these programmatic changes.
            initializing = True
            dtStartDelete.Value = defaultProcessDate
            dtStartDelete.Enabled = False
            dtEndDelete.Value = defaultProcessDate
            ' Unchecking the end picker means a single-day delete. Both delete queries fall back
            ' to the start date alone unless this box is checked.
            dtEndDelete.Checked = False

            gbTransactions.Enabled = False
            cbSales.Checked = False
            cbCashMovement.Checked = False
            cbInvAdjust.Checked = False

            ' btnProcess starts disabled with no boxes checked. cbSales_CheckedChanged enables it
            ' once a box is checked.
            btnProcess.Enabled = False
            initializing = False

        Catch senderEx As Exception
            ' A failure here is shown to the user but not logged, and the form stays open in
            ' whatever partial state was reached.
            MessageBox.Show("Error Initializing Delete Transactions Form: " + vbLf + vbLf + senderEx.Message,
                            "Initialize Error", MessageBoxButtons.OK)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the entity list from appSettings. With exactly one configured entity, it also checks
    ''' that the entity's realm ID matches a single saved QuickBooks file entry.
    ''' </summary>
    Private Sub SetupLocationSelection()
        'fill the list box with the Blaze entities and selects the first location
        BlazeEntityList = New List(Of BlazeEntity)

        ' With no entity settings the list still gets the placeholder, so the combo box always has
        ' at least one item.
        If Not appSettings.BlazeEntitySettings Is Nothing Then
            For Each entity In appSettings.BlazeEntitySettings
                BlazeEntityList.Add(entity)
            Next
        End If

        ' The placeholder has only a name. Its realm and class IDs stay at the BlazeEntity
        ' defaults.
        Dim firstEntity = New BlazeEntity
        firstEntity.EntityName = "<Select Entity>"
        BlazeEntityList.Insert(0, firstEntity)

        cmbSelectLocation.DisplayMember = "EntityName"
        cmbSelectLocation.ValueMember = "EntityName"
        ' Binding the list means SelectedItem returns the BlazeEntity itself. Later code reads
        ' QBORealmID, QBClassID and QBReceiptCustomerItemID straight from it.
        cmbSelectLocation.DataSource = BlazeEntityList
        cmbSelectLocation.SelectedIndex = 0

        '== Set the single Blaze Entity
        If BlazeEntityList.Count = 2 Then
            ' A count of 2 means one real entity plus the placeholder. This check only validates
            ' that entity's settings; the combo box stays on the placeholder.
            Dim selectedEntity = BlazeEntityList(1)

            ' Saved QuickBooks Online files are keyed by realm ID in QBPathOrRealm. Zero or
            ' several matches both count as a settings error.
            Dim thisQBFileList = appSettings.QBFileInfoList.Where(Function(x) x.QBPathOrRealm = selectedEntity.QBORealmID)
            If thisQBFileList.Count = 1 Then
                '== Realm ID match found with single entry
                Dim thisQBFileInfo = thisQBFileList.Single
                lblStatus.Text = ""

            Else
                '== Cannot find realm ID in QBFile list or multiple entries
                '== This should not happen
                lblStatus.Text = ""
                MessageBox.Show("Error looking up QBO file informtion." + vbLf + vbLf +
                                "Verify QBO File and Entity settings.",
                                "QBO Error", MessageBoxButtons.OK)
            End If

        End If

    End Sub

#End Region

#Region "Form Input Events"

    Private Sub btnExit_Click(sender As Object, e As EventArgs) Handles btnExit.Click
        'close the form
        Me.Close()
    End Sub

    ''' <summary>
    ''' Returns the form to the "no location" state. It clears the closing date, disables the
    ''' pickers and transaction group, clears the check boxes and forgets the active realm.
    ''' </summary>
    Private Sub ResetLocation()
        bookCloseDate = Nothing

        gbTransactions.Enabled = False

        dtStartDelete.Enabled = False
        dtEndDelete.Enabled = False
        dtEndDelete.Checked = False

        cbSales.Checked = False
        cbCashMovement.Checked = False
        cbInvAdjust.Checked = False

        ' Clearing ActiveQBORealmID makes the next selection's ConnectQBO compare against an empty
        ' value. The next connect check then sees it differ from the ticket's realm ID and
        ' reconnects.
        ActiveQBORealmID = ""
        ' When the index was not already 0, this raises SelectedIndexChanged, and the handler
        ' calls ResetLocation again. At that point the index is already 0, so no further event
        ' follows.
        cmbSelectLocation.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Runs on each entity pick. It connects to that entity's QuickBooks Online company, then
    ''' derives the class-tracking mode and closing date from company preferences.
    ''' </summary>
    Private Async Sub cmbSelectLocation_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbSelectLocation.SelectedIndexChanged
        If Not initializing Then
            ' The reset runs only when the placeholder is chosen and real entities exist. With a
            ' one-item list holding only the placeholder, the handler goes on to connect using the
            ' placeholder.
            If cmbSelectLocation.SelectedIndex <= 0 And cmbSelectLocation.Items.Count > 1 Then
                ResetLocation()
                Exit Sub
            End If

            ' The pickers and transaction group are enabled before the connection attempt, so they
            ' stay usable even if the connection fails.
            selectedBlazeLocation = cmbSelectLocation.Text

            dtStartDelete.Enabled = True
            dtEndDelete.Enabled = True
            gbTransactions.Enabled = True

            ' The await lets the form keep processing messages while tokens are renewed. A failed
            ' connection still returns here, and the preferences call below runs anyway.
            Await ConnectQBO(DirectCast(cmbSelectLocation.SelectedItem, BlazeEntity))

            ' Uses the helper and ticket that ConnectQBO may have just replaced. On failure both
            ' still exist, but the ticket's realm ID is empty.
            companyPreferences = Main._qBOnlineHelper.GetQBOCompanyPreferences(Main._authTicketInfo)

            ' Missing preferences are only logged. The fields below then keep their reset values:
            ' no class tracking and no closing date.
            If companyPreferences Is Nothing Then
                Dim strMessage = "QB Company Preferences not found. period Closing Date cannot be determined."
                LogEntry(logFile, strMessage, False)
            End If

            ' Every tracking field is reset before preferences are read, so nothing carries over
            ' from the previously selected entity.
            bookCloseDate = Nothing
            classTrackingEnabled = False
            classTrackingPerTxn = False
            classTrackingPerLine = False
            classID = ""
            departmentTrackingEnabled = False
            departmentLabel = ""
            departmentID = ""
            If companyPreferences IsNot Nothing Then
                If companyPreferences.AccountingInfoPrefs IsNot Nothing Then
                    Try
                        ' Class tracking applies only when the entity has a class ID. An entity
                        ' without one is treated as untracked even if the company tracks classes.
                        If Not String.IsNullOrEmpty(cmbSelectLocation.SelectedItem.QBClassID) Then
                            ' Per-transaction tracking is checked first and wins if both
                            ' preferences are on. The per-line branch is used only when
                            ' per-transaction tracking is off or unspecified.
                            If companyPreferences.AccountingInfoPrefs.ClassTrackingPerTxnSpecified And
                                               companyPreferences.AccountingInfoPrefs.ClassTrackingPerTxn Then
                                classTrackingEnabled = True
                                classTrackingPerTxn = True
                                classID = cmbSelectLocation.SelectedItem.QBClassID

                            ElseIf companyPreferences.AccountingInfoPrefs.ClassTrackingPerTxnLineSpecified And
                                companyPreferences.AccountingInfoPrefs.ClassTrackingPerTxnLine Then
                                classTrackingEnabled = True
                                classTrackingPerLine = True
                                classID = cmbSelectLocation.SelectedItem.QBClassID
                            End If
                        End If
                        ' The closing date is read whether or not class tracking applies. The
                        ' .Date part drops any time so the start-date check compares whole days.
                        If companyPreferences.AccountingInfoPrefs.BookCloseDateSpecified Then
                            bookCloseDate = companyPreferences.AccountingInfoPrefs.BookCloseDate.Date
                        End If
                    Catch ex As Exception
                        ' A failure here leaves any flags set before the error in place and shows
                        ' the message without logging it.
                        Dim strMessage = ex
                        MessageBox.Show("There was an error accessing QuickBooks Online Company Preferences" +
                                vbLf + vbLf + CStr(strMessage.Message), "Company Preferences",
                                MessageBoxButtons.OK)
                    End Try
                End If
            End If


        End If
    End Sub

    ''' <summary>
    ''' Makes Main's helper and ticket point at the given entity's company, reconnecting only when
    ''' the realm has changed or no ticket exists.
    ''' </summary>
    Private Async Function ConnectQBO(entity As BlazeEntity) As Task

        ' Switching to a different realm first clears ActiveQBORealmID. That forces the check
        ' below to differ from the old ticket's realm ID, so the connection is rebuilt.
        If Not entity.QBORealmID.Equals(ActiveQBORealmID) Then
            If Not String.IsNullOrEmpty(ActiveQBORealmID) Then
                lblQBFileStatus.ForeColor = Color.Red
                lblQBFileStatus.Text = "Closing Connection"
                Me.lblQBFileStatus.Refresh()

                ActiveQBORealmID = ""
            End If
        End If

        ' Example: with realm A active and the ticket on A, choosing A again skips reconnecting.
        ' Choosing B clears the active realm to "", which no longer equals A, so a new helper and
        ' ticket are created.
        If Main._authTicketInfo Is Nothing OrElse ActiveQBORealmID <> Main._authTicketInfo.realmId Then
            ' A new helper and a blank ticket are created on each reconnect, so no token state
            ' from the previous company is reused.
            Main._authTicketInfo = New QBOnlineHelper.QBOnlineHelper.AuthTicketInfo
            Main._qBOnlineHelper = New QBOnlineHelper.QBOnlineHelper(qboConnection.ClientID, qboConnection.ClientSecret, qboConnection.RedirectURL,
                                                                 qboEnvironment, qboConnection.QueryBaseURL, "", "")

            ' ConnectToQBO fills the ticket from saved settings and renews it. It also sets the
            ' shared QBORealmID, which is read right after to decide the outcome.
            Main._authTicketInfo = Await ConnectToQBO(entity, Main._authTicketInfo, Main._qBOnlineHelper)

            Threading.Thread.Sleep(2000)

            ' QBORealmID is emptied by ConnectToQBO on any failure, so an empty value here means
            ' the connection did not succeed.
            If String.IsNullOrEmpty(QBORealmID) Then
                lblQBFileStatus.ForeColor = Color.Red
                lblQBFileStatus.Text = "Not connected"
                Me.lblQBFileStatus.Refresh()
            Else
                '== Connection Restored
                ActiveQBORealmID = QBORealmID

                lblQBFileStatus.ForeColor = Color.Green
                lblQBFileStatus.Text = entity.EntityName
                Me.lblQBFileStatus.Refresh()
            End If
        End If

    End Function

    ''' <summary>
    ''' Loads the saved tokens for the entity's realm into the ticket, renews them through the
    ''' helper, and writes the renewed tokens back to the settings file. It returns the ticket,
    ''' whose realm ID is empty if renewal failed.
    ''' </summary>
    Private Async Function ConnectToQBO(entity As BlazeEntity, _authTicketInfo As QBOnlineHelper.QBOnlineHelper.AuthTicketInfo,
                                        _qBOnlineHelper As QBOnlineHelper.QBOnlineHelper) As Task(Of QBOnlineHelper.QBOnlineHelper.AuthTicketInfo)

        lblQBFileStatus.ForeColor = Color.Red
        lblQBFileStatus.Text = "Connecting to " + entity.EntityName
        Me.lblQBFileStatus.Refresh()

        Dim thisRealm = entity.QBORealmID

        ' As in SetupLocationSelection, exactly one saved file entry must match. Otherwise
        ' QBORealmID is cleared and the ticket is returned unchanged.
        Dim thisQBFileList = appSettings.QBFileInfoList.Where(Function(x) x.QBPathOrRealm = thisRealm)
        If thisQBFileList.Count = 1 Then
            '== Realm ID match found with single entry
            Dim thisQBFileInfo = thisQBFileList.Single
            _authTicketInfo.realmId = thisQBFileInfo.QBPathOrRealm
            _authTicketInfo.refreshToken = thisQBFileInfo.RefreshToken
            _authTicketInfo.authTicket = thisQBFileInfo.AuthTicket

            Try
                'this renews the tokens, sets the QBORealmID in _qBOnlilneHelper, and validates the authTicketInfo
                _authTicketInfo = Await _qBOnlineHelper.getAuthTicketInfo(_authTicketInfo)
                Threading.Thread.Sleep(2000)
                ' The renewed ticket supplies the realm ID used for ActiveQBORealmID, and its
                ' tokens replace the saved ones.
                QBORealmID = _authTicketInfo.realmId
                thisQBFileInfo.RefreshToken = _authTicketInfo.refreshToken
                thisQBFileInfo.AuthTicket = _authTicketInfo.authTicket

                appSettings.QBFileInfoList = appSettings.QBFileInfoList
                ' The settings are saved straight after renewal, so the new refresh token is what
                ' the next connection loads.
                appSettings.Save(strXMLAppSettingsFullFileName)

            Catch ex As Exception
                Dim strMessage = "There was an error accessing QuickBooks Online " + Chr(10) + Chr(10) +
                    ex.Message
                If Not ex.InnerException Is Nothing AndAlso
                        Not String.IsNullOrEmpty(ex.InnerException.Message) Then
                    strMessage += Chr(10) + Chr(10) + "Inner Exception: " + ex.InnerException.Message
                End If
                LogEntry(logFile, strMessage, False)
                MessageBox.Show(strMessage, "Exception Error", MessageBoxButtons.OK)

                ' Clearing both the shared realm ID and the ticket's realm ID puts the form in the
                ' not-connected state. Each delete method then skips its work because it checks
                ' the ticket's realm ID first.
                QBORealmID = ""
                _authTicketInfo.realmId = ""
            End Try

        Else
            '== Cannot find realm ID in QBFile list or multiple entries
            '== This should not happen
            QBORealmID = ""
        End If

        Return _authTicketInfo

    End Function

    ''' <summary>
    ''' One handler serves all three check boxes. Process is enabled while at least one is checked.
    ''' </summary>
    Private Sub cbSales_CheckedChanged(sender As Object, e As EventArgs) Handles cbInvAdjust.CheckedChanged, cbCashMovement.CheckedChanged, cbSales.CheckedChanged
        If Not initializing Then
            If cbSales.Checked Or cbCashMovement.Checked Or cbInvAdjust.Checked Then
                btnProcess.Enabled = True
            Else
                btnProcess.Enabled = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Keeps the start date after the closing date and keeps a checked end date no earlier than the
    ''' start. Choosing a date also enables the transaction group.
    ''' </summary>
    Private Sub dtStartDelete_ValueChanged(sender As Object, e As EventArgs) Handles dtStartDelete.ValueChanged
        If Not initializing Then
            If bookCloseDate IsNot Nothing Then
                ' Example: with a closing date on the 31st, a start on or before the 31st becomes
                ' the 1st of the next month. Setting Value raises this handler again, and that
                ' second pass finds the date valid.
                If dtStartDelete.Value.Date <= bookCloseDate Then
                    dtStartDelete.Value = bookCloseDate.Value.AddDays(1)
                    MessageBox.Show("Start Date is in a closed period. Setting the date outside of the closed period date.",
                                                   "Invalid Start Date", MessageBoxButtons.OK)
                End If
            End If
        End If

        ' This clamp runs even while initializing, and the end date is moved only when its box is
        ' checked.
        If dtEndDelete.Checked And dtEndDelete.Value < dtStartDelete.Value Then
            dtEndDelete.Value = dtStartDelete.Value
        End If

        gbTransactions.Enabled = True
    End Sub

    ''' <summary>
    ''' Moves a checked end date that falls before the start date up to the start date. With the box
    ''' unchecked the end date is ignored, so it is left alone.
    ''' </summary>
    Private Sub dtEndDelete_ValueChanged(sender As Object, e As EventArgs) Handles dtEndDelete.ValueChanged
        If dtEndDelete.Checked And dtEndDelete.Value < dtStartDelete.Value Then
            dtEndDelete.Value = dtStartDelete.Value
        End If
    End Sub

    ''' <summary>
    ''' The check boxes only enable this button; each click runs both delete passes, invoice-related
    ''' ones first. Each pass catches its own errors, so the second runs even if the first fails.
    ''' </summary>
    Private Sub btnProcess_Click(sender As Object, e As EventArgs) Handles btnProcess.Click
        DeletePaymentAndInvoiceTransactions()
        DeleteJournalEntryTransactions("Sales COGS", "Sales COGS")
        MessageBox.Show("Processing is completed.", "Delete Transactions", MessageBoxButtons.OK)
        ' Returning to the placeholder clears the connection and the tracking state, so the next
        ' run needs the location picked again.
        ResetLocation()
    End Sub

#End Region

#Region "Delete Transactions from QuickBooks Online"

    ''' <summary>
    ''' Deletes the selected location's invoices for the date or range, filtered by class, together
    ''' with payments and credit memos on the same customer and invoice dates. The order is
    ''' payments, then credit memos, then invoices.
    ''' </summary>
    Private Sub DeletePaymentAndInvoiceTransactions()
        Try
            ' An empty realm ID means the last connection attempt failed, and the whole method
            ' does nothing.
            If Not String.IsNullOrEmpty(Main._authTicketInfo.realmId) Then
                Dim InvoicesToDelete = New List(Of Invoice)
                Dim PaymentsToDelete = New List(Of Payment)
                Dim CreditMemosToDelete = New List(Of CreditMemo)
                Dim qboQuery As String

                ' A range is used only when the end box is checked and the end is later than the
                ' start. Otherwise only the start date's invoices are selected, for example when
                ' the end box is unchecked or end equals start.
                If dtEndDelete.Checked And dtEndDelete.Value > dtStartDelete.Value Then
                    qboQuery = "SELECT * FROM Invoice WHERE CustomerRef = '" + cmbSelectLocation.SelectedItem.QBReceiptCustomerItemID + "' AND TxnDate >= '" + dtStartDelete.Value.ToString("yyyy-MM-dd") + "' AND TxnDate <= '" + dtEndDelete.Value.ToString("yyyy-MM-dd") + "'"
                Else
                    qboQuery = "SELECT * FROM Invoice WHERE CustomerRef = '" + cmbSelectLocation.SelectedItem.QBReceiptCustomerItemID + "' AND TxnDate = '" + dtStartDelete.Value.ToString("yyyy-MM-dd") + "'"
                End If
                ' Only invoices for the entity's receipt customer are fetched. Class filtering
                ' happens afterwards, on the client.
                InvoicesToDelete = Main._qBOnlineHelper.GetList(Of Invoice)(qboQuery, Main._authTicketInfo, "")

                If InvoicesToDelete.Count > 0 Then
                    If classTrackingEnabled Then
                        'Class is being tracked so only remove invoices with the selected class
                        For i As Integer = InvoicesToDelete.Count - 1 To 0 Step -1
                            ' The list is walked from the end so RemoveAt does not shift items
                            ' that have not been visited yet.
                            Dim InvoiceToDelete As Invoice = InvoicesToDelete(i)
                            Dim blnFound As Boolean = False

                            ' Per-transaction mode matches on the invoice header's class. Per-line
                            ' mode keeps the invoice if any sales item line carries the location's
                            ' class.
                            If classTrackingPerTxn Then
                                If InvoiceToDelete.ClassRef IsNot Nothing AndAlso
                                    InvoiceToDelete.ClassRef.Value = cmbSelectLocation.SelectedItem.QBClassID Then
                                    blnFound = True
                                End If
                            Else
                                For Each thisLine As Line In InvoiceToDelete.Line
                                    If thisLine.DetailType = LineDetailTypeEnum.SalesItemLineDetail Then
                                        If CType(thisLine.AnyIntuitObject, SalesItemLineDetail).ClassRef IsNot Nothing AndAlso
                                            CType(thisLine.AnyIntuitObject, SalesItemLineDetail).ClassRef.Value = cmbSelectLocation.SelectedItem.QBClassID Then
                                            blnFound = True
                                            Exit For
                                        End If
                                    End If
                                Next
                            End If

                            ' Invoices without a matching class are dropped from the list, so they
                            ' are never deleted.
                            If Not blnFound Then
                                InvoicesToDelete.RemoveAt(i)
                            End If

                        Next
                    Else
                        'Class is not being tracked so only remove invoices with blank/empty class
                        For i As Integer = InvoicesToDelete.Count - 1 To 0 Step -1
                            ' Without class tracking, only invoices with no class anywhere are
                            ' deleted. Here blnRemove = True means "delete from QuickBooks", so
                            ' False takes the invoice out of the list.
                            Dim InvoiceToDelete As Invoice = InvoicesToDelete(i)
                            Dim blnRemove As Boolean = True

                            ' Example: an invoice with no header class but one sales line classed
                            ' X is kept out of the delete list, as is any invoice with a header
                            ' class.
                            If InvoiceToDelete.ClassRef Is Nothing Then
                                For Each thisLine As Line In InvoiceToDelete.Line
                                    If thisLine.DetailType = LineDetailTypeEnum.SalesItemLineDetail Then
                                        If CType(thisLine.AnyIntuitObject, SalesItemLineDetail).ClassRef IsNot Nothing Then
                                            blnRemove = False
                                            Exit For
                                        End If
                                    End If
                                Next
                            Else
                                blnRemove = False
                            End If

                            If Not blnRemove Then
                                InvoicesToDelete.RemoveAt(i)
                            End If
                        Next
                    End If
                    ' Every step from here runs once per invoice left after filtering. If none are
                    ' left, nothing else is deleted.
                    If InvoicesToDelete.Count > 0 Then
                        'delete any payments for invoices 
                        For Each thisInvoice As Invoice In InvoicesToDelete
                            ' Payments are looked up per invoice, by the same customer and that
                            ' invoice's date, rather than by link.
                            PaymentsToDelete = New List(Of Payment)
                            Dim thisPayment As Payment

                            Try
                                If Not String.IsNullOrEmpty(Main._authTicketInfo.realmId) Then
                                    qboQuery = "SELECT * FROM Payment WHERE CustomerRef = '" + cmbSelectLocation.SelectedItem.QBReceiptCustomerItemID + "' AND TxnDate = '" + thisInvoice.TxnDate.ToString("yyyy-MM-dd") + "'"
                                    PaymentsToDelete = Main._qBOnlineHelper.GetList(Of Payment)(qboQuery, Main._authTicketInfo, "")

                                    If PaymentsToDelete.Count > 0 Then
                                        ' A payment is deleted when any of its payment lines links
                                        ' to this invoice's ID. The whole payment is removed,
                                        ' including lines applied to other invoices.
                                        For Each thisPayment In PaymentsToDelete
                                            For Each thisLine As Line In thisPayment.Line
                                                If thisLine.DetailType = LineDetailTypeEnum.PaymentLineDetail Then
                                                    Dim linkedTxns() As LinkedTxn = thisLine.LinkedTxn
                                                    For Each txn As LinkedTxn In linkedTxns
                                                        'only delete the payment if this is the invoice
                                                        If txn.TxnId = thisInvoice.Id Then
                                                            ' Each delete has its own Try, so one failed payment
                                                            ' is logged and shown and the loop moves on to the
                                                            ' next link.
                                                            Try
                                                                If Not String.IsNullOrEmpty(Main._authTicketInfo.realmId) Then
                                                                    ' The logged amount is this line's amount, not the
                                                                    ' payment total. It and the type are read before
                                                                    ' Delete because thisPayment is overwritten with
                                                                    ' what Delete returns.
                                                                    Dim paymentAmount As Decimal = thisLine.Amount
                                                                    Dim paymentType As String = thisPayment.PaymentType.ToString
                                                                    thisPayment = Main._qBOnlineHelper.Delete(Of Payment)(Main._authTicketInfo, thisPayment)
                                                                    Dim logMessage = paymentType + " payment for " + paymentAmount.ToString("C2") + " deleted from Invoice'" + thisInvoice.DocNumber + "' from " + thisInvoice.TxnDate.ToShortDateString + "."
                                                                    LogEntry(logFile, logMessage, False)
                                                                End If
                                                            Catch ex As Exception
                                                                ' The short message is logged first, then the full
                                                                ' text with exception details is shown and logged
                                                                ' again.
                                                                Dim strMessage As String = "Exception error deleting payment from Invoice '" + thisInvoice.DocNumber +
                                                        "', See logs for more information."
                                                                LogEntry(logFile, strMessage, False)

                                                                strMessage = "Exception error deleting payment from Invoice '" + thisInvoice.DocNumber + "'" +
                                                                    Chr(10) + Chr(10) + ex.Message
                                                                If Not ex.InnerException Is Nothing AndAlso
                                                        Not String.IsNullOrEmpty(ex.InnerException.Message) Then
                                                                    strMessage += Chr(10) + Chr(10) + "Inner Exception: " + ex.InnerException.Message
                                                                End If
                                                                MessageBox.Show(strMessage, "Exception Error", MessageBoxButtons.OK)
                                                                LogEntry(logFile, strMessage, False)
                                                            End Try
                                                        End If
                                                    Next
                                                End If
                                            Next
                                        Next
                                    End If
                                End If
                            Catch ex As Exception
                                ' This outer catch covers the payment query itself. A failure
                                ' skips only this invoice's payments, and the credit memo and
                                ' invoice passes still run.
                                Dim strMessage As String = "Exception error deleting payment for Invoice '" + thisInvoice.DocNumber +
                                                        "', See logs for more information."
                                LogEntry(logFile, strMessage, False)

                                strMessage = "Exception error deleting payment for Invoice '" + thisInvoice.DocNumber + "'" +
                                    Chr(10) + Chr(10) + ex.Message
                                If Not ex.InnerException Is Nothing AndAlso
                                                        Not String.IsNullOrEmpty(ex.InnerException.Message) Then
                                    strMessage += Chr(10) + Chr(10) + "Inner Exception: " + ex.InnerException.Message
                                End If
                                MessageBox.Show(strMessage, "Exception Error", MessageBoxButtons.OK)
                                LogEntry(logFile, strMessage, False)
                            End Try
                        Next

                        For Each thisInvoice As Invoice In InvoicesToDelete
                            ' A new list per invoice, so memos from an earlier invoice are not
                            ' deleted twice through this list.
                            CreditMemosToDelete = New List(Of CreditMemo)
                            Dim thisCreditMemo As CreditMemo

                            Try
                                If Not String.IsNullOrEmpty(Main._authTicketInfo.realmId) Then
                                    ' Every credit memo for the location's customer on the
                                    ' invoice's date is deleted, with no link check against the
                                    ' invoice. With class tracking, only memos with the location's
                                    ' class count, as for invoices. When several invoices share a
                                    ' date, the same query runs again for each one.
                                    qboQuery = "SELECT * FROM CreditMemo WHERE CustomerRef = '" + cmbSelectLocation.SelectedItem.QBReceiptCustomerItemID + "' AND TxnDate = '" + thisInvoice.TxnDate.ToString("yyyy-MM-dd") + "'"
                                    CreditMemosToDelete = Main._qBOnlineHelper.GetList(Of CreditMemo)(qboQuery, Main._authTicketInfo, "")
                                    If classTrackingEnabled Then
                                        ' RemoveAll keeps a memo only when it matches the same
                                        ' test used for invoices in the active mode: header class
                                        ' in per-transaction mode, or any sales line class in
                                        ' per-line mode.
                                        CreditMemosToDelete.RemoveAll(Function(memo) Not If(classTrackingPerTxn,
                                            memo.ClassRef IsNot Nothing AndAlso memo.ClassRef.Value = classID,
                                            memo.Line.Any(Function(memoLine) memoLine.DetailType = LineDetailTypeEnum.SalesItemLineDetail AndAlso
                                                CType(memoLine.AnyIntuitObject, SalesItemLineDetail).ClassRef IsNot Nothing AndAlso
                                                CType(memoLine.AnyIntuitObject, SalesItemLineDetail).ClassRef.Value = classID)))
                                    End If

                                    If CreditMemosToDelete.Count > 0 Then
                                        For Each thisCreditMemo In CreditMemosToDelete
                                            Try
                                                If Not String.IsNullOrEmpty(Main._authTicketInfo.realmId) Then
                                                    ' Number and total are captured before Delete
                                                    ' replaces thisCreditMemo, so the log line can still
                                                    ' show them.
                                                    Dim docNumber As String = thisCreditMemo.DocNumber
                                                    Dim creditAmount As Decimal = thisCreditMemo.TotalAmt
                                                    thisCreditMemo = Main._qBOnlineHelper.Delete(Of CreditMemo)(Main._authTicketInfo, thisCreditMemo)
                                                    Dim logMessage = "Credit Memo '" + docNumber + "' for " + creditAmount.ToString("C2") + " deleted from Invoice'" + thisInvoice.DocNumber + "' from " + thisInvoice.TxnDate.ToShortDateString + "."
                                                    LogEntry(logFile, logMessage, False)
                                                End If
                                            Catch ex As Exception
                                                Dim strMessage As String = "Exception error deleting credit memo from Invoice '" + thisInvoice.DocNumber +
                                                        "', See logs for more information."
                                                LogEntry(logFile, strMessage, False)

                                                strMessage = "Exception error deleting credit memo from Invoice '" + thisInvoice.DocNumber + "'" +
                                                    Chr(10) + Chr(10) + ex.Message
                                                If Not ex.InnerException Is Nothing AndAlso
                                                        Not String.IsNullOrEmpty(ex.InnerException.Message) Then
                                                    strMessage += Chr(10) + Chr(10) + "Inner Exception: " + ex.InnerException.Message
                                                End If
                                                MessageBox.Show(strMessage, "Exception Error", MessageBoxButtons.OK)
                                                LogEntry(logFile, strMessage, False)
                                            End Try
                                        Next
                                    End If
                                End If
                            Catch ex As Exception
                                Dim strMessage As String = "Exception error deleting credit memo for Invoice '" + thisInvoice.DocNumber +
                                                        "', See logs for more information."
                                LogEntry(logFile, strMessage, False)

                                strMessage = "Exception error deleting credit memo for Invoice '" + thisInvoice.DocNumber + "'" +
                                    Chr(10) + Chr(10) + ex.Message
                                If Not ex.InnerException Is Nothing AndAlso
                                                        Not String.IsNullOrEmpty(ex.InnerException.Message) Then
                                    strMessage += Chr(10) + Chr(10) + "Inner Exception: " + ex.InnerException.Message
                                End If
                                MessageBox.Show(strMessage, "Exception Error", MessageBoxButtons.OK)
                                LogEntry(logFile, strMessage, False)
                            End Try
                        Next

                        'delete the invoices once payments are deleted on any active invoices
                        For Each thisInvoice As Invoice In InvoicesToDelete
                            Try
                                If Not String.IsNullOrEmpty(Main._authTicketInfo.realmId) Then
                                    ' Number, date and total are read first because Delete's
                                    ' return value replaces thisInvoice before the log line is
                                    ' built.
                                    Dim docNumber As String = thisInvoice.DocNumber
                                    Dim IdateTime As DateTime = thisInvoice.TxnDate
                                    Dim InvoiceTotal As Decimal = thisInvoice.TotalAmt
                                    ' The invoice is deleted even if deleting its payments or
                                    ' credit memos failed, since those errors were caught and the
                                    ' loop kept going.
                                    thisInvoice = Main._qBOnlineHelper.Delete(Of Invoice)(Main._authTicketInfo, thisInvoice)
                                    Dim logMessage = "Invoice '" + docNumber + "' for " + InvoiceTotal.ToString("C2") + " from " + IdateTime.ToShortDateString + " is deleted."
                                    LogEntry(logFile, logMessage, False)
                                End If
                            Catch ex As Exception
                                ' A failed invoice is logged and shown, and the loop continues
                                ' with the next invoice.
                                Dim strMessage As String = "Exception error deleting Invoice, See logs for more information."
                                LogEntry(logFile, strMessage, False)

                                strMessage = "Exception error deleting Invoice" + Chr(10) + Chr(10) + ex.Message
                                If Not ex.InnerException Is Nothing AndAlso
                                                        Not String.IsNullOrEmpty(ex.InnerException.Message) Then
                                    strMessage += Chr(10) + Chr(10) + "Inner Exception: " + ex.InnerException.Message
                                End If
                                MessageBox.Show(strMessage, "Exception Error", MessageBoxButtons.OK)
                                LogEntry(logFile, strMessage, False)
                            End Try
                        Next
                    End If
                End If
            End If
        Catch ex As Exception
            ' Reached mainly when the invoice query or the class filter throws. No invoice,
            ' payment or memo work follows, but btnProcess_Click still runs the journal entry
            ' pass.
            LogEntry(logFile, "Exception error deleting Invoices: " + ex.Message, False)
            MessageBox.Show("Exception error deleting Invoices" + Chr(10) + Chr(10) + ex.Message, "Exception Error", MessageBoxButtons.OK)
        End Try
    End Sub

    ''' <summary>
    ''' Deletes journal entries in the date or range whose private note is "Sales COGS" and that
    ''' pass a class test on their lines. The note text is fixed in the filter; txnType only labels
    ''' log lines and messages.
    ''' </summary>
    Private Sub DeleteJournalEntryTransactions(ByVal docRef As String, ByVal txnType As String)
        Try
            Dim JournalEntriesToDelete = New List(Of JournalEntry)
            ' As with invoices, an empty realm ID after a failed connection skips the pass.
            If Not String.IsNullOrEmpty(Main._authTicketInfo.realmId) Then
                Dim qboQuery = ""

                ' Same date rule as the invoice query. The query has no customer or class
                ' condition, so every journal entry in the dates is fetched and filtered below.
                If dtEndDelete.Checked And dtEndDelete.Value > dtStartDelete.Value Then
                    qboQuery = "SELECT * FROM JournalEntry WHERE TxnDate >= '" + dtStartDelete.Value.ToString("yyyy-MM-dd") +
                        "' AND TxnDate <= '" + dtEndDelete.Value.ToString("yyyy-MM-dd") + "'"
                Else
                    qboQuery = "SELECT * FROM JournalEntry WHERE TxnDate = '" + dtStartDelete.Value.ToString("yyyy-MM-dd") + "'"
                End If
                ' All matching entries come back and are filtered on the client, so a wide range
                ' loads every journal entry in it.
                JournalEntriesToDelete = Main._qBOnlineHelper.GetList(Of JournalEntry)(qboQuery, Main._authTicketInfo, "")

                If JournalEntriesToDelete.Count > 0 Then
                    If classTrackingEnabled Then
                        'Class is being tracked 
                        For i As Integer = JournalEntriesToDelete.Count - 1 To 0 Step -1
                            ' Walking backwards keeps RemoveAt from skipping entries. An entry
                            ' stays only if its note is "Sales COGS" and a journal line carries
                            ' the location's class.
                            Dim JournalEntryToDelete As JournalEntry = JournalEntriesToDelete(i)
                            Dim blnFound As Boolean = False

                            ' VB string equality treats a Nothing note as empty, so entries
                            ' without a private note never match and are dropped.
                            If CStr(JournalEntryToDelete.PrivateNote) = "Sales COGS" Then
                                For Each thisLine As Line In JournalEntryToDelete.Line
                                    If thisLine.DetailType = LineDetailTypeEnum.JournalEntryLineDetail Then
                                        If CType(thisLine.AnyIntuitObject, JournalEntryLineDetail).ClassRef IsNot Nothing AndAlso
                                    CType(thisLine.AnyIntuitObject, JournalEntryLineDetail).ClassRef.Value = cmbSelectLocation.SelectedItem.QBClassID Then
                                            blnFound = True
                                            Exit For
                                        End If
                                    End If
                                Next
                            End If

                            If Not blnFound Then
                                JournalEntriesToDelete.RemoveAt(i)
                            End If
                        Next
                    Else
                        'Class is not being tracked so only remove Sales COGS journal entries
                        For i As Integer = JournalEntriesToDelete.Count - 1 To 0 Step -1
                            ' Without class tracking, a "Sales COGS" entry stays if any journal
                            ' line has no class or has the entity's class ID. Entries whose lines
                            ' all carry other classes are dropped.
                            Dim JournalEntryToDelete As JournalEntry = JournalEntriesToDelete(i)
                            Dim blnFound As Boolean = False

                            If CStr(JournalEntryToDelete.PrivateNote) = "Sales COGS" Then
                                For Each thisLine As Line In JournalEntryToDelete.Line
                                    If thisLine.DetailType = LineDetailTypeEnum.JournalEntryLineDetail Then
                                        If CType(thisLine.AnyIntuitObject, JournalEntryLineDetail).ClassRef Is Nothing OrElse
                                            CType(thisLine.AnyIntuitObject, JournalEntryLineDetail).ClassRef.Value = cmbSelectLocation.SelectedItem.QBClassID Then
                                            blnFound = True
                                            Exit For
                                        End If
                                    End If
                                Next
                            End If

                            If Not blnFound Then
                                JournalEntriesToDelete.RemoveAt(i)
                            End If
                        Next
                    End If

                    If JournalEntriesToDelete.Count > 0 Then
                        ' Each entry is deleted in its own Try, so one failure is reported and the
                        ' rest are still tried.
                        For Each thisJournalEntry As JournalEntry In JournalEntriesToDelete
                            Try
                                If Not String.IsNullOrEmpty(Main._authTicketInfo.realmId) Then
                                    ' Number, ID and date are read first because Delete's return
                                    ' value replaces thisJournalEntry.
                                    Dim docNumber As String = thisJournalEntry.DocNumber
                                    Dim docId As String = thisJournalEntry.Id
                                    Dim IdateTime As DateTime = thisJournalEntry.TxnDate
                                    thisJournalEntry = Main._qBOnlineHelper.Delete(Of JournalEntry)(Main._authTicketInfo, thisJournalEntry)

                                    Dim logMessage = txnType + " Journal Entry Ref Number '" + docNumber + "', ID '" + docId + "' with Journal Date " +
                                                        IdateTime.ToShortDateString + " is deleted."
                                    LogEntry(logFile, logMessage, False)
                                End If
                            Catch ex As Exception
                                ' The short message goes to the log first, then the detailed
                                ' message is shown and logged.
                                Dim strMessage As String = "Exception error deleting the " + txnType + " Journal Entry, See logs for more information."
                                LogEntry(logFile, strMessage, False)

                                strMessage = "Exception error deleting the " + txnType + " Journal Entry" + Chr(10) + Chr(10) + ex.Message
                                If Not ex.InnerException Is Nothing AndAlso
                                                        Not String.IsNullOrEmpty(ex.InnerException.Message) Then
                                    strMessage += Chr(10) + Chr(10) + "Inner Exception: " + ex.InnerException.Message
                                End If
                                MessageBox.Show(strMessage, "Exception Error", MessageBoxButtons.OK)
                                LogEntry(logFile, strMessage, False)
                            End Try
                        Next
                    End If
                End If
            End If

        Catch ex As Exception
            ' The outer catch mainly covers the query and the filtering. When it fires, no entries
            ' from this run are deleted.
            LogEntry(logFile, "Exception error deleting the " + txnType + " Journal Entries: " + ex.Message, False)
            MessageBox.Show("Exception error deleting the " + txnType + " Journal Entries" + Chr(10) + Chr(10) + ex.Message, "Exception Error", MessageBoxButtons.OK)
        End Try
    End Sub

#End Region

End Class
