' Reloads the QuickBooks Online pick lists on the settings form for the chosen company file, then
' optionally restores one saved entity's selections into them. The method refreshes the auth
' ticket and reads company preferences to set the class and department tracking flags. It queries
' classes, departments, customers, active service items, non-inventory items, accounts and payment
' methods, and keeps each result in a form field. Narrower lists are built from those fields by
' item or account type, and most are bound to a combo box with a placeholder row. When an entity
' is passed, its saved IDs and flags are pushed into the freshly bound controls, so the binding
' must come before the restore. Its cross-reference lists are then copied onto the current and
' initial entity snapshots.
Imports Intuit.Ipp.Data

Partial Public Class AppSettingsTree
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' An Async Sub returns to the caller at its only Await, so the caller cannot wait for the
    ''' lists to finish or see its exceptions; every failure is handled inside. The passed ticket is
    ''' replaced by the refreshed one, and that refreshed ticket is used for every query. When
    ''' entityQuery is given, it must yield exactly one entity, because each read goes through
    ''' Single(); an empty or multi-element sequence throws into the outer catch.
    ''' </summary>
    Private Async Sub UpdateQBOControls(_authTicketInfo As QBOnlineHelper.QBOnlineHelper.AuthTicketInfo, Optional entityQuery As IEnumerable(Of AppClassHelper.BlazeEntity) = Nothing)

        ' The status label and the three entity buttons are locked only when a company file is
        ' selected. They are unlocked and the label turns green only at the end of the normal
        ' path, so an early exit or an error leaves them in this loading state here.
        If Not String.IsNullOrEmpty(Me.cmbEntityQBFile.SelectedValue) Then
            lblQBFileStatus.ForeColor = Color.Red
            lblQBFileStatus.Text = "Loading data for " + Me.cmbEntityQBFile.SelectedItem.QBCompanyName
            ' The code before the first Await runs on the caller's thread without yielding, so
            ' Refresh paints the red "Loading" text now rather than waiting for the message loop.
            lblQBFileStatus.Refresh()

            Me.btnEntityDelete.Enabled = False
            Me.btnEntityAddUpdate.Enabled = False
            Me.btnEntityClear.Enabled = False
        End If

        Try

            ' Without a configured client ID, nothing below runs: no list is reloaded, no entity
            ' is restored, and the buttons locked above stay disabled.
            If Not String.IsNullOrEmpty(AppMethodHelper.qboConnection.ClientID) Then

                ' The helper is rebuilt on each call from the shared connection settings and
                ' environment, so changes to those settings take effect on the next reload.
                Dim qboHelper As QBOnlineHelper.QBOnlineHelper = New QBOnlineHelper.QBOnlineHelper(AppMethodHelper.qboConnection.ClientID, AppMethodHelper.qboConnection.ClientSecret, AppMethodHelper.qboConnection.RedirectURL, AppMethodHelper.qboEnvironment, AppMethodHelper.qboConnection.QueryBaseURL, "", "")

                'QB Company settings
                Me.classTrackingEnabled = False
                ' The tracking flags are cleared before preferences are read, so a company whose
                ' preferences are missing or fail to load ends up with tracking off rather than
                ' with the previous company's flags.
                Me.classTrackingByTxn = False
                Me.classTrackingByLine = False
                Me.departmentTrackingEnabled = False
                Me.departmentLabel = ""

                Try

                    ' The refreshed ticket overwrites the parameter, and each GetList call below
                    ' uses it. If this call throws, the catch at the end of this block reports the
                    ' error and the earlier ticket is kept.
                    _authTicketInfo = Await qboHelper.getAuthTicketInfo(_authTicketInfo)

                    ' Blocks the current thread for one second before the preferences request; the
                    ' form does not repaint during that time.
                    System.Threading.Thread.Sleep(1000)

                    ' An empty realm ID means there is no company to query; preferences are
                    ' skipped here, and each list query below makes the same check.
                    If Not String.IsNullOrEmpty(_authTicketInfo.realmId) Then

                        Me.companyPreferences = qboHelper.GetQBOCompanyPreferences(_authTicketInfo)


                        ' A missing preferences object is only logged; the tracking flags keep the
                        ' False values set above.
                        If Me.companyPreferences Is Nothing Then
                            LogEntry(logFile, "QB Company Preferences not found. Class Tracking and Discounts will not be enabled.", False)

                        End If

                        If Not Me.companyPreferences Is Nothing Then

                            If Not Me.companyPreferences.AccountingInfoPrefs Is Nothing Then
                                Try
                                    ' Per-transaction class tracking is checked first, so when a
                                    ' company reports both per-transaction and per-line tracking,
                                    ' only classTrackingByTxn is set. Example: PerTxn True and
                                    ' PerTxnLine True gives enabled True, byTxn True and byLine
                                    ' False. Each "Specified" flag must also be True, so a value
                                    ' the service did not send is ignored.
                                    If Me.companyPreferences.AccountingInfoPrefs.ClassTrackingPerTxnSpecified = True And Me.companyPreferences.AccountingInfoPrefs.ClassTrackingPerTxn = True Then
                                        Me.classTrackingEnabled = True
                                        Me.classTrackingByTxn = True
                                    ElseIf Me.companyPreferences.AccountingInfoPrefs.ClassTrackingPerTxnLineSpecified = True And Me.companyPreferences.AccountingInfoPrefs.ClassTrackingPerTxnLine = True Then
                                        Me.classTrackingEnabled = True
                                        Me.classTrackingByLine = True
                                    End If

                                    ' The department term is taken from the company's own
                                    ' preferences and later shown as "QB " plus that term. For
                                    ' example, a company that calls departments "Location" sees
                                    ' the label "QB Location".
                                    If Me.companyPreferences.AccountingInfoPrefs.TrackDepartmentsSpecified = True And Me.companyPreferences.AccountingInfoPrefs.TrackDepartments = True Then
                                        Me.departmentTrackingEnabled = True
                                        Me.departmentLabel = Me.companyPreferences.AccountingInfoPrefs.DepartmentTerminology
                                    End If

                                Catch ex As Exception
                                    ' Only errors while reading the preference fields land here;
                                    ' flags already set before the error keep their values, and
                                    ' loading continues.
                                    MessageBox.Show("There was an error accessing QuickBooks Online Company Preferences" + ControlChars.Lf + ControlChars.Lf + ex.Message, "Company Preferences", MessageBoxButtons.OK)
                                End Try
                            End If
                        End If
                    End If


                Catch ex As Exception
                    ' This catch covers the ticket refresh and the preferences fetch. The inner
                    ' exception's message is appended to the outer one, and loading then goes on
                    ' to the lists.
                    Dim errString As String = "There was an error accessing QuickBooks Online Preferences" + ControlChars.Lf + ControlChars.Lf + "Message: " + ex.Message
                    If Not ex.InnerException Is Nothing Then
                        errString = errString + ControlChars.Lf + ControlChars.Lf + "Inner Exception: " + ex.InnerException.Message
                    End If

                    MessageBox.Show(errString, "Preferences", MessageBoxButtons.OK)

                End Try

                ''QB Class list
                Try
                    If Not String.IsNullOrEmpty(_authTicketInfo.realmId) Then
                        ' Only active classes are offered.
                        Dim query As String = "SELECT * FROM Class WHERE Active = true"
                        ' If this query throws, qboClassList is emptied, so no class of another
                        ' company stays on offer.
                        Me.qboClassList = qboHelper.GetList(Of Intuit.Ipp.Data.Class)(query, _authTicketInfo, "Class")
                    End If
                Catch ex As Exception
                    MessageBox.Show("There was an error accessing QuickBooks Online " + ControlChars.Lf + ControlChars.Lf + ex.Message, "File Selection", MessageBoxButtons.OK)
                    Me.qboClassList = New List(Of Intuit.Ipp.Data.Class)
                End Try

                ' Classes use a three-way rule. With more than one class, the list is sorted by
                ' full name and an "<Not Selected>" row with Id "" is put first. With none, the
                ' list holds a single "<Not Available>" row. With exactly one, the list is left
                ' alone, so that class is preselected at index 0. Example: [B, A] becomes [<Not
                ' Selected>, A, B].
                If Me.qboClassList.Count > 1 Then
                    Me.qboClassList.Sort(Function(x, y) x.FullyQualifiedName.CompareTo(y.FullyQualifiedName))

                    Dim blankClassList As New Intuit.Ipp.Data.Class
                    ' An empty Id is what SelectedValue returns when the placeholder row is kept.
                    blankClassList.Id = ""

                    blankClassList.FullyQualifiedName = "<Not Selected>"
                    Me.qboClassList.Insert(0, blankClassList)

                ElseIf Me.qboClassList.Count = 0 Then
                    Dim noClassList As New Intuit.Ipp.Data.Class
                    noClassList.Id = ""
                    noClassList.FullyQualifiedName = "<Not Available>"
                    Me.qboClassList.Insert(0, noClassList)
                End If

                ' initializing is True only while the combo is rebound and its first row selected,
                ' so code that reads the flag during the selection events raised here can tell
                ' them apart from user choices.
                Me.initializing = True
                ' Clearing DataSource first makes the next assignment rebind the combo, even when
                ' the same list instance is assigned again.
                Me.cmbQBClass.DataSource = Nothing

                Me.cmbQBClass.DataSource = Me.qboClassList
                Me.cmbQBClass.DisplayMember = "FullyQualifiedName"
                Me.cmbQBClass.ValueMember = "Id"
                ' Index 0 is the placeholder row or, for a single-class company, that one class.
                Me.cmbQBClass.SelectedIndex = 0

                Me.initializing = False


                ' Only the visibility of the department row depends on the tracking preference;
                ' the department list below is still loaded and bound either way.
                If Me.departmentTrackingEnabled = True Then
                    Me.lblQBDepartment.Text = "QB " & Me.departmentLabel
                    Me.lblQBDepartment.Visible = True
                    Me.cmbQBDepartment.Visible = True
                Else
                    Me.lblQBDepartment.Visible = False
                    Me.cmbQBDepartment.Visible = False
                End If

                ''QB Department list
                Try
                    If Not String.IsNullOrEmpty(_authTicketInfo.realmId) Then
                        Dim query As String = "SELECT * FROM Department WHERE Active = true"
                        ' Departments are loaded the same way as classes. A failed query leaves an
                        ' empty list, which the rule below turns into "<Not Available>".
                        Me.qboDepartmentList = qboHelper.GetList(Of Intuit.Ipp.Data.Department)(query, _authTicketInfo, "Department")
                    End If
                Catch ex As Exception
                    MessageBox.Show("There was an error accessing QuickBooks Online " + ControlChars.Lf + ControlChars.Lf + ex.Message, "File Selection", MessageBoxButtons.OK)
                    Me.qboDepartmentList = New List(Of Intuit.Ipp.Data.Department)
                End Try

                ' The same three-way rule as for classes applies: more than one department gives a
                ' sorted list with "<Not Selected>" first, none gives a single "<Not Available>"
                ' row, and exactly one is left as is.
                If Me.qboDepartmentList.Count > 1 Then
                    Me.qboDepartmentList.Sort(Function(x, y) x.FullyQualifiedName.CompareTo(y.FullyQualifiedName))

                    Dim blankDeptList As New Department
                    blankDeptList.Id = ""

                    blankDeptList.FullyQualifiedName = "<Not Selected>"
                    Me.qboDepartmentList.Insert(0, blankDeptList)
                ElseIf Me.qboDepartmentList.Count = 0 Then
                    Dim noDeptList As New Department
                    noDeptList.Id = ""
                    noDeptList.FullyQualifiedName = "<Not Available>"
                    Me.qboDepartmentList.Insert(0, noDeptList)

                End If

                Me.initializing = True
                Me.cmbQBDepartment.DataSource = Nothing
                Me.cmbQBDepartment.DataSource = Me.qboDepartmentList
                Me.cmbQBDepartment.DisplayMember = "FullyQualifiedName"
                Me.cmbQBDepartment.ValueMember = "Id"
                Me.cmbQBDepartment.SelectedIndex = 0
                Me.initializing = False


                ''QB Customer list
                Try
                    If Not String.IsNullOrEmpty(_authTicketInfo.realmId) Then
                        Dim query As String = "SELECT * FROM Customer WHERE Active = true"
                        ' Only active customers are loaded.
                        Me.qboCustomerList = qboHelper.GetList(Of Intuit.Ipp.Data.Customer)(query, _authTicketInfo, "Customer")
                    End If
                Catch ex As Exception
                    MessageBox.Show("There was an error accessing QuickBooks Online " + ControlChars.Lf + ControlChars.Lf + ex.Message, "File Selection", MessageBoxButtons.OK)
                    Me.qboCustomerList = New List(Of Intuit.Ipp.Data.Customer)
                End Try

                ' Customers use a two-way rule. Any count other than one is sorted and gets "<Not
                ' Selected>" first, so zero customers give a one-row list holding only "<Not
                ' Selected>". A single customer is kept alone and preselected. Example: 0 gives
                ' [<Not Selected>], 1 gives [C], and 3 give [<Not Selected>, then the three
                ' sorted].
                If Me.qboCustomerList.Count <> 1 Then
                    Me.qboCustomerList.Sort(Function(x, y) x.FullyQualifiedName.CompareTo(y.FullyQualifiedName))

                    Dim blankCustList As New Customer
                    blankCustList.Id = ""

                    blankCustList.FullyQualifiedName = "<Not Selected>"
                    Me.qboCustomerList.Insert(0, blankCustList)
                End If


                Me.initializing = True
                Me.cmbSalesRecCustomer.DataSource = Nothing
                Me.cmbSalesRecCustomer.DataSource = Me.qboCustomerList
                Me.cmbSalesRecCustomer.DisplayMember = "FullyQualifiedName"
                Me.cmbSalesRecCustomer.ValueMember = "Id"
                Me.cmbSalesRecCustomer.SelectedIndex = 0
                Me.initializing = False

                ''QB Service Item List List
                Try
                    If Not String.IsNullOrEmpty(_authTicketInfo.realmId) Then
                        Dim query As String = "SELECT * FROM Item WHERE Type = 'Service' AND Active = true"
                        ' Every item-based picker below is filtered from this one list of active
                        ' service items. If this query fails, all of those pickers receive no real
                        ' items.
                        Me.qboAllServiceItemList = qboHelper.GetList(Of Intuit.Ipp.Data.Item)(query, _authTicketInfo, "Item")
                    End If
                Catch ex As Exception
                    MessageBox.Show("There was an error accessing QuickBooks Online " + ControlChars.Lf + ControlChars.Lf + ex.Message, "File Selection", MessageBoxButtons.OK)
                    Me.qboAllServiceItemList = New List(Of Intuit.Ipp.Data.Item)
                End Try

                ''QB Account list
                Try
                    If Not String.IsNullOrEmpty(_authTicketInfo.realmId) Then
                        Dim query As String = "SELECT * FROM Account WHERE Active = true"
                        ' The full list of active accounts is loaded once and then split into
                        ' deposit, inventory asset, COGS and bill account lists by AccountType.
                        Me.qboAllAccountList = qboHelper.GetList(Of Intuit.Ipp.Data.Account)(query, _authTicketInfo, "Account")
                    End If
                Catch ex As Exception
                    MessageBox.Show("There was an error accessing QuickBooks Online " + ControlChars.Lf + ControlChars.Lf + ex.Message, "File Selection", MessageBoxButtons.OK)
                    Me.qboAllAccountList = New List(Of Account)
                End Try

                ' Deposit candidates are accounts of type Bank or OtherCurrentAsset. This list is
                ' only stored in a field; no combo is bound to it in this method.
                Me.qboDepositAccountList = New List(Of Account)
                For Each accountRec As Account In Me.qboAllAccountList
                    If accountRec.AccountType = AccountTypeEnum.OtherCurrentAsset Or accountRec.AccountType = AccountTypeEnum.Bank Then
                        Me.qboDepositAccountList.Add(accountRec)
                    End If
                Next

                ''QB Anticipated Payment Method list
                Try
                    If Not String.IsNullOrEmpty(_authTicketInfo.realmId) Then
                        Dim query As String = "SELECT * FROM PaymentMethod WHERE Active = true"
                        ' Payment methods are loaded like the other lists, except that the last
                        ' argument is an empty string where the other calls pass the entity name.
                        Me.qboPaymentMethodList = qboHelper.GetList(Of Intuit.Ipp.Data.PaymentMethod)(query, _authTicketInfo, "")
                    End If
                Catch ex As Exception
                    MessageBox.Show("There was an error accessing QuickBooks Online " + ControlChars.Lf + ControlChars.Lf + ex.Message, "File Selection", MessageBoxButtons.OK)
                    Me.qboPaymentMethodList = New List(Of Intuit.Ipp.Data.PaymentMethod)
                End Try

                ' The refund and payment-offset lists take each entry of the service query whose
                ' Type is Service. Neither list gets a placeholder row here; they are kept only in
                ' fields.
                Me.qboRefundItemList = New List(Of Item)
                For Each itemRec As Item In Me.qboAllServiceItemList
                    If itemRec.Type = ItemTypeEnum.Service Then
                        Me.qboRefundItemList.Add(itemRec)
                    End If
                Next

                Me.qboPaymentOffsetItemList = New List(Of Item)
                For Each itemRec As Item In Me.qboAllServiceItemList
                    If itemRec.Type = ItemTypeEnum.Service Then
                        Me.qboPaymentOffsetItemList.Add(itemRec)
                    End If
                Next


                ''QB Non Inventory Item List List (used by inventory fields)
                Me.qboNonInventoryItemList = New List(Of Item)

                ' This query has no local Try, so if it throws, control jumps to the outer catch
                ' and the remaining lists, the entity restore and the button re-enable are all
                ' skipped.
                If Not String.IsNullOrEmpty(_authTicketInfo.realmId) Then
                    Dim query As String = "SELECT * FROM Item WHERE Type = 'NonInventory' AND Active = true"
                    Me.qboNonInventoryItemList = qboHelper.GetList(Of Intuit.Ipp.Data.Item)(query, _authTicketInfo, "Item")
                End If

                ''QB Inventory Asset Account List
                Me.qboInvAssetAccountList = New List(Of Account)
                ' Only OtherCurrentAsset accounts qualify as inventory asset accounts.
                For Each accountRec As Account In Me.qboAllAccountList
                    If accountRec.AccountType = AccountTypeEnum.OtherCurrentAsset Then
                        Me.qboInvAssetAccountList.Add(accountRec)
                    End If
                Next

                ''QB Cost of Goods Sold Account List
                Me.qboCOGSAccountList = New List(Of Account)
                ' COGS accounts are those whose type is CostOfGoodsSold.
                For Each accountRec As Account In Me.qboAllAccountList
                    If accountRec.AccountType = AccountTypeEnum.CostOfGoodsSold Then
                        Me.qboCOGSAccountList.Add(accountRec)
                    End If
                Next

                ' The tax item list is built from the service items and kept without a
                ' placeholder.
                Me.qboTaxItemList = New List(Of Item)
                For Each itemRec As Item In Me.qboAllServiceItemList
                    If itemRec.Type = ItemTypeEnum.Service Then
                        Me.qboTaxItemList.Add(itemRec)
                    End If
                Next

                ''QB Total Sales Offset Item list
                Me.qboTotalSalesOffsetItemList = New List(Of Item)
                For Each itemRec As Item In Me.qboAllServiceItemList
                    If itemRec.Type = ItemTypeEnum.Service Then
                        Me.qboTotalSalesOffsetItemList.Add(itemRec)
                    End If
                Next

                ' Item pickers use the same rule as customers: any count other than one is sorted
                ' and gets "<Not Selected>" at index 0, so an empty service list still yields a
                ' one-row combo. A single item is preselected.
                If Me.qboTotalSalesOffsetItemList.Count <> 1 Then
                    Me.qboTotalSalesOffsetItemList.Sort(Function(x, y) x.FullyQualifiedName.CompareTo(y.FullyQualifiedName))

                    Dim blankItemList As New Item
                    blankItemList.Id = ""

                    blankItemList.FullyQualifiedName = "<Not Selected>"
                    Me.qboTotalSalesOffsetItemList.Insert(0, blankItemList)
                End If

                ' The same rebinding sequence as for the class combo is used: the flag is raised,
                ' the source is cleared and rebound, row 0 is selected, and the flag is lowered.
                Me.initializing = True

                Me.cmbTotalSalesOffestItem.DataSource = Nothing

                Me.cmbTotalSalesOffestItem.DataSource = Me.qboTotalSalesOffsetItemList
                Me.cmbTotalSalesOffestItem.DisplayMember = "FullyQualifiedName"
                Me.cmbTotalSalesOffestItem.ValueMember = "Id"
                Me.cmbTotalSalesOffestItem.SelectedIndex = 0

                Me.initializing = False

                ''QB Delivery Fees Item list
                Me.qboDeliveryFeesItemList = New List(Of Item)
                ' Delivery fee items come from the same service list and follow the same
                ' placeholder rule below.
                For Each itemRec As Item In Me.qboAllServiceItemList
                    If itemRec.Type = ItemTypeEnum.Service Then
                        Me.qboDeliveryFeesItemList.Add(itemRec)
                    End If
                Next

                If Me.qboDeliveryFeesItemList.Count <> 1 Then
                    Me.qboDeliveryFeesItemList.Sort(Function(x, y) x.FullyQualifiedName.CompareTo(y.FullyQualifiedName))

                    Dim blankItemList As New Item
                    blankItemList.Id = ""

                    blankItemList.FullyQualifiedName = "<Not Selected>"
                    Me.qboDeliveryFeesItemList.Insert(0, blankItemList)
                End If

                Me.initializing = True

                Me.cmbDeliveryFeesItem.DataSource = Nothing

                Me.cmbDeliveryFeesItem.DataSource = Me.qboDeliveryFeesItemList
                Me.cmbDeliveryFeesItem.DisplayMember = "FullyQualifiedName"
                Me.cmbDeliveryFeesItem.ValueMember = "Id"
                Me.cmbDeliveryFeesItem.SelectedIndex = 0

                Me.initializing = False

                ''QB Card Processing Fees Item list
                Me.qboCardFeesItemList = New List(Of Item)
                ' Card processing fee items come from the same service list and follow the same
                ' placeholder rule below.
                For Each itemRec As Item In Me.qboAllServiceItemList
                    If itemRec.Type = ItemTypeEnum.Service Then
                        Me.qboCardFeesItemList.Add(itemRec)
                    End If
                Next

                If Me.qboCardFeesItemList.Count <> 1 Then
                    Me.qboCardFeesItemList.Sort(Function(x, y) x.FullyQualifiedName.CompareTo(y.FullyQualifiedName))

                    Dim blankItemList As New Item
                    blankItemList.Id = ""

                    blankItemList.FullyQualifiedName = "<Not Selected>"
                    Me.qboCardFeesItemList.Insert(0, blankItemList)
                End If

                Me.initializing = True

                Me.cmbCardFeesItem.DataSource = Nothing

                Me.cmbCardFeesItem.DataSource = Me.qboCardFeesItemList
                Me.cmbCardFeesItem.DisplayMember = "FullyQualifiedName"
                Me.cmbCardFeesItem.ValueMember = "Id"
                Me.cmbCardFeesItem.SelectedIndex = 0

                Me.initializing = False


                ''QB Discount Item list
                If Me.cbShowDiscount.Checked Then
                    ' The discount row is hidden while cbShowDiscount is checked and shown when it
                    ' is unchecked. This matches the restore further down, which applies a saved
                    ' discount item only when ShowDiscount is False.
                    Me.cmbDiscountItem.Visible = False
                    Me.lblDiscountItem.Visible = False
                Else
                    Me.lblDiscountItem.Visible = True
                    Me.cmbDiscountItem.Visible = True
                End If

                Me.qboDiscountItemList = New List(Of Item)
                For Each itemRec As Item In Me.qboAllServiceItemList
                    If itemRec.Type = ItemTypeEnum.Service Then
                        Me.qboDiscountItemList.Add(itemRec)
                    End If
                Next

                If Me.qboDiscountItemList.Count <> 1 Then
                    Me.qboDiscountItemList.Sort(Function(x, y) x.FullyQualifiedName.CompareTo(y.FullyQualifiedName))

                    Dim blankItemList As New Item
                    blankItemList.Id = ""

                    blankItemList.FullyQualifiedName = "<Not Selected>"
                    Me.qboDiscountItemList.Insert(0, blankItemList)
                End If
                ' When the company has no service items, a checked show-discount box is cleared
                ' and both controls take its new value, False. Example: checked with 0 items ends
                ' unchecked with the label and combo hidden.
                If Me.cbShowDiscount.Checked = True And Me.qboAllServiceItemList.Count = 0 Then
                    Me.cbShowDiscount.Checked = False
                    Me.lblDiscountItem.Visible = Me.cbShowDiscount.Checked
                    Me.cmbDiscountItem.Visible = Me.cbShowDiscount.Checked


                End If

                ' The discount combo is bound even when it is hidden, so a later restore or toggle
                ' finds its list in place.
                Me.initializing = True

                Me.cmbDiscountItem.DataSource = Nothing

                Me.cmbDiscountItem.DataSource = Me.qboDiscountItemList
                Me.cmbDiscountItem.DisplayMember = "FullyQualifiedName"
                Me.cmbDiscountItem.ValueMember = "Id"
                Me.cmbDiscountItem.SelectedIndex = 0

                Me.initializing = False

                ''QB Return Item list
                Me.qboReturnItemList = New List(Of Item)
                ' Return items come from the same service list and follow the same placeholder
                ' rule below.
                For Each itemRec As Item In Me.qboAllServiceItemList
                    If itemRec.Type = ItemTypeEnum.Service Then
                        Me.qboReturnItemList.Add(itemRec)
                    End If
                Next

                If Me.qboReturnItemList.Count <> 1 Then
                    Me.qboReturnItemList.Sort(Function(x, y) x.FullyQualifiedName.CompareTo(y.FullyQualifiedName))

                    Dim blankItemList As New Item
                    blankItemList.Id = ""

                    blankItemList.FullyQualifiedName = "<Not Selected>"
                    Me.qboReturnItemList.Insert(0, blankItemList)

                End If
                ' A checked show-return box is cleared when there are no service items, and the
                ' return label and combo are hidden to match.
                If Me.cbShowReturn.Checked = True And Me.qboAllServiceItemList.Count = 0 Then
                    Me.cbShowReturn.Checked = False
                    Me.lblReturnItem.Visible = Me.cbShowReturn.Checked
                    Me.cmbReturnItem.Visible = Me.cbShowReturn.Checked
                End If

                Me.initializing = True

                Me.cmbReturnItem.DataSource = Nothing
                Me.cmbReturnItem.DataSource = Me.qboReturnItemList
                Me.cmbReturnItem.DisplayMember = "FullyQualifiedName"
                Me.cmbReturnItem.ValueMember = "Id"
                Me.cmbReturnItem.SelectedIndex = 0

                Me.initializing = False

                ''QB Round Up Item list
                Me.qboRoundUpItemList = New List(Of Item)
                ' Round-up items come from the same service list and follow the same placeholder
                ' rule below.
                For Each itemRec As Item In Me.qboAllServiceItemList
                    If itemRec.Type = ItemTypeEnum.Service Then
                        Me.qboRoundUpItemList.Add(itemRec)
                    End If
                Next

                If Me.qboRoundUpItemList.Count <> 1 Then
                    Me.qboRoundUpItemList.Sort(Function(x, y) x.FullyQualifiedName.CompareTo(y.FullyQualifiedName))

                    Dim blankItemList As New Item
                    blankItemList.Id = ""

                    blankItemList.FullyQualifiedName = "<Not Selected>"
                    Me.qboRoundUpItemList.Insert(0, blankItemList)

                End If
                ' The round-up checkbox is handled the same way: with no service items it is
                ' unchecked and its label and combo are hidden.
                If Me.cbRoundUp.Checked = True And Me.qboAllServiceItemList.Count = 0 Then
                    Me.cbRoundUp.Checked = False
                    Me.lblRoundUpItem.Visible = Me.cbRoundUp.Checked
                    Me.cmbRoundUpItem.Visible = Me.cbRoundUp.Checked

                End If

                Me.initializing = True

                Me.cmbRoundUpItem.DataSource = Nothing
                Me.cmbRoundUpItem.DataSource = Me.qboRoundUpItemList
                Me.cmbRoundUpItem.DisplayMember = "FullyQualifiedName"
                Me.cmbRoundUpItem.ValueMember = "Id"
                Me.cmbRoundUpItem.SelectedIndex = 0

                Me.initializing = False

                ''QB adj Item list
                Me.qboAdjItemList = New List(Of Item)
                ' Adjustment items come from the same service list and follow the same placeholder
                ' rule below.
                For Each itemRec As Item In Me.qboAllServiceItemList
                    If itemRec.Type = ItemTypeEnum.Service Then
                        Me.qboAdjItemList.Add(itemRec)
                    End If
                Next

                If Me.qboAdjItemList.Count <> 1 Then
                    Me.qboAdjItemList.Sort(Function(x, y) x.FullyQualifiedName.CompareTo(y.FullyQualifiedName))

                    Dim blankItemList As New Item
                    blankItemList.Id = ""

                    blankItemList.FullyQualifiedName = "<Not Selected>"
                    Me.qboAdjItemList.Insert(0, blankItemList)

                End If

                Me.initializing = True

                Me.cmbAdjItem.DataSource = Nothing
                Me.cmbAdjItem.DataSource = Me.qboAdjItemList
                Me.cmbAdjItem.DisplayMember = "FullyQualifiedName"
                Me.cmbAdjItem.ValueMember = "Id"
                Me.cmbAdjItem.SelectedIndex = 0

                Me.initializing = False

                ''QB Tips Item list
                Me.qboTipsItemList = New List(Of Item)
                ' Tips items come from the same service list and follow the same placeholder rule
                ' below.
                For Each itemRec As Item In Me.qboAllServiceItemList
                    If itemRec.Type = ItemTypeEnum.Service Then
                        Me.qboTipsItemList.Add(itemRec)
                    End If
                Next

                If Me.qboTipsItemList.Count <> 1 Then
                    Me.qboTipsItemList.Sort(Function(x, y) x.FullyQualifiedName.CompareTo(y.FullyQualifiedName))

                    Dim blankItemList As New Item
                    blankItemList.Id = ""

                    blankItemList.FullyQualifiedName = "<Not Selected>"
                    Me.qboTipsItemList.Insert(0, blankItemList)

                End If

                Me.initializing = True

                Me.cmbTipsItem.DataSource = Nothing
                Me.cmbTipsItem.DataSource = Me.qboTipsItemList
                Me.cmbTipsItem.DisplayMember = "FullyQualifiedName"
                Me.cmbTipsItem.ValueMember = "Id"
                Me.cmbTipsItem.SelectedIndex = 0


                Me.initializing = False
                ''QB Delivery Discount Item list
                Me.qboDeliveryDiscountItemList = New List(Of Item)
                ' Delivery discount items come from the same service list and follow the same
                ' placeholder rule below.
                For Each itemRec As Item In Me.qboAllServiceItemList
                    If itemRec.Type = ItemTypeEnum.Service Then
                        Me.qboDeliveryDiscountItemList.Add(itemRec)
                    End If
                Next

                If Me.qboDeliveryDiscountItemList.Count <> 1 Then
                    Me.qboDeliveryDiscountItemList.Sort(Function(x, y) x.FullyQualifiedName.CompareTo(y.FullyQualifiedName))

                    Dim blankItemList As New Item
                    blankItemList.Id = ""

                    blankItemList.FullyQualifiedName = "<Not Selected>"
                    Me.qboDeliveryDiscountItemList.Insert(0, blankItemList)

                End If

                Me.initializing = True

                Me.cmbDeliveryDiscountItem.DataSource = Nothing
                Me.cmbDeliveryDiscountItem.DataSource = Me.qboDeliveryDiscountItemList
                Me.cmbDeliveryDiscountItem.DisplayMember = "FullyQualifiedName"
                Me.cmbDeliveryDiscountItem.ValueMember = "Id"
                Me.cmbDeliveryDiscountItem.SelectedIndex = 0


                Me.initializing = False

                'Medical 3rd Party Fields
                If Me.cbBreakoutAdultMedical.Checked Then
                    ' The medical breakout controls are only made visible here when the box is
                    ' checked; when it is unchecked, their visibility is left as it was.
                    Me.lblMedicalGroupBy.Visible = Me.cbBreakoutAdultMedical.Checked
                    Me.cmbGroupAdultMedicalBy.Visible = Me.cbBreakoutAdultMedical.Checked
                    Me.lblGroupMed3rdParty.Visible = Me.cbBreakoutAdultMedical.Checked
                    Me.cmbGroupMedicalThirdParty.Visible = Me.cbBreakoutAdultMedical.Checked
                    Me.lblAdultUseSuffix.Visible = Me.cbBreakoutAdultMedical.Checked
                    Me.txtAdultUseSuffix.Visible = Me.cbBreakoutAdultMedical.Checked
                    Me.txtMedUseSuffix.Visible = Me.cbBreakoutAdultMedical.Checked
                    Me.lblMedUseSuffix.Visible = Me.cbBreakoutAdultMedical.Checked

                End If


                ''QB AP Accounts
                Me.qboBillAPAccountList = New List(Of Account)
                ' Bill payable accounts are those whose type is AccountsPayable, with the same
                ' "<Not Selected>" rule for any count other than one.
                For Each accountRec As Account In Me.qboAllAccountList
                    If accountRec.AccountType = AccountTypeEnum.AccountsPayable Then
                        Me.qboBillAPAccountList.Add(accountRec)
                    End If
                Next

                If Me.qboBillAPAccountList.Count <> 1 Then
                    Me.qboBillAPAccountList.Sort(Function(x, y) x.FullyQualifiedName.CompareTo(y.FullyQualifiedName))

                    Dim blankAccount As New Account
                    blankAccount.Id = ""
                    blankAccount.FullyQualifiedName = "<Not Selected>"

                    Me.qboBillAPAccountList.Insert(0, blankAccount)
                End If


                Me.initializing = True
                Me.cmbBillAPAccount.DataSource = Nothing
                Me.cmbBillAPAccount.DataSource = Me.qboBillAPAccountList
                Me.cmbBillAPAccount.DisplayMember = "FullyQualifiedName"
                Me.cmbBillAPAccount.ValueMember = "Id"
                Me.cmbBillAPAccount.SelectedIndex = 0
                Me.initializing = False

                'Excise tax COGS Bill Account List
                Me.qboBillExciseCOGSAccountList = New List(Of Account)
                For Each accountRec As Account In Me.qboAllAccountList
                    ' Accounts of type CostOfGoodsSold, OtherCurrentLiability or OtherCurrentAsset
                    ' qualify for the excise COGS list. For example, a Bank or Expense account is
                    ' left out.
                    If accountRec.AccountType = AccountTypeEnum.CostOfGoodsSold Or accountRec.AccountType = AccountTypeEnum.OtherCurrentLiability Or accountRec.AccountType = AccountTypeEnum.OtherCurrentAsset Then
                        Me.qboBillExciseCOGSAccountList.Add(accountRec)
                    End If
                Next

                If Me.qboBillExciseCOGSAccountList.Count <> 1 Then
                    Me.qboBillExciseCOGSAccountList.Sort(Function(x, y) x.FullyQualifiedName.CompareTo(y.FullyQualifiedName))

                    Dim blankAccount As New Account
                    blankAccount.Id = ""
                    blankAccount.FullyQualifiedName = "<Not Selected>"

                    Me.qboBillExciseCOGSAccountList.Insert(0, blankAccount)
                End If


                Me.initializing = True
                Me.cmbBillExciseCOGSAccount.DataSource = Nothing
                Me.cmbBillExciseCOGSAccount.DataSource = Me.qboBillExciseCOGSAccountList
                Me.cmbBillExciseCOGSAccount.DisplayMember = "FullyQualifiedName"
                Me.cmbBillExciseCOGSAccount.ValueMember = "Id"
                Me.cmbBillExciseCOGSAccount.SelectedIndex = 0
                Me.initializing = False

                Me.qboBillFeesAccountList = New List(Of Account)
                For Each accountRec As Account In Me.qboAllAccountList
                    ' The fees list uses the excise set plus Expense accounts, so it is a superset
                    ' of the excise COGS list.
                    If accountRec.AccountType = AccountTypeEnum.CostOfGoodsSold Or accountRec.AccountType = AccountTypeEnum.OtherCurrentLiability Or accountRec.AccountType = AccountTypeEnum.OtherCurrentAsset Or accountRec.AccountType = AccountTypeEnum.Expense Then
                        Me.qboBillFeesAccountList.Add(accountRec)
                    End If
                Next

                If Me.qboBillFeesAccountList.Count <> 1 Then
                    Me.qboBillFeesAccountList.Sort(Function(x, y) x.FullyQualifiedName.CompareTo(y.FullyQualifiedName))

                    Dim blankAccount As New Account
                    blankAccount.Id = ""
                    blankAccount.FullyQualifiedName = "<Not Selected>"

                    Me.qboBillFeesAccountList.Insert(0, blankAccount)
                End If

                Me.initializing = True
                Me.cmbBillFeesAccount.DataSource = Nothing
                Me.cmbBillFeesAccount.DataSource = Me.qboBillFeesAccountList
                Me.cmbBillFeesAccount.DisplayMember = "FullyQualifiedName"
                Me.cmbBillFeesAccount.ValueMember = "Id"
                Me.cmbBillFeesAccount.SelectedIndex = 0
                Me.initializing = False

                ''QB Override Accounts
                Me.qboBillOverrideAccountList = New List(Of Account)
                For Each accountRec As Account In Me.qboAllAccountList
                    ' Override accounts are only of type OtherCurrentAsset, the same filter as the
                    ' inventory asset list, but this list gets a placeholder and a combo.
                    If accountRec.AccountType = AccountTypeEnum.OtherCurrentAsset Then
                        Me.qboBillOverrideAccountList.Add(accountRec)
                    End If
                Next

                If Me.qboBillOverrideAccountList.Count <> 1 Then
                    Me.qboBillOverrideAccountList.Sort(Function(x, y) x.FullyQualifiedName.CompareTo(y.FullyQualifiedName))

                    Dim blankAccount As New Account
                    blankAccount.Id = ""
                    blankAccount.FullyQualifiedName = "<Not Selected>"

                    Me.qboBillOverrideAccountList.Insert(0, blankAccount)
                End If


                Me.initializing = True
                Me.cmbBillOverrideAccount.DataSource = Nothing
                Me.cmbBillOverrideAccount.DataSource = Me.qboBillOverrideAccountList
                Me.cmbBillOverrideAccount.DisplayMember = "FullyQualifiedName"
                Me.cmbBillOverrideAccount.ValueMember = "Id"
                Me.cmbBillOverrideAccount.SelectedIndex = 0
                Me.initializing = False

                ' The bill date combo's items do not come from QuickBooks; its first entry is
                ' selected whenever it has any.
                If Me.cmbBillDate.Items.Count > 0 Then Me.cmbBillDate.SelectedIndex = 0

                ' The restore runs only after every combo has been rebound, because the saved IDs
                ' are matched against the "Id" values of the lists just loaded for this company.
                If Not entityQuery Is Nothing Then
                    ' Saved control values are applied only when a realm ID is active. The button
                    ' captions, entity snapshots and cross-reference copies below run either way.
                    If Not String.IsNullOrEmpty(AppMethodHelper.ActiveQBORealmID) Then

                        ' A nullable flag with no value is shown as unchecked; otherwise its
                        ' stored value is used.
                        If Not entityQuery.Single().ExciseInCOGS.HasValue Then
                            Me.cbExciseInCOGS.Checked = False
                        Else
                            Me.cbExciseInCOGS.Checked = entityQuery.Single().ExciseInCOGS
                        End If
                        If Not entityQuery.Single().ShowDiscount.HasValue Then
                            Me.cbShowDiscount.Checked = False
                        Else
                            Me.cbShowDiscount.Checked = entityQuery.Single().ShowDiscount
                        End If
                        If entityQuery.Single().QBClassID IsNot Nothing Then
                            ' Each saved ID is applied only when it is present, so a missing ID
                            ' leaves the combo on row 0 as bound above.
                            Me.cmbQBClass.SelectedValue = entityQuery.Single().QBClassID
                        End If
                        If entityQuery.Single().QBDepartmentID IsNot Nothing Then
                            Me.cmbQBDepartment.SelectedValue = entityQuery.Single().QBDepartmentID
                        End If
                        If entityQuery.Single().QBReceiptCustomerItemID IsNot Nothing Then
                            Me.cmbSalesRecCustomer.SelectedValue = entityQuery.Single().QBReceiptCustomerItemID
                        End If
                        If entityQuery.Single().QBCardFeesItemID IsNot Nothing Then
                            Me.cmbCardFeesItem.SelectedValue = entityQuery.Single().QBCardFeesItemID
                        End If
                        If entityQuery.Single().QBDeliveryFeesItemID IsNot Nothing Then
                            Me.cmbDeliveryFeesItem.SelectedValue = entityQuery.Single().QBDeliveryFeesItemID
                        End If
                        If entityQuery.Single().QBTotalSalesOffsetItemID IsNot Nothing Then
                            Me.cmbTotalSalesOffestItem.SelectedValue = entityQuery.Single().QBTotalSalesOffsetItemID
                        End If
                        ' The saved discount item is applied only when ShowDiscount is False, the
                        ' state in which the combo is visible. When ShowDiscount has no value, the
                        ' comparison yields Nothing, which AndAlso treats as false, so no item is
                        ' restored.
                        If entityQuery.Single().QBDiscountItemID IsNot Nothing AndAlso entityQuery.Single().ShowDiscount = False Then
                            Me.cmbDiscountItem.SelectedValue = entityQuery.Single().QBDiscountItemID
                        End If
                        ' Saved return and round-up items are applied only while their show flags
                        ' are on.
                        If entityQuery.Single().QBReturnItemID IsNot Nothing AndAlso entityQuery.Single().ShowReturn Then
                            Me.cmbReturnItem.SelectedValue = entityQuery.Single().QBReturnItemID
                        End If
                        If entityQuery.Single().QbRoundUpItemID IsNot Nothing AndAlso entityQuery.Single().ShowRoundUp Then
                            Me.cmbRoundUpItem.SelectedValue = entityQuery.Single().QbRoundUpItemID
                        End If
                        If entityQuery.Single().QbAdjItemID IsNot Nothing Then
                            Me.cmbAdjItem.SelectedValue = entityQuery.Single().QbAdjItemID
                        End If
                        If entityQuery.Single().QbTipsItemID IsNot Nothing Then
                            Me.cmbTipsItem.SelectedValue = entityQuery.Single().QbTipsItemID
                        End If
                        If entityQuery.Single().QbDeliveryDiscountItemID IsNot Nothing Then
                            Me.cmbDeliveryDiscountItem.SelectedValue = entityQuery.Single().QbDeliveryDiscountItemID
                        End If

                        If Not entityQuery.Single().BreakoutAdultMedical.HasValue Then
                            Me.cbBreakoutAdultMedical.Checked = False
                        Else
                            Me.cbBreakoutAdultMedical.Checked = entityQuery.Single().BreakoutAdultMedical
                        End If

                        ' Grouping choices are set through SelectedItem, so the saved value must
                        ' equal one of the combo's existing entries. Both are applied only when
                        ' the medical breakout is True.
                        If entityQuery.Single().GroupAdultMedicalBy IsNot Nothing AndAlso entityQuery.Single().BreakoutAdultMedical = True Then
                            Me.cmbGroupAdultMedicalBy.SelectedItem = entityQuery.Single().GroupAdultMedicalBy
                        End If
                        If entityQuery.Single().GroupMedicalThirdPartyBy IsNot Nothing AndAlso entityQuery.Single().BreakoutAdultMedical = True Then
                            Me.cmbGroupMedicalThirdParty.SelectedItem = entityQuery.Single().GroupMedicalThirdPartyBy
                        End If

                        If entityQuery.Single().QBBillAPAccountID IsNot Nothing Then
                            Me.cmbBillAPAccount.SelectedValue = entityQuery.Single().QBBillAPAccountID
                        End If
                        If entityQuery.Single().QBBillExciseCOGSAccountID IsNot Nothing Then
                            Me.cmbBillExciseCOGSAccount.SelectedValue = entityQuery.Single().QBBillExciseCOGSAccountID
                        End If
                        If entityQuery.Single().QbBillFeesAccountID IsNot Nothing Then
                            Me.cmbBillFeesAccount.SelectedValue = entityQuery.Single().QbBillFeesAccountID
                        End If
                        If entityQuery.Single().BillDate IsNot Nothing Then
                            ' The bill date is matched by item in the same way, overriding the
                            ' first-entry default set above.
                            Me.cmbBillDate.SelectedItem = entityQuery.Single().BillDate
                        End If

                    End If
                    ' The flag is lowered again after the restore, which leaves it False however
                    ' the steps above ended.
                    Me.initializing = False
                    ' The captions switch the form to editing an existing entity.
                    Me.btnEntityAddUpdate.Text = "Update"
                    Me.btnEntityClear.Text = "Reset"

                    ' Both snapshots are taken after all saved values have been pushed into the
                    ' controls, so whatever SetEntityFromEntry reads from the form already holds
                    ' the restored selections.
                    Me.currentEntity = Me.SetEntityFromEntry()
                    Me.initialEntity = Me.SetEntityFromEntry()

                    'Get Payment Item Xerf list
                    Dim _PaymentItemXrefList As New List(Of AppClassHelper.PaymentXref)
                    ' Each mapping is copied field by field into a new PaymentXref, so the records
                    ' in entityQuery are not modified through the snapshots. A missing mapping
                    ' list becomes an empty list, not Nothing.
                    If Not entityQuery.Single().PaymentItemXref Is Nothing Then
                        For Each mapRecord In entityQuery.Single().PaymentItemXref
                            Dim _Entity As New AppClassHelper.PaymentXref

                            _Entity.BlazeValue = mapRecord.BlazeValue
                            _Entity.QBPaymentMethodListID = mapRecord.QBPaymentMethodListID
                            _Entity.CutoffTime = mapRecord.CutoffTime
                            _Entity.QBDepositAccountListID = mapRecord.QBDepositAccountListID
                            _Entity.QBRefundItemListID = mapRecord.QBRefundItemListID
                            _Entity.QBPaymentOffsetListID = mapRecord.QBPaymentOffsetListID

                            _PaymentItemXrefList.Add(_Entity)
                        Next
                    End If
                    ' The same list instance is given to both entities, so an add or remove
                    ' through either one's PaymentItemXref is visible in the other.
                    Me.currentEntity.PaymentItemXref = _PaymentItemXrefList
                    Me.initialEntity.PaymentItemXref = _PaymentItemXrefList

                    'Get Product Xerf list
                    Dim _ProductXrefList As New List(Of AppClassHelper.ProductXref)
                    ' Product mappings are copied the same way, with their item, inventory asset
                    ' and COGS IDs.
                    If Not entityQuery.Single().ProductXref Is Nothing Then
                        For Each mapRecord In entityQuery.Single().ProductXref
                            Dim _Entity As New AppClassHelper.ProductXref

                            _Entity.BlazeValue = mapRecord.BlazeValue
                            _Entity.QBItemListID = mapRecord.QBItemListID
                            _Entity.QBInventoryAssetListID = mapRecord.QBInventoryAssetListID
                            _Entity.QBCostOfGoodsSoldListID = mapRecord.QBCostOfGoodsSoldListID

                            _ProductXrefList.Add(_Entity)
                        Next
                    End If
                    ' Both entities share this one list instance as well.
                    Me.currentEntity.ProductXref = _ProductXrefList
                    Me.initialEntity.ProductXref = _ProductXrefList


                    'Get Asset Inventory Item Xerf list
                    Dim _AssetInvItemXrefList As New List(Of AppClassHelper.InvAssetProductXref)
                    ' Inventory asset mappings carry only the value and the asset account ID.
                    If Not entityQuery.Single().InvAssetProductXref Is Nothing Then
                        For Each mapRecord In entityQuery.Single().InvAssetProductXref

                            Dim _Entity As New AppClassHelper.InvAssetProductXref

                            _Entity.BlazeValue = mapRecord.BlazeValue
                            _Entity.QbInventoryAssetListID = mapRecord.QbInventoryAssetListID

                            _AssetInvItemXrefList.Add(_Entity)
                        Next
                    End If
                    Me.currentEntity.InvAssetProductXref = _AssetInvItemXrefList
                    Me.initialEntity.InvAssetProductXref = _AssetInvItemXrefList

                    'Get Tax Item Xerf list
                    Dim _TaxItemXrefList As New List(Of AppClassHelper.BlazeXref)
                    ' Tax mappings also copy the Include flag along with the value and list ID.
                    If Not entityQuery.Single().TaxItemXref Is Nothing Then
                        For Each mapRecord In entityQuery.Single().TaxItemXref

                            Dim _Entity As New AppClassHelper.BlazeXref

                            _Entity.Include = mapRecord.Include
                            _Entity.BlazeValue = mapRecord.BlazeValue
                            _Entity.QBListID = mapRecord.QBListID

                            _TaxItemXrefList.Add(_Entity)
                        Next
                    End If
                    ' The tax list is shared by both entities in the same way as the others.
                    Me.currentEntity.TaxItemXref = _TaxItemXrefList
                    Me.initialEntity.TaxItemXref = _TaxItemXrefList


                End If

                ' The three mapping links depend on currentEntity's realm ID. When no entity was
                ' passed, currentEntity is whatever it held before this call. LinkVisited is
                ' cleared in both branches so the links start unvisited.
                If Not String.IsNullOrEmpty(Me.currentEntity.QBORealmID) Then
                    Me.lnkMapProducts.Enabled = True
                    Me.lnkMapProducts.LinkVisited = False
                    Me.lnkMapPayments.Enabled = True
                    Me.lnkMapPayments.LinkVisited = False
                    Me.lnkMapTaxes.Enabled = True
                    Me.lnkMapTaxes.LinkVisited = False
                Else
                    Me.lnkMapProducts.Enabled = False
                    Me.lnkMapProducts.LinkVisited = False
                    Me.lnkMapPayments.Enabled = False
                    Me.lnkMapPayments.LinkVisited = False
                    Me.lnkMapTaxes.Enabled = False
                    Me.lnkMapTaxes.LinkVisited = False
                End If

                ' This is the normal-path end: the buttons locked at the start are re-enabled and
                ' the status shows the company name in green.
                If Not String.IsNullOrEmpty(Me.cmbEntityQBFile.SelectedValue) Then
                    Me.btnEntityDelete.Enabled = True
                    Me.btnEntityAddUpdate.Enabled = True
                    Me.btnEntityClear.Enabled = True

                    lblQBFileStatus.ForeColor = Color.Green
                    lblQBFileStatus.Text = Me.cmbEntityQBFile.SelectedItem.QBCompanyName
                    lblQBFileStatus.Refresh()

                End If

            End If

        Catch ex As Exception
            ' Unlike the preferences catch, this one shows the inner exception's message instead
            ' of the outer one when an inner exception exists, rather than both.
            Dim errorMessage As String = "Error updating QuickBooks Selection lists." + ControlChars.Lf + ControlChars.Lf
            If ex.InnerException Is Nothing Then
                errorMessage += ex.Message
            Else
                errorMessage += ex.InnerException.Message
            End If

            MessageBox.Show(errorMessage)
            ' The entity is reset after any error that reaches here, including a failed
            ' non-inventory query and a Single() call on a sequence that does not hold exactly one
            ' entity.
            Me.ResetEntity()

        End Try

    End Sub

End Class
