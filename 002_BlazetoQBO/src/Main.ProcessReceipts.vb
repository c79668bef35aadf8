Imports System.IO
Imports System.Drawing.Printing
Imports System.Management

Imports System.Runtime.InteropServices
Imports System.Xml.XPath
Imports System.Xml
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.ComponentModel

Imports AppClassHelper.AppSettings
Imports AppClassHelper.AppXrefSettings
Imports AppClassHelper.ProductSettings
Imports AppClassHelper.EntityTaxItems

Imports AppMethodHelper
Imports QBOnlineHelper.OauthHelper
Imports QBOnlineHelper.QboHelperClass
Imports Intuit.Ipp.Data
Imports BlazeAPIHelper


Partial Public Class Main
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Posts one invoice per day for one shop. It goes from the day after its last processed date
    ''' through yesterday, the cutoff date, or a single picked date. Each invoice is followed by its
    ''' payments, credit memos and a COGS journal entry.
    ''' </summary>
    Private Sub ProcessReceipts(entity As AppClassHelper.BlazeEntity)

        ' The summary and error text are reset on every call, so callers only see results from
        ' this run.
        summaryList = New CommonClass.SummaryList()
        ' dbErrMessage is what the button handlers read after this method returns. They show their
        ' completion box only while it is still empty. Clearing it at the start means a message
        ' left by an earlier run cannot hide the completion box for this run. Within this method
        ' it is assigned only by the two validation stops near the top: a bad shop key in GUI mode
        ' and a cutoff date that is too early.
        dbErrMessage = ""

        ' An invalid shop key stops the run before any day is read. Only the GUI path sets
        ' dbErrMessage.
        If entity.ShopKeyValid = False Then
            ' hideGUI chooses between unattended and interactive reporting throughout this method.
            ' When it is True, problems go to the log file, and failures only mark the day as
            ' failed. When it is False, a message box is shown, and for several failures the user
            ' can choose to abort the run. On this hidden path only a log entry is written, so
            ' dbErrMessage stays empty when the method returns.
            If hideGUI Then
                ' The True passed as the last argument matches the other error entries in this
                ' method. Progress and informational entries pass False. The same log file
                ' receives both kinds throughout the run.
                LogEntry(AppMethodHelper.logFile, "Blaze API Is Not setup correctly", True)
            Else
                MessageBox.Show("Blaze API Is Not setup correctly")
                dbErrMessage = "Blaze API Is Not setup correctly"
            End If
            ' Exit Sub returns before the main Try block. The status labels, progress bars and
            ' connection text are therefore left exactly as the caller had them. The button
            ' handler then continues with its own close and reset steps, because this stop throws
            ' no exception.
            Exit Sub
        End If


        ' A cutoff on or before the last processed date would give an empty or backward range, so
        ' the run stops.
        If cbCutoffDate.Checked = True And dtpCutoffDate.Value.Date <= entity.ReceiptLastProcessed Then
            ' Only the picker's date part is compared with ReceiptLastProcessed. For example, with
            ' a last processed date of the 10th, a cutoff of the 10th fails this test and stops
            ' the run. A cutoff of the 11th passes, and if yesterday is later than the 11th, the
            ' 11th becomes the only day posted.
            MessageBox.Show("Cutoff Date Is before the last processed Date")
            ' Setting dbErrMessage here stops the button handler from also showing its "processing
            ' is completed" box after this early return. The user sees only the cutoff warning.
            dbErrMessage = "Cutoff Date Is before the last processed Date"
            Exit Sub
        End If

        Dim blazeProductCategories As BlazeAPIHelper.BlazeAPI.APIProductCategories.ProductCategory
        ' The category list is fetched once per call and reused for every transaction of every day
        ' in the run. A category added in Blaze while the run is in progress is therefore not seen
        ' until the next call. This list is the only way a sold product's categoryId is turned
        ' into a category name further down.
        blazeProductCategories = BlazeAPIHelper.BlazeAPI.APIProductCategories.GetProductCategories("YOUR_BLAZE_PARTNER_KEY", entity.ShopKey)

        ' List to hold all product categories
        Dim blazeCategoryList As List(Of BlazeAPIHelper.BlazeAPI.BlazeCategory) = New List(Of BlazeAPIHelper.BlazeAPI.BlazeCategory)
        ' blazeCategory is a scratch variable. A new object is created for each returned value, so
        ' every entry in blazeCategoryList is a separate instance. No entry is overwritten by the
        ' next assignment.
        Dim blazeCategory As BlazeAPIHelper.BlazeAPI.BlazeCategory

        'Populate list with categories .
        If blazeProductCategories IsNot Nothing AndAlso blazeProductCategories.values.Count > 0 Then
            ' AndAlso keeps values from being read when the whole result is Nothing. A null result
            ' and an empty value list are treated alike, so both lead to the stop in the Else
            ' branch.
            For Each value As BlazeAPIHelper.BlazeAPI.APIProductCategories.Value In blazeProductCategories.values
                blazeCategory = New BlazeAPIHelper.BlazeAPI.BlazeCategory
                ' Only the id and the display name are kept. Later, products are matched to
                ' categories by comparing sales.categoryId with CategoryId. ProductCategory then
                ' becomes the base of the receipt-line key, the COGS key and the cross-reference
                ' lookups.
                blazeCategory.CategoryId = value.id
                blazeCategory.ProductCategory = value.name
                blazeCategoryList.Add(blazeCategory)
            Next
        Else
            ' Without categories no item can be named, so the run stops before any day is touched.
            If hideGUI Then
                ' Neither branch of this stop sets dbErrMessage. In GUI mode the button handler
                ' therefore still shows its completion box after this warning, unlike the shop-key
                ' stop above.
                LogEntry(AppMethodHelper.logFile, "Blaze Product Categories Not setup", True)
            Else
                MessageBox.Show("Blaze Product Categories Not setup")
            End If
            Exit Sub
        End If

        ' These per-day working collections are declared once and replaced at the top of every
        ' day. blazeReceiptsList gets one row per category key, and in grouping modes 5 to 7 one
        ' row per category and class. blazeCOGSList gets one row per category key.
        ' blazePaymentsList gets one row per payment type and deposit break. blazeTaxList gets one
        ' row per tax type name.
        Dim blazeReceiptsList As List(Of BlazeAPIHelper.BlazeAPI.ReceiptData) = New List(Of BlazeAPIHelper.BlazeAPI.ReceiptData)
        ' newReceiptItem keeps pointing at the most recently created receipt row, even while later
        ' items only update an existing row. The item log row below reads its TotalDiscount,
        ' CalcCartDiscount, LineDiscount and LineCartDiscount fields.
        Dim newReceiptItem As BlazeAPIHelper.BlazeAPI.ReceiptData = Nothing
        Dim blazeCOGSList As List(Of BlazeAPIHelper.BlazeAPI.ReceiptCOGSData) = New List(Of BlazeAPIHelper.BlazeAPI.ReceiptCOGSData)
        Dim blazePaymentsList As List(Of BlazeAPIHelper.BlazeAPI.ReceiptPaymentData) = New List(Of BlazeAPIHelper.BlazeAPI.ReceiptPaymentData)
        Dim blazeTaxList As List(Of BlazeAPIHelper.BlazeAPI.ReceiptTaxData) = New List(Of BlazeAPIHelper.BlazeAPI.ReceiptTaxData)
        ' newTax likewise keeps the last tax row created during the day. The tax log row written
        ' after each transaction reads its TaxType.
        Dim newTax As BlazeAPIHelper.BlazeAPI.ReceiptTaxData = Nothing
        ' invoice is built from scratch each day that has sales. It is then replaced by the object
        ' returned from the add call. That returned object supplies the Id used by the payments,
        ' the TxnDate passed to them, and the DocNumber written into the journal description.
        Dim invoice As Intuit.Ipp.Data.Invoice = Nothing
        ' invoiceCreated is set True only here, once per call. A failed day keeps it False for the
        ' rest of the run.
        Dim salesReceiptAdded As Boolean = True
        Dim invoiceCreated As Boolean = True
        ' cogsJournalEntryCreated is set back to False at the start of each day's invoice build
        ' and on days without sales. It turns True only after a journal entry add returns. It is
        ' one of the three conditions for saving the last processed date, so a day whose COGS nets
        ' to zero never advances the saved date.
        Dim cogsJournalEntryCreated As Boolean = False
        ' Every day total below is zeroed again at the top of the day loop. A day never inherits
        ' amounts from the previous day, even when that day failed partway through.
        Dim receiptTotal As Decimal = New Decimal()
        ' cashPayment is the day's net of all payment entries after the change and cash-back
        ' offsets. It is subtracted from cogsTotal and receiptTotal before the balancing line is
        ' worked out, and it is the figure compared with receiptTotal in the negative-invoice
        ' check.
        Dim cashPayment As Decimal = New Decimal()
        ' cogsTotal tracks posted invoice line amounts, not cost of goods. The COGS journal is
        ' built from blazeCOGSList, so changing this variable has no effect on the journal
        ' amounts.
        Dim cogsTotal As Decimal = New Decimal()
        ' discountTotal is filled only in grouping mode 1. The Adult, Medical and Med 3rd totals
        ' hold the split buckets for modes 2 to 7. Each is a positive sum of sale discounts minus
        ' refund discounts, and each is posted negated on the same discount item with a different
        ' label.
        Dim discountTotal As Decimal = New Decimal()
        Dim discountAdultTotal As Decimal = New Decimal()
        Dim discountMedicalTotal As Decimal = New Decimal()
        Dim discountMed3rdTotal As Decimal = New Decimal()
        ' deliveryFeeTotal and deliveryDiscountTotal are summed per transaction from the cart, and
        ' each posts on its own line. The discount total is kept positive during the day and
        ' negated only when its line is built.
        Dim deliveryFeeTotal As Decimal = New Decimal()
        Dim deliveryDiscountTotal As Decimal = New Decimal()
        ' adjustmentTotal sums cart.adjustmentAmount, with its sign flipped for refunds when
        ' returns are not shown separately. It is posted on the adjustment item with the sign it
        ' ends up with.
        Dim adjustmentTotal As Decimal = New Decimal()
        Dim roundTotal As Decimal = New Decimal()
        Dim paymentChangeDue As Decimal = New Decimal()
        ' cashPaymentTotal collects change due for deposit breaks "0" and "1", and
        ' cashPaymentTotal2 collects it for break "2". Together with the cash-back sum of the same
        ' break, each is subtracted from the Cash payment of that break. They are Double while
        ' most totals are Decimal, so at posting time they pass through two-decimal strings before
        ' being combined with Decimal amounts.
        Dim cashPaymentTotal As Double = 0.0
        Dim cashPaymentTotal2 As Double = 0.0
        ' cardFeeTotal is the card fee plus the transaction fee of each payment. It posts as a
        ' positive amount on the card fee item, so it raises the invoice total.
        Dim cardFeeTotal As Decimal = New Decimal()
        ' tipTotal includes the tips of every payment. Tips are also folded into the received
        ' amount of every payment type except BlazePay, so the invoice carries a tips line to
        ' match the tips inside those payments.
        Dim tipTotal As Decimal = New Decimal()
        ' Total_Tax_CalcDiscount is the embedded tax of the current transaction only. It is reset
        ' before each transaction's items are read, and it is cleared again after the first refund
        ' payment uses it, so a multi-payment refund subtracts it only once.
        Dim Total_Tax_CalcDiscount As Decimal = New Decimal()
        Dim totalCityTax As Decimal = New Decimal()
        Dim totalStateTax As Decimal = New Decimal()
        Dim totalFedTax As Decimal = New Decimal()
        Dim totalCountyTax As Decimal = New Decimal()
        Dim Total_AL_Excise As Decimal = New Decimal()
        Dim totalNALPreExciseTax As Decimal = New Decimal()
        ' Total_Tax has no initial value because each item assigns it on both branches of the
        ' SeparateTax test before anything reads it.
        Dim Total_Tax As Decimal
        ' returnTotal collects refund amounts less embedded tax, and it is posted only when
        ' ShowReturn is on. Payment-based refunds add the received amount. Cart-only refunds add
        ' the cart subtotal.
        Dim returnTotal As Decimal = New Decimal()
        Dim cashTendered As Decimal = New Decimal()

        ' origProductCategory is the Blaze category name before any suffix. It drives the
        ' inventory asset lookups. createItem, which carries the suffix in modes 2 to 4, drives
        ' the item lookups, the COGS grouping and the journal's item mapping.
        Dim origProductCategory As String
        Dim createItem As String
        ' arqbClassId holds the class suffix text of the current item in modes 5 to 7 and is empty
        ' otherwise. After the transaction loop it still holds the last item's value. While the
        ' invoice lines are written, that leftover value decides whether class lookups run for
        ' each customer-type group.
        Dim arqbClassId As String = ""

        ' IncludeItem is set back to True at the start of each day. A payment type missing from
        ' PaymentItemXref, or a tax type that is unmapped, excluded or zero, sets it False. The
        ' invoice is added only while it is still True.
        Dim IncludeItem As Boolean = True
        ' abortProcess is never set back to False within a call. Once the user answers Yes to an
        ' abort prompt, the rest of the transaction page, the paging loop, the invoice build and
        ' every later day are skipped.
        Dim abortProcess As Boolean = False
        ' qbInventoryCOA receives the inventory asset account id from InvAssetProductXref for the
        ' receipt row being written. That id is then checked for a single active account.
        Dim qbInventoryCOA As String
        ' customerType is overwritten for each item while transactions are read. While lines are
        ' written, it is reused to hold the current group's type, and a change in it triggers a
        ' subtotal.
        Dim customerType As String
        Dim qbItemName As String
        ' QboAccountList gathers the active cost of goods and other current asset accounts of the
        ' connected realm. It is filled once per call, before the day loop starts.
        Dim QboAccountList As List(Of Intuit.Ipp.Data.Account) = New List(Of Intuit.Ipp.Data.Account)
        ' qbClassTxnLevel stays empty unless per-line class tracking applies and the entity has a
        ' class id. It is the class given to every line outside a customer-type class group,
        ' including the Total Sales Adjustment line.
        Dim qbClassTxnLevel As String = ""
        ' itemIndex is increased once before each line is created, subtotal lines included.
        ' CreateTxnSalesItemLine and CreateTxnSubtotalLine receive it as the line number.
        Dim itemIndex As Integer
        ' classListingName holds the result of a class query, either by id or by full name. Only a
        ' result with exactly one row is used.
        Dim classListingName As List(Of Intuit.Ipp.Data.Class) = New List(Of Intuit.Ipp.Data.Class)
        Dim lastCustomCode As String
        ' colInvoice holds the invoices already in QuickBooks for this customer and date. It
        ' drives both the duplicate check and the message that lists the existing document
        ' numbers.
        Dim colInvoice As List(Of Intuit.Ipp.Data.Invoice)
        ' Try catch to trap all exceptions
        Try
            ' When the entity has no realm id, control goes straight to clearing lblStatus. No
            ' label, log entry or summary line records the skip.
            If String.IsNullOrEmpty(entity.QBORealmID) = False Then
                '   check for successful connection to QuickBooks
                If String.IsNullOrEmpty(QBORealmID) Then
                    ' No realm id means no connection, and nothing is posted. An entity without
                    ' its own realm id is skipped silently.
                    lblQBFileStatus.ForeColor = Color.Red
                    ' QBORealmID here is the form-level value, not the entity's own. The entity
                    ' passed the test above, but there is no live connection, so only the red
                    ' label and an informational log entry report it.
                    lblQBFileStatus.Text = "Not connected To QuickBooks"
                    lblQBFileStatus.Refresh()
                    LogEntry(logFile, "Not connected To QuickBooks", False)
                Else

                    ' The activity report is sent only while checkedIn is False and the entity has
                    ' a name. The identifier is the entity name, a space, a dash, a space and the
                    ' shop key. For example, a name of Main gives "Main - " followed by the key.
                    If checkedIn = False AndAlso entity.EntityName IsNot Nothing Then
                        Dim ProductIdentifier As String
                        ProductIdentifier = entity.EntityName + " - " + entity.ShopKey
                        APIHelper.CheckinModule.GeneralProductActivity(ProductIdentifier, CInt(PRODID), isTestWebAPI,
                                                                       My.Settings.ZALROVIOUserName, "https://checkin.example")
                    End If

                    ' When exactly one settings entry has this shop key, it replaces the passed
                    ' entity. Otherwise the passed object is used as is.
                    Dim getEntity = (From e As AppClassHelper.BlazeEntity In appSettings.BlazeEntitySettings
                    Where e.ShopKey = entity.ShopKey)

                    ' Count and Single each run the query over the settings list again. When
                    ' exactly one entry matches, the dates below come from the settings entry
                    ' whose ReceiptLastProcessed is written back when a day succeeds.
                    If getEntity.Count = 1 Then
                        'set the passed entity to the list entity unless the 
                        'entity name param was blank - meaning all entities
                        entity = getEntity.Single
                    End If

                    ' Days run from the day after the last processed date through yesterday, both
                    ' ends included. For example, if day D was last processed and today is D+5,
                    ' days D+1 to D+4 are posted. The comparison uses .Date, so the time of day in
                    ' Date.Now has no effect.
                    Dim receiptProcessDate As Date = entity.ReceiptLastProcessed.AddDays(1)
                    ' lastProcessDay keeps the current time of day, but the loop condition
                    ' compares only its Date. A run at any hour therefore includes yesterday and
                    ' stops before today.
                    Dim lastProcessDay As Date = Date.Now.AddDays(-1)
                    'If a cut-off date is set and the cut-off date is prior to Yesterday set the last processed day to the cut-off date
                    If cbCutoffDate.Checked = True And dtpCutoffDate.Value.Date < lastProcessDay Then
                        ' A cutoff can only move the end earlier than yesterday. A cutoff on or
                        ' after yesterday changes nothing. A cutoff on or before the last
                        ' processed date was already rejected above.
                        lastProcessDay = dtpCutoffDate.Value.Date
                    End If

                    ' A picked date replaces both bounds, so exactly one day runs. With this box
                    ' checked the saved last-processed date is never updated, so one day can be
                    ' re-run without moving the schedule.
                    If dtReceipts.Checked = True Then
                        ' Both bounds come from the picker's date part, so the loop body runs once
                        ' for that day. This holds even when the picked day is earlier than the
                        ' saved date, or is today.
                        receiptProcessDate = dtReceipts.Value.Date
                        lastProcessDay = receiptProcessDate
                    End If

                    ' QB Data File Preferences check
                    companyPreferences = _qBOnlineHelper.GetQBOCompanyPreferences(_authTicketInfo)

                    ' Without preferences, class and department tracking stay off for this run.
                    If companyPreferences Is Nothing Then
                        ' The warning is logged as informational and recorded in the summary under
                        ' the first day's date. Processing continues with class and department
                        ' tracking off.
                        msg = "QB Company Preferences not found. Class Tracking and Discounts will not be enabled."
                        summaryList.Add(entity.EntityName, entity.ShopKey,
                                            "Invoice/Payments", receiptProcessDate, msg)
                        LogEntry(logFile, msg, False)
                    End If

                    ' These tracking fields are shared outside the method, so they are cleared
                    ' first to keep one entity's settings from carrying into the next.
                    classTrackingEnabled = False
                    classTrackingPerTxn = False
                    classTrackingPerLine = False
                    classID = ""
                    departmentTrackingEnabled = False
                    departmentLabel = ""
                    departmentID = ""

                    ' AccountingInfoPrefs can be absent even when preferences loaded. In that case
                    ' the tracking fields keep the cleared values set just above.
                    If Not companyPreferences Is Nothing Then
                        If Not companyPreferences.AccountingInfoPrefs Is Nothing Then
                            Try
                                ' The entity must carry a class id for either tracking mode to
                                ' turn on. Without one, class tracking stays off even if the
                                ' company uses classes, and existing invoices are then matched on
                                ' customer and date alone.
                                If Not String.IsNullOrEmpty(entity.QBClassID) Then
                                    ' Per-transaction class tracking wins when both modes are
                                    ' reported. A class is used only when the entity has one
                                    ' configured.
                                    If companyPreferences.AccountingInfoPrefs.ClassTrackingPerTxnSpecified = True And companyPreferences.AccountingInfoPrefs.ClassTrackingPerTxn = True Then
                                        ' classID is read again when the COGS journal lines are
                                        ' built, so the journal carries the same class as the
                                        ' invoice in both tracking modes.
                                        classTrackingEnabled = True
                                        classTrackingPerTxn = True
                                        classID = entity.QBClassID
                                    ElseIf companyPreferences.AccountingInfoPrefs.ClassTrackingPerTxnLineSpecified = True And companyPreferences.AccountingInfoPrefs.ClassTrackingPerTxnLine = True Then
                                        classTrackingEnabled = True
                                        classTrackingPerLine = True
                                        classID = entity.QBClassID
                                    End If
                                End If

                                If Not String.IsNullOrEmpty(entity.QBDepartmentID) Then
                                    ' DepartmentTerminology is the company's own label for
                                    ' departments. The department id itself always comes from the
                                    ' entity settings. It is used on the invoice header and on
                                    ' every journal line.
                                    If companyPreferences.AccountingInfoPrefs.TrackDepartmentsSpecified = True And companyPreferences.AccountingInfoPrefs.TrackDepartments = True Then
                                        departmentTrackingEnabled = True
                                        departmentLabel = companyPreferences.AccountingInfoPrefs.DepartmentTerminology
                                        departmentID = entity.QBDepartmentID
                                    End If
                                End If

                            Catch ex As Exception
                                System.Windows.Forms.MessageBox.Show("There was an error accessing QuickBooks Online Company Preferences" & vbLf & vbLf & ex.Message, "Company Preferences", MessageBoxButtons.OK)
                                ' On a preferences error, class and department tracking are turned
                                ' off and processing continues.
                                classTrackingEnabled = False
                                departmentTrackingEnabled = False
                            End Try
                        End If
                    End If

                    'Get List of Cost Of Goods Sold Accounts for posting of Inventory Adjustments
                    If String.IsNullOrEmpty(_authTicketInfo.realmId) = False Then
                        ' The account queries run only when the auth ticket carries a realm id.
                        ' Otherwise both lists stay empty, and the combined list has no entries.
                        Dim queryAccount As String
                        ' Both active cost of goods and other current asset accounts are collected
                        ' into one list.
                        queryAccount = "SELECT * FROM Account WHERE AccountType = 'Cost of Goods Sold' AND Active = true"

                        ' The same GetList helper serves every QuickBooks read in this method.
                        ' Account, Class and Item queries pass their entity name, while the
                        ' invoice query below passes an empty string.
                        QboAccountList = _qBOnlineHelper.GetList(Of Intuit.Ipp.Data.Account)(queryAccount, _authTicketInfo, "Account")
                    End If

                    Dim inventoryAsset As List(Of Intuit.Ipp.Data.Account) = New List(Of Intuit.Ipp.Data.Account)

                    If String.IsNullOrEmpty(_authTicketInfo.realmId) = False Then
                        Dim queryAccount As String
                        queryAccount = "SELECT * FROM Account WHERE AccountType = 'Other Current Asset' AND Active = true"

                        inventoryAsset = _qBOnlineHelper.GetList(Of Intuit.Ipp.Data.Account)(queryAccount, _authTicketInfo, "Account")
                    End If

                    'Add Inventory Asset accounts to Adjustment Accounts list

                    For Each cogAccount As Intuit.Ipp.Data.Account In inventoryAsset
                        ' The asset accounts are appended after the cost accounts, so the combined
                        ' list keeps cost accounts first, then asset accounts.
                        QboAccountList.Add(cogAccount)
                    Next

                    ' GroupAdultMedicalByNum is worked out once and stays fixed for the whole
                    ' call. Every per-transaction Select Case below branches on it, so a change to
                    ' the grouping settings takes effect only on the next call.
                    Dim GroupAdultMedicalByNum As Integer = 0

                    ' Grouping mode numbers used below. Mode 1 means no adult/medical breakout.
                    ' Modes 2 to 4 (grouping by GL Account) add a suffix to the category name,
                    ' which selects a different item. Modes 5 to 7 keep the category name and put
                    ' the suffix into a class name instead. Within each trio, the third-party
                    ' setting decides the split. "With Adult" puts everything that is not
                    ' MedicinalState with adult use. "With MMIC" puts everything that is not
                    ' AdultUse with medical. Any other value splits three ways.
                    If entity.BreakoutAdultMedical = True Then
                        ' The setting text must match "GL Account" exactly, including case. Any
                        ' other GroupAdultMedicalBy value, an empty one included, falls to modes 5
                        ' to 7.
                        If entity.GroupAdultMedicalBy = "GL Account" Then
                            If entity.GroupMedicalThirdPartyBy = "With Adult" Then
                                GroupAdultMedicalByNum = 2
                            ElseIf entity.GroupMedicalThirdPartyBy = "With MMIC" Then
                                GroupAdultMedicalByNum = 3
                            Else
                                ' Mode 4 and mode 7 are the three-way splits. In them, consumer
                                ' types other than MedicinalState and AdultUse become the Med 3Rd
                                ' Party group.
                                GroupAdultMedicalByNum = 4
                            End If
                        Else
                            If entity.GroupMedicalThirdPartyBy = "With Adult" Then
                                GroupAdultMedicalByNum = 5
                            ElseIf entity.GroupMedicalThirdPartyBy = "With MMIC" Then
                                GroupAdultMedicalByNum = 6
                            Else
                                GroupAdultMedicalByNum = 7
                            End If
                        End If
                    Else
                        ' Mode 1 leaves every customer type empty. No subtotal lines are written,
                        ' and all categories form one group under the Total Sales subtotal.
                        GroupAdultMedicalByNum = 1
                    End If

                    ' lastCustomCode is only ever set to an empty string in this method. Class
                    ' names built in grouping modes 5 to 7 are therefore a space followed by the
                    ' suffix. For example, suffix "REC" gives " REC".
                    lastCustomCode = ""

                    ' One pass of this loop handles one day. All day totals are reset at the top.
                    While receiptProcessDate.Date <= lastProcessDay.Date

                        ' IncludeItem starts each day as True, so a missing mapping on one day
                        ' does not block the next day's invoice. invoiceCreated, by contrast, is
                        ' not reset here.
                        IncludeItem = True
                        receiptTotal = New Decimal()
                        cashPayment = New Decimal()
                        cogsTotal = New Decimal()
                        discountTotal = New Decimal()
                        discountAdultTotal = New Decimal()
                        discountMedicalTotal = New Decimal()
                        discountMed3rdTotal = New Decimal()
                        cardFeeTotal = New Decimal()
                        deliveryFeeTotal = New Decimal()
                        deliveryDiscountTotal = New Decimal()
                        adjustmentTotal = New Decimal()
                        roundTotal = New Decimal()
                        tipTotal = New Decimal()
                        paymentChangeDue = New Decimal()
                        cashPaymentTotal = 0.0
                        cashPaymentTotal2 = 0.0
                        Total_Tax_CalcDiscount = New Decimal()
                        totalCityTax = New Decimal()
                        totalStateTax = New Decimal()
                        totalFedTax = New Decimal()
                        totalCountyTax = New Decimal()
                        Total_AL_Excise = New Decimal()
                        totalNALPreExciseTax = New Decimal()
                        returnTotal = New Decimal()
                        cashTendered = New Decimal()

                        ' The same text is logged, shown in lblStatus and recorded in the summary
                        ' as the day's first entry. All three use the short date format of the
                        ' current culture.
                        msg = "Processing " & entity.EntityName & " Invoice for " & receiptProcessDate.ToShortDateString()
                        LogEntry(logFile, msg, False)

                        lblStatus.Text = "Processing " & entity.EntityName & " Invoice for " & receiptProcessDate.ToShortDateString()
                        summaryList.Add(entity.EntityName, entity.ShopKey,
                                           "Invoice/Payments", receiptProcessDate, msg)
                        lblStatus.Refresh()

                        ' The batch and transaction labels become visible per day. They are hidden
                        ' again only after the whole day loop ends.
                        lblTransBatch.Visible = True
                        lblTransBatch.Refresh()

                        lblTransID.Visible = True
                        lblTransID.Refresh()
                        lbltrxBatch.Visible = True
                        lbltrxID.Visible = True
                        ' customerType is cleared per day, so values from the previous day's last
                        ' item do not reach this day's line grouping.
                        customerType = ""
                        ' All collections are replaced per day, so lines from one day never reach
                        ' the next day's invoice.
                        blazeReceiptsList = New List(Of BlazeAPIHelper.BlazeAPI.ReceiptData)
                        blazeCOGSList = New List(Of BlazeAPIHelper.BlazeAPI.ReceiptCOGSData)
                        blazePaymentsList = New List(Of BlazeAPIHelper.BlazeAPI.ReceiptPaymentData)
                        blazeTaxList = New List(Of BlazeAPIHelper.BlazeAPI.ReceiptTaxData)
                        ' colInvoice starts each day as an empty list. The message that lists
                        ' existing invoices reads it only after the lookup has found at least one
                        ' invoice.
                        colInvoice = New List(Of Intuit.Ipp.Data.Invoice)

                        'Gets all transactions for the date provided
                        Dim productCategoryName As String = ""
                        ' qbClassInvoiceSearch is the class full name built while the lines of a
                        ' customer-type group are written in modes 5 to 7. It is cleared again
                        ' before every fixed line such as discounts and fees.
                        Dim qbClassInvoiceSearch As String = ""

                        Dim customerRef As New Intuit.Ipp.Data.ReferenceType()
                        ' customerRef, despite its name, carries a class id for invoice lines. It
                        ' starts as the entity class and is replaced per customer-type group and
                        ' per fixed line.
                        customerRef.Value = entity.QBClassID
                        Try

                            ' foundClassInvoice stays False unless the lookup finds an invoice
                            ' that counts as a duplicate under the class rules. A lookup that
                            ' returns nothing lets the day be built.
                            Dim foundClassInvoice As Boolean = False
                            ' localItemClassID is compared with either the header class or the
                            ' sales-line classes of existing invoices, depending on the tracking
                            ' mode.
                            Dim localItemClassID As String = entity.QBClassID


                            Try

                                ' Without a realm id no lookup runs, foundClassInvoice stays
                                ' False, and the day goes on to the Blaze fetch.
                                If String.IsNullOrEmpty(_authTicketInfo.realmId) = False Then
                                    Dim queryClass As String

                                    ' Apostrophes in the customer id are escaped with a backslash,
                                    ' the escape the QuickBooks Online query language uses inside
                                    ' quoted values. TxnDate must be in yyyy-MM-dd form for the
                                    ' comparison.
                                    queryClass = "SELECT * FROM Invoice WHERE CustomerRef = '" & Replace(entity.QBReceiptCustomerItemID, "'", "\'") & "' AND TxnDate = '" & receiptProcessDate.ToString("yyyy-MM-dd") & "'"

                                    ' The result is stored before any checks, so the duplicate
                                    ' message further down can list the same invoices this lookup
                                    ' found.
                                    colInvoice = _qBOnlineHelper.GetList(Of Intuit.Ipp.Data.Invoice)(queryClass, _authTicketInfo, "")

                                    If colInvoice IsNot Nothing AndAlso colInvoice.Count > 0 Then
                                        'invoice already exists
                                        If classTrackingEnabled = True Then
                                            For Each existingInvoice As Intuit.Ipp.Data.Invoice In colInvoice

                                                If classTrackingPerTxn Then
                                                    ' With per-transaction tracking, only the header
                                                    ' ClassRef is compared. An invoice with no header
                                                    ' class never counts as a match.
                                                    If existingInvoice.ClassRef IsNot Nothing AndAlso existingInvoice.ClassRef.Value = localItemClassID Then

                                                        foundClassInvoice = True

                                                        ' Exit For stops at the first matching invoice. The
                                                        ' loop that lists document numbers scans every
                                                        ' invoice again later.
                                                        Exit For
                                                    End If
                                                Else
                                                    ' Per-line tracking checks only lines of type
                                                    ' SalesItemLineDetail. Subtotal and other line types
                                                    ' are passed over, so an invoice counts as a match
                                                    ' when any one of its sales lines carries the class.
                                                    For Each lineItem As Intuit.Ipp.Data.Line In existingInvoice.Line
                                                        If lineItem.DetailType = Intuit.Ipp.Data.LineDetailTypeEnum.SalesItemLineDetail Then
                                                            If CType(lineItem.AnyIntuitObject, Intuit.Ipp.Data.SalesItemLineDetail).ClassRef IsNot Nothing AndAlso CType(lineItem.AnyIntuitObject, Intuit.Ipp.Data.SalesItemLineDetail).ClassRef.Value = localItemClassID Then
                                                                foundClassInvoice = True
                                                                ' This Exit For leaves only the inner line loop. The
                                                                ' outer loop keeps checking the other invoices,
                                                                ' which cannot change the result once
                                                                ' foundClassInvoice is True.
                                                                Exit For
                                                            End If
                                                        End If
                                                    Next
                                                End If
                                            Next
                                        Else
                                            'Class tracking is not turned on.
                                            foundClassInvoice = True
                                        End If
                                    End If
                                End If
                            Catch exIN As Exception
                                ' A failed lookup cannot tell whether the day is posted, so the day
                                ' fails rather than risk a second invoice.
                                invoiceCreated = False
                                ' Throw passes the exception to the per-day handler, which logs
                                ' it. The date still advances there, so this day is not tried
                                ' again within the same call.
                                Throw
                            End Try

                            ' Only days with no matching invoice are built. With class tracking
                            ' per transaction, "matching" means the header class equals the entity
                            ' class. Per line, it means any sales line carries that class. Without
                            ' class tracking, any invoice for this customer on this date counts.
                            If foundClassInvoice = False Then
                                ' salesReceiptAdded is set to True per day here, so a failure on
                                ' an earlier day does not block this day's item checks.
                                salesReceiptAdded = True

                                Dim bShowReturn As Boolean = False
                                ' ShowReturn and ShowRoundUp are nullable settings. A value of
                                ' Nothing leaves the local flag False.
                                If entity.ShowReturn IsNot Nothing Then bShowReturn = entity.ShowReturn
                                Dim bShowRoundUp As Boolean = False
                                If entity.ShowRoundUp IsNot Nothing Then bShowRoundUp = entity.ShowRoundUp

                                ' continueLoop ends the paging loop. nBatchKey is tested only to
                                ' size the batch progress bar.
                                Dim continueLoop As Boolean = True
                                Dim nBatchKey As Integer = 1
                                ' result by 100 to calculate how many API calls need to be made to ge all transactions
                                Dim transactionResult As BlazeAPI.APITransactions.Transaction
                                ' itemcount is the paging offset, sent as a string. It is also
                                ' shown in lbltrxBatch as the start of the current page.
                                Dim itemcount As Integer = 0

                                While continueLoop
                                    ' Transactions are paged by offset with a page size of 100.
                                    ' itemcount is the offset of the next page.
                                    transactionResult = BlazeAPI.APITransactions.GetTransactions("YOUR_BLAZE_PARTNER_KEY", entity.ShopKey, receiptProcessDate.ToShortDateString, itemcount.ToString, skipLimit.ToString)

                                    ' A page of Nothing skips the body, and the test after the
                                    ' body then ends paging.
                                    If transactionResult IsNot Nothing Then
                                        ' An empty first page leaves every list empty. The branch
                                        ' for days with no sales then runs after paging.
                                        If transactionResult.values.Count > 0 Then
                                            If nBatchKey = 1 Then
                                                ' The batch bar is sized once from the first page's
                                                ' total. For example, a total of 250 gives
                                                ' Ceiling(2.5) = 3 steps, and each later page adds
                                                ' one step.
                                                SetupProgressBar(pbTrxBatch, 0, CInt(Math.Ceiling(transactionResult.total / skipLimit)))
                                            End If
                                            IncrementProgressBar(pbTrxBatch)
                                            ' The transaction bar is reset on every page to that
                                            ' page's row count.
                                            SetupProgressBar(pbTrxID, 1, transactionResult.values.Count)

                                            ' Each transaction on the page is only added into the
                                            ' day-level lists. Nothing is posted to QuickBooks
                                            ' until every page has been read.
                                            For Each trans As BlazeAPI.APITransactions.Value In transactionResult.values
                                                lbltrxID.Text = trans.transNo
                                                lbltrxBatch.Text = itemcount.ToString
                                                lbltrxBatch.Refresh()
                                                lbltrxID.Refresh()
                                                IncrementProgressBar(pbTrxID)

                                                Dim foundCustomerType As Boolean = False
                                                If CType(trans.transNo, Double) = 77377 Then
                                                    lastCustomCode = ""
                                                End If


                                                ' isMonthRequired becomes True when any payment of
                                                ' this transaction uses the Credit option. It then
                                                ' decides how the cart's change due is split after
                                                ' the payment loop.
                                                Dim isMonthRequired As Boolean = False

                                                ' Only completed sales and the two refund statuses
                                                ' feed the totals. Any other status is skipped
                                                ' entirely: no lines, payments, taxes or COGS.
                                                If (trans.status = "Completed" Or trans.status = "RefundWithInventory" Or trans.status = "RefundWithoutInventory") And foundCustomerType = False Then

                                                    ' The round amount is kept to cents and negated for
                                                    ' refunds, so roundTotal nets sales against refunds.
                                                    ' It is summed only when ShowRoundUp is set.
                                                    Dim cartRoundAmount As Decimal = CDec(trans.cart.roundAmt)

                                                    ' Math.Round on a Decimal rounds half to even, so
                                                    ' 0.125 becomes 0.12 before the sign is flipped for
                                                    ' a refund.
                                                    If trans.transType = "Refund" Then
                                                        cartRoundAmount = Math.Round(cartRoundAmount, 2) * -1
                                                    Else
                                                        cartRoundAmount = Math.Round(cartRoundAmount, 2)
                                                    End If

                                                    ' With TrxLogging on, each row goes through
                                                    ' TransactionLogEntry, with a file chosen per row
                                                    ' kind: orders, items, payments, taxes or invoice
                                                    ' lines. The header string passed each time names
                                                    ' the columns.
                                                    If appSettings.TrxLogging = True Then
                                                        Dim logHeader As String = "Date,Entity,APIReceipt.transNo,Trans Type,Cart Total,Round Amt,Calc Round Amt"

                                                        Dim detailsString As String
                                                        detailsString = receiptProcessDate.ToShortDateString &
                                                                             ", " & entity.EntityName & "," & trans.transNo & "," & trans.transType & "," & trans.cart.total.ToString & "," & trans.cart.roundAmt.ToString & "," & cartRoundAmount.ToString
                                                        CommonMethod.TransactionLogEntry(AppMethodHelper.orderLogFile, logHeader, detailsString)

                                                    End If

                                                    ' Discount totals are gathered only while
                                                    ' ShowDiscount is Nothing or False. When it is True,
                                                    ' discounts are already inside finalPrice on each
                                                    ' sales line.
                                                    If entity.ShowDiscount Is Nothing OrElse Not entity.ShowDiscount Then
                                                        ' productCategoryName is only a discount bucket name
                                                        ' at this point. It is not the item category, which
                                                        ' is worked out per item further down.
                                                        Select Case GroupAdultMedicalByNum
                                                            Case 1
                                                                productCategoryName = "Discount"
                                                            Case 2
                                                                If trans.cart.consumerType = "MedicinalState" Then
                                                                    productCategoryName = "Discount Medical Use"
                                                                Else
                                                                    productCategoryName = "Discount Adult Use"
                                                                End If
                                                            ' Mode 3 sends every consumer type except AdultUse
                                                            ' to the medical bucket, third-party sales included.
                                                            Case 3
                                                                If trans.cart.consumerType = "AdultUse" Then
                                                                    productCategoryName = "Discount Adult Use"
                                                                Else
                                                                    productCategoryName = "Discount Medical Use"
                                                                End If
                                                            ' Mode 4 is the only GL-account mode with a separate
                                                            ' Med 3Rd Party discount bucket.
                                                            Case 4
                                                                If trans.cart.consumerType = "MedicinalState" Then
                                                                    productCategoryName = "Discount Medical Use"
                                                                ElseIf trans.cart.consumerType = "AdultUse" Then
                                                                    productCategoryName = "Discount Adult Use"
                                                                Else
                                                                    productCategoryName = "Discount Med 3Rd Party"
                                                                End If
                                                            Case 5
                                                                If trans.cart.consumerType = "MedicinalState" Then
                                                                    productCategoryName = "Discount Medical Use"
                                                                Else
                                                                    productCategoryName = "Discount Adult Use"
                                                                End If
                                                            Case 6
                                                                If trans.cart.consumerType = "AdultUse" Then
                                                                    productCategoryName = "Discount Adult Use"
                                                                Else
                                                                    productCategoryName = "Discount Medical Use"
                                                                End If
                                                            ' Modes 5 to 7 choose discount buckets exactly as
                                                            ' modes 2 to 4 do. The difference between the two
                                                            ' trios shows only in item naming and classes.
                                                            Case 7
                                                                If trans.cart.consumerType = "MedicinalState" Then
                                                                    productCategoryName = "Discount Medical Use"
                                                                ElseIf trans.cart.consumerType = "AdultUse" Then
                                                                    productCategoryName = "Discount Adult Use"
                                                                Else
                                                                    productCategoryName = "Discount Med 3Rd Party"
                                                                End If
                                                        End Select

                                                        ' The discount added per transaction is
                                                        ' totalDiscount minus deliveryDiscount plus
                                                        ' afterTaxDiscount. For example, 10 - 2 + 1 = 9.
                                                        ' Refunds subtract the same amount. Any bucket name
                                                        ' other than the three listed falls into the Med 3rd
                                                        ' Party total.
                                                        If trans.transType = "Refund" Then
                                                            If (productCategoryName = "Discount") Then
                                                                discountTotal = discountTotal - (trans.cart.totalDiscount - trans.cart.deliveryDiscount + trans.cart.afterTaxDiscount)
                                                            ElseIf (productCategoryName = "Discount Adult Use") Then
                                                                discountAdultTotal = discountAdultTotal - (trans.cart.totalDiscount - trans.cart.deliveryDiscount + trans.cart.afterTaxDiscount)
                                                            ElseIf (productCategoryName = "Discount Medical Use") Then
                                                                discountMedicalTotal = discountMedicalTotal - (trans.cart.totalDiscount - trans.cart.deliveryDiscount + trans.cart.afterTaxDiscount)
                                                            Else
                                                                discountMed3rdTotal = discountMed3rdTotal - (trans.cart.totalDiscount - trans.cart.deliveryDiscount + trans.cart.afterTaxDiscount)
                                                            End If
                                                        Else
                                                            If (productCategoryName = "Discount") Then
                                                                discountTotal = discountTotal + (trans.cart.totalDiscount - trans.cart.deliveryDiscount + trans.cart.afterTaxDiscount)
                                                            ElseIf (productCategoryName = "Discount Adult Use") Then
                                                                discountAdultTotal = discountAdultTotal + (trans.cart.totalDiscount - trans.cart.deliveryDiscount + trans.cart.afterTaxDiscount)
                                                            ElseIf (productCategoryName = "Discount Medical Use") Then
                                                                discountMedicalTotal = discountMedicalTotal + (trans.cart.totalDiscount - trans.cart.deliveryDiscount + trans.cart.afterTaxDiscount)
                                                            Else
                                                                discountMed3rdTotal = discountMed3rdTotal + (trans.cart.totalDiscount - trans.cart.deliveryDiscount + trans.cart.afterTaxDiscount)
                                                            End If
                                                        End If
                                                    End If

                                                    ' Refunds subtract fees, delivery discounts and
                                                    ' adjustments only when returns are not shown
                                                    ' separately. With ShowReturn on, refunds fall into
                                                    ' the Else branch and add them like a sale.
                                                    If trans.transType = "Refund" And Not bShowReturn Then
                                                        ' When there is no delivery fee but there is a
                                                        ' delivery discount, the fee total receives the
                                                        ' discount amount. The fee line and the negated
                                                        ' discount line then cancel. For example, fee 0 and
                                                        ' discount 4 post +4 as a fee and -4 as a discount.
                                                        If trans.cart.deliveryFee = 0 And trans.cart.deliveryDiscount <> 0 Then
                                                            deliveryFeeTotal = deliveryFeeTotal - trans.cart.deliveryDiscount
                                                            deliveryDiscountTotal = deliveryDiscountTotal - trans.cart.deliveryDiscount
                                                            adjustmentTotal = adjustmentTotal - trans.cart.adjustmentAmount
                                                        Else
                                                            deliveryFeeTotal = deliveryFeeTotal - trans.cart.deliveryFee
                                                            deliveryDiscountTotal = deliveryDiscountTotal - trans.cart.deliveryDiscount
                                                            adjustmentTotal = adjustmentTotal - trans.cart.adjustmentAmount
                                                        End If
                                                    Else
                                                        If trans.cart.deliveryFee = 0 And trans.cart.deliveryDiscount <> 0 Then
                                                            deliveryFeeTotal = deliveryFeeTotal + (trans.cart.deliveryDiscount)
                                                            deliveryDiscountTotal = deliveryDiscountTotal + trans.cart.deliveryDiscount
                                                            adjustmentTotal = adjustmentTotal + trans.cart.adjustmentAmount
                                                        Else
                                                            deliveryFeeTotal = deliveryFeeTotal + (trans.cart.deliveryFee)
                                                            deliveryDiscountTotal = deliveryDiscountTotal + trans.cart.deliveryDiscount
                                                            adjustmentTotal = adjustmentTotal + trans.cart.adjustmentAmount
                                                        End If
                                                    End If

                                                    If bShowRoundUp = True Then
                                                        roundTotal = roundTotal + cartRoundAmount
                                                    End If

                                                    ' Change due is summed only for sales. Refund change
                                                    ' is never added here.
                                                    If Not trans.transType = "Refund" Then
                                                        paymentChangeDue = paymentChangeDue + trans.cart.changeDue
                                                    End If

                                                    ' Record sales transaction information

                                                    Total_Tax_CalcDiscount = New Decimal
                                                    ' These per-tax totals cover only the current
                                                    ' transaction. They are cleared here, filled per
                                                    ' item when SeparateTax is on, and added onto the
                                                    ' day's tax buckets after the payments. Clearing
                                                    ' them once per day instead would add earlier
                                                    ' transactions' embedded tax into every later
                                                    ' transaction's buckets again.
                                                    totalCityTax = New Decimal
                                                    totalStateTax = New Decimal
                                                    totalFedTax = New Decimal
                                                    totalCountyTax = New Decimal
                                                    Total_AL_Excise = New Decimal
                                                    totalNALPreExciseTax = New Decimal
                                                    ' Each cart item is looked up as a product and given
                                                    ' a category key. It is then added into the COGS
                                                    ' rows, the receipt rows and the embedded-tax
                                                    ' buckets, in that order.
                                                    For Each blazeItem As BlazeAPI.APITransactions.Item In trans.cart.items
                                                        Dim sales As BlazeAPI.APIProduct.Product

                                                        ' GetProduct is called once for every item, so
                                                        ' repeated products in a cart are looked up again
                                                        ' each time. A result of Nothing leaves the category
                                                        ' empty.
                                                        sales = GetProduct(blazeItem.productId, entity.ShopKey)
                                                        ' These per-item fields are cleared, so values from
                                                        ' the previous item cannot carry over into this
                                                        ' item's category, customer type or class.
                                                        createItem = ""
                                                        customerType = ""
                                                        origProductCategory = ""
                                                        arqbClassId = ""
                                                        ' createItem stays empty when the product is not
                                                        ' returned or its category does not match exactly
                                                        ' one known category. Such items are grouped under
                                                        ' the empty name, plus any suffix.
                                                        If Not IsNothing(sales) Then
                                                            ' Categories are matched on the product's
                                                            ' categoryId. A duplicate id in the category list
                                                            ' also leaves createItem empty, just as no match
                                                            ' does.
                                                            Dim blazeResultingList = blazeCategoryList.Where(Function(s) s.CategoryId = sales.categoryId)
                                                            If blazeResultingList.Count = 1 Then
                                                                ' createItem starts as the plain category name.
                                                                ' Modes 2 to 4 append a space and a suffix, so
                                                                ' "Flower" with a suffix of "REC" becomes "Flower
                                                                ' REC". That combined name is what ProductXref must
                                                                ' contain.
                                                                createItem = blazeResultingList.Single.ProductCategory
                                                                origProductCategory = blazeResultingList.Single.ProductCategory
                                                            End If
                                                        End If

                                                        ' Mode 1 leaves createItem as the plain category
                                                        ' name and customerType empty. Modes 2 to 7 set
                                                        ' customerType, which later drives the subtotal
                                                        ' lines and, in modes 5 to 7, the class lookup.
                                                        Select Case GroupAdultMedicalByNum
                                                            ' In mode 1, both the receipt row and the COGS row
                                                            ' use the plain category name, and no class or
                                                            ' customer type is set.
                                                            Case 1

                                                            Case 2
                                                                If trans.cart.consumerType = "MedicinalState" Then
                                                                    ' If the suffix setting is empty, createItem ends
                                                                    ' with a single space. That exact text is then the
                                                                    ' value matched in ProductXref.
                                                                    createItem = createItem & " " & entity.MedUseSuffix
                                                                    customerType = "Medical Use"
                                                                Else
                                                                    createItem = createItem & " " & entity.AdultUseSuffix
                                                                    customerType = "Adult Use"
                                                                End If
                                                            Case 3
                                                                If trans.cart.consumerType = "AdultUse" Then
                                                                    createItem = createItem & " " & entity.AdultUseSuffix
                                                                    customerType = "Adult Use"
                                                                Else
                                                                    createItem = createItem & " " & entity.MedUseSuffix
                                                                    customerType = "Medical Use"
                                                                End If
                                                            Case 4
                                                                If trans.cart.consumerType = "MedicinalState" Then
                                                                    createItem = createItem & " " & entity.MedUseSuffix
                                                                    customerType = "Medical Use"
                                                                ElseIf trans.cart.consumerType = "AdultUse" Then
                                                                    createItem = createItem & " " & entity.AdultUseSuffix
                                                                    customerType = "Adult Use"
                                                                Else
                                                                    createItem = createItem & " " & entity.ThirdpartyUseSuffix
                                                                    customerType = "Med 3Rd Party"
                                                                End If
                                                            Case 5
                                                                ' In modes 5 to 7, createItem stays the plain
                                                                ' category, so one item and one COGS row serve all
                                                                ' consumer types. Only the receipt rows differ by
                                                                ' class.
                                                                If trans.cart.consumerType = "MedicinalState" Then
                                                                    ' arqbClassId is never empty in modes 5 to 7,
                                                                    ' because the space is always added. That non-empty
                                                                    ' value makes the receipt-line lookup also match on
                                                                    ' QbClass, so one category can hold separate lines
                                                                    ' per consumer type.
                                                                    arqbClassId = lastCustomCode & " " & entity.MedUseSuffix
                                                                    customerType = "Medical Use"
                                                                Else
                                                                    arqbClassId = lastCustomCode & " " & entity.AdultUseSuffix
                                                                    customerType = "Adult Use"
                                                                End If
                                                            Case 6
                                                                If trans.cart.consumerType = "AdultUse" Then
                                                                    arqbClassId = lastCustomCode & " " & entity.AdultUseSuffix
                                                                    customerType = "Adult Use"
                                                                Else
                                                                    arqbClassId = lastCustomCode & " " & entity.MedUseSuffix
                                                                    customerType = "Medical Use"
                                                                End If
                                                            Case 7
                                                                If trans.cart.consumerType = "MedicinalState" Then
                                                                    arqbClassId = lastCustomCode & " " & entity.MedUseSuffix
                                                                    customerType = "Medical Use"
                                                                ElseIf trans.cart.consumerType = "AdultUse" Then
                                                                    arqbClassId = lastCustomCode & " " & entity.AdultUseSuffix
                                                                    customerType = "Adult Use"
                                                                Else
                                                                    arqbClassId = lastCustomCode & " " & entity.ThirdpartyUseSuffix
                                                                    customerType = "Med 3Rd Party"
                                                                End If
                                                        End Select

                                                        ' COGS is grouped by createItem only, never by
                                                        ' class. In modes 5 to 7 all consumer types of a
                                                        ' category share one COGS entry.
                                                        ' OriginalProductCategory comes from the first item
                                                        ' that created the entry.
                                                        Dim existingTrans As BlazeAPI.ReceiptCOGSData = blazeCOGSList.Find(Function(c) c.ProductCategory = createItem)
                                                        ' cogLine is the per-item cost, with excise added
                                                        ' when ExciseInCOGS is set. It is rounded to cents
                                                        ' only when it is added to or stored in a COGS row.
                                                        Dim cogLine As Double

                                                        ' With ExciseInCOGS, excise is added to cost. When
                                                        ' the two excise figures are equal it is added once,
                                                        ' otherwise both are added. For example, cogs 10,
                                                        ' excise 2 and post-excise 2 give 12. Excise 2 and
                                                        ' post-excise 1 give 13.
                                                        If entity.ExciseInCOGS Then
                                                            ' The two excise figures are compared exactly. Any
                                                            ' difference, however small, takes the Else branch
                                                            ' and adds both figures to the cost.
                                                            If blazeItem.taxResult.totalALExciseTax = blazeItem.taxResult.totalALPostExciseTax Then
                                                                cogLine = blazeItem.cogs + blazeItem.taxResult.totalALExciseTax
                                                            Else
                                                                cogLine = blazeItem.cogs + blazeItem.taxResult.totalALExciseTax + blazeItem.taxResult.totalALPostExciseTax
                                                            End If
                                                        Else
                                                            cogLine = blazeItem.cogs
                                                        End If

                                                        If Not existingTrans Is Nothing Then
                                                            ' A refund with inventory takes the cost back off. A
                                                            ' refund without inventory leaves COGS unchanged
                                                            ' because no goods returned to stock. Each line is
                                                            ' rounded to cents away from zero before summing, so
                                                            ' 2.345 becomes 2.35.
                                                            If trans.status = "RefundWithInventory" Then
                                                                existingTrans.Cogs = existingTrans.Cogs - Convert.ToDouble(Decimal.Round(cogLine, 2, System.MidpointRounding.AwayFromZero))
                                                            ElseIf trans.status = "RefundWithoutInventory" Then
                                                                existingTrans.Cogs = existingTrans.Cogs - 0.0
                                                            Else
                                                                existingTrans.Cogs = existingTrans.Cogs + Convert.ToDouble(Decimal.Round(cogLine, 2, System.MidpointRounding.AwayFromZero))
                                                            End If
                                                        Else
                                                            ' A new COGS row takes OriginalProductCategory from
                                                            ' this item. The journal later uses that value to
                                                            ' find the inventory asset account.
                                                            Dim newCOGS As BlazeAPI.ReceiptCOGSData = New BlazeAPI.ReceiptCOGSData
                                                            newCOGS.ProductCategory = createItem
                                                            newCOGS.OriginalProductCategory = origProductCategory
                                                            If trans.status = "RefundWithInventory" Then
                                                                ' The value is negated before rounding.
                                                                ' Away-from-zero rounding then gives the same size
                                                                ' as for a sale, so a cost of 2.345 becomes -2.35.
                                                                newCOGS.Cogs = Convert.ToDouble(Decimal.Round((cogLine * -1), 2, System.MidpointRounding.AwayFromZero))
                                                            Else
                                                                If trans.status = "RefundWithoutInventory" Then
                                                                    ' A first refund without inventory still creates a
                                                                    ' row holding zero, so later sales in the same
                                                                    ' category add onto that row.
                                                                    newCOGS.Cogs = 0.0
                                                                Else
                                                                    newCOGS.Cogs = Convert.ToDouble(Decimal.Round(cogLine, 2, System.MidpointRounding.AwayFromZero))
                                                                End If
                                                            End If
                                                            blazeCOGSList.Add(newCOGS)
                                                        End If

                                                        ' rePriceDiscountFactor spreads the cart-level
                                                        ' discount onto this item. The delivery discount
                                                        ' cancels out of the difference, so the divisor is
                                                        ' totalDiscount minus calcCartDiscount. For example,
                                                        ' finalPrice 40, totalDiscount 12 and
                                                        ' calcCartDiscount 2 give 40 / 10 = 4.
                                                        Dim rePriceDiscount As Single = trans.cart.totalDiscount - trans.cart.deliveryDiscount
                                                        Dim rePriceCartDiscount As Single = trans.cart.calcCartDiscount - trans.cart.deliveryDiscount
                                                        Dim rePriceDiscountFactor As Double = 0.0

                                                        ' When both discounts are equal the divisor would be
                                                        ' zero. The factor is then 0, and no cart discount
                                                        ' is spread onto the line.
                                                        If (rePriceDiscount - rePriceCartDiscount) = 0.0 Then
                                                            rePriceDiscountFactor = 0.0
                                                        Else
                                                            ' This factor is multiplied by the cart discount to
                                                            ' get the item's share. For example, finalPrice 40,
                                                            ' totalDiscount 12 and calcCartDiscount 2, with no
                                                            ' delivery or after-tax discount, give a factor of 4
                                                            ' and a line share of (2 - 0 + 0) × 4 = 8.
                                                            rePriceDiscountFactor = (blazeItem.finalPrice / (rePriceDiscount - rePriceCartDiscount))
                                                        End If

                                                        Dim existingReceiptItem As BlazeAPI.ReceiptData

                                                        ' In modes 5 to 7 a receipt line is keyed by
                                                        ' category and class together. Otherwise the
                                                        ' category alone is the key.
                                                        If arqbClassId = "" Then
                                                            ' Find returns the first matching row. Rows are
                                                            ' added only when no match exists, so there is at
                                                            ' most one row per key.
                                                            existingReceiptItem = blazeReceiptsList.Find(Function(r) r.ProductCategory = createItem)
                                                        Else
                                                            ' In modes 5 to 7, rows with the same category
                                                            ' differ only by QbClass. For example, "Flower" with
                                                            ' class " MED" and "Flower" with class " REC" are
                                                            ' two rows, and each later becomes its own invoice
                                                            ' line.
                                                            existingReceiptItem = blazeReceiptsList.Find(Function(r) r.ProductCategory = createItem AndAlso r.QbClass = arqbClassId)
                                                        End If

                                                        ' With SeparateTax, tax embedded in the item price
                                                        ' is taken out of the sales line and later added to
                                                        ' the matching tax buckets. For example, price 100
                                                        ' with city pre-tax 3, state pre-tax 5 and equal AL
                                                        ' excise figures gives Total_Tax 8 and a sales
                                                        ' amount of 92.
                                                        If entity.SeparateTax = True Then
                                                            ' Only the AL excise that is not carried as
                                                            ' post-excise tax counts as embedded. With excise 3
                                                            ' and post-excise 1, 2 is taken out of the line and
                                                            ' treated as tax.
                                                            Total_Tax = CDec(blazeItem.taxResult.totalCityPreTax + blazeItem.taxResult.totalCountyPreTax + blazeItem.taxResult.totalFedPreTax + blazeItem.taxResult.totalStatePreTax + blazeItem.taxResult.totalNALPreExciseTax + (blazeItem.taxResult.totalALExciseTax - blazeItem.taxResult.totalALPostExciseTax))
                                                            ' Total_Tax_CalcDiscount sums the embedded tax of
                                                            ' every item in this transaction. A refund takes it
                                                            ' off returnTotal once.
                                                            Total_Tax_CalcDiscount = Total_Tax_CalcDiscount + Total_Tax

                                                            ' The city, state, federal and county pre-tax
                                                            ' amounts go into buckets of the same kind. After
                                                            ' the payments, each bucket is added to the matching
                                                            ' cart tax, so the tax lines carry the tax that was
                                                            ' taken out of the sales lines.
                                                            totalCityTax = totalCityTax + blazeItem.taxResult.totalCityPreTax
                                                            totalStateTax = totalStateTax + blazeItem.taxResult.totalStatePreTax
                                                            totalFedTax = totalFedTax + blazeItem.taxResult.totalFedPreTax
                                                            totalCountyTax = totalCountyTax + blazeItem.taxResult.totalCountyPreTax
                                                            Total_AL_Excise = Total_AL_Excise + (blazeItem.taxResult.totalALExciseTax - blazeItem.taxResult.totalALPostExciseTax)
                                                            totalNALPreExciseTax = totalNALPreExciseTax + blazeItem.taxResult.totalNALPreExciseTax
                                                        Else
                                                            ' Without SeparateTax the full price stays on the
                                                            ' sales line, and only the cart tax totals reach the
                                                            ' tax buckets.
                                                            Total_Tax = 0.0
                                                        End If

                                                        If Not existingReceiptItem Is Nothing Then
                                                            ' A ShowDiscount of Nothing counts as off. In that
                                                            ' case lines use cost and discounts go to separate
                                                            ' discount lines. When it is on, lines use
                                                            ' finalPrice and the cart discount is subtracted per
                                                            ' line when posting.
                                                            If entity.ShowDiscount Is Nothing OrElse Not entity.ShowDiscount Then
                                                                If trans.transType = "Refund" Then
                                                                    ' When returns are shown on their own line, a refund
                                                                    ' does not reduce the category total. The whole
                                                                    ' refund is posted once as the Refund line built
                                                                    ' from returnTotal.
                                                                    If Not bShowReturn Then
                                                                        existingReceiptItem.Total = existingReceiptItem.Total - (blazeItem.cost - Total_Tax)
                                                                    End If
                                                                Else
                                                                    existingReceiptItem.Total = existingReceiptItem.Total + (blazeItem.cost - Total_Tax)
                                                                End If
                                                            Else
                                                                If trans.transType = "Refund" Then
                                                                    If Not bShowReturn Then
                                                                        existingReceiptItem.Total = existingReceiptItem.Total - (blazeItem.finalPrice - Total_Tax)
                                                                    End If
                                                                Else
                                                                    existingReceiptItem.Total = existingReceiptItem.Total + (blazeItem.finalPrice - Total_Tax)
                                                                End If
                                                            End If
                                                            ' The cart-level share is added or subtracted for
                                                            ' every item, whatever ShowDiscount says. It affects
                                                            ' the posted amount only when ShowDiscount is on,
                                                            ' because only then is it subtracted from each line.
                                                            If trans.transType = "Refund" Then
                                                                existingReceiptItem.LineCartDiscount = existingReceiptItem.LineCartDiscount - ((trans.cart.calcCartDiscount - trans.cart.deliveryDiscount + trans.cart.afterTaxDiscount) * rePriceDiscountFactor)
                                                                ' With returns shown separately, the item's own
                                                                ' discount is also taken off LineCartDiscount for
                                                                ' refunds.
                                                                If bShowReturn Then
                                                                    existingReceiptItem.LineCartDiscount = existingReceiptItem.LineCartDiscount - blazeItem.discount
                                                                End If
                                                            Else
                                                                existingReceiptItem.LineCartDiscount = existingReceiptItem.LineCartDiscount + ((trans.cart.calcCartDiscount - trans.cart.deliveryDiscount + trans.cart.afterTaxDiscount) * rePriceDiscountFactor)

                                                            End If
                                                        Else
                                                            ' Process new line item for this transaction

                                                            newReceiptItem = New BlazeAPI.ReceiptData

                                                            ' A new row records the cart figures and
                                                            ' metrcSaleTime of the transaction that created it.
                                                            ' Later transactions with the same key change only
                                                            ' Total and LineCartDiscount.
                                                            newReceiptItem.MetricSaleTime = trans.metrcSaleTime

                                                            newReceiptItem.CartDiscount = trans.cart.discount
                                                            newReceiptItem.CartTotal = trans.cart.total
                                                            newReceiptItem.SubTotal = trans.cart.subTotal
                                                            newReceiptItem.CalcCartDiscount = trans.cart.calcCartDiscount

                                                            newReceiptItem.LineDiscount = newReceiptItem.TotalDiscount - newReceiptItem.CalcCartDiscount

                                                            If trans.transType = "Refund" Then
                                                                newReceiptItem.LineCartDiscount = (trans.cart.calcCartDiscount - trans.cart.deliveryDiscount + trans.cart.afterTaxDiscount) * rePriceDiscountFactor * -1
                                                                If bShowReturn Then
                                                                    newReceiptItem.LineCartDiscount = newReceiptItem.LineCartDiscount - blazeItem.discount
                                                                End If
                                                            Else
                                                                newReceiptItem.LineCartDiscount = (trans.cart.calcCartDiscount - trans.cart.deliveryDiscount + trans.cart.afterTaxDiscount) * rePriceDiscountFactor
                                                            End If
                                                            If entity.ShowDiscount Is Nothing OrElse Not entity.ShowDiscount Then
                                                                If trans.transType = "Refund" Then
                                                                    ' For a refund with returns shown separately, Total
                                                                    ' is not assigned on a new line. Only
                                                                    ' LineCartDiscount is set for it.
                                                                    If Not bShowReturn Then
                                                                        newReceiptItem.Total = (blazeItem.cost - Total_Tax) * -1
                                                                    End If
                                                                Else
                                                                    newReceiptItem.Total = blazeItem.cost - Total_Tax
                                                                End If
                                                            Else
                                                                If trans.transType = "Refund" Then
                                                                    If Not bShowReturn Then
                                                                        newReceiptItem.Total = (blazeItem.finalPrice - Total_Tax) * -1
                                                                    End If
                                                                Else
                                                                    newReceiptItem.Total = blazeItem.finalPrice - Total_Tax
                                                                End If
                                                            End If
                                                            ' A new row stores the grouped key, the original
                                                            ' category, the status, the type, the class suffix
                                                            ' and the customer type. The line-building loop
                                                            ' later sorts on these fields and looks them up.
                                                            newReceiptItem.ProductCategory = createItem
                                                            newReceiptItem.OriginalProductCategory = origProductCategory
                                                            newReceiptItem.Status = trans.status
                                                            newReceiptItem.TransType = trans.transType
                                                            newReceiptItem.QbClass = arqbClassId
                                                            newReceiptItem.CustomerType = customerType
                                                            blazeReceiptsList.Add(newReceiptItem)

                                                        End If

                                                        If (appSettings.TrxLogging = True) Then
                                                            Dim logHeader As String = "Date,Entity,APIReceipt.transNo,APIReceipt.id,APIReceipt.cart.id,Trans Type,Orig Prod Cat,Prod Cat,Final Price,Cost,Total Discount,Calc Cart Discount,Line Discount,Line Cart Discount,Cart total Discount,COGS,Status,Total Post AL Excise Tax,Total AL Excise Tax,Product,Price Include AL Excise"
                                                            Dim detailsString As String


                                                            ' taxResult can be Nothing for an item, and the two
                                                            ' excise columns are then left empty. The sales?.
                                                            ' forms give Nothing when no product was found, and
                                                            ' Nothing joins as empty text.
                                                            If IsNothing(blazeItem.taxResult) Then
                                                                detailsString = receiptProcessDate.ToShortDateString &
                                                                                ", " & entity.EntityName &
                                                                                "," & trans.transNo &
                                                                                "," & trans.id.ToString &
                                                                                "," & trans.cart.id.ToString &
                                                                                "," & trans.transType &
                                                                                ",""" & origProductCategory &
                                                                                """,""" & createItem & """," & blazeItem.finalPrice.ToString &
                                                                                "," & blazeItem.cost.ToString &
                                                                                "," & newReceiptItem.TotalDiscount.ToString &
                                                                                "," & newReceiptItem.CalcCartDiscount.ToString &
                                                                                "," & newReceiptItem.LineDiscount.ToString &
                                                                                "," & newReceiptItem.LineCartDiscount.ToString &
                                                                                "," & trans.cart.totalDiscount.ToString &
                                                                                "," & blazeItem.cogs.ToString &
                                                                                "," & trans.status &
                                                                                "," & "," &
                                                                                "," & sales?.name &
                                                                                "," & sales?.priceIncludesALExcise
                                                            Else
                                                                detailsString = receiptProcessDate.ToShortDateString &
                                                                                ", " & entity.EntityName &
                                                                                "," & trans.transNo &
                                                                                "," & trans.id.ToString &
                                                                                "," & trans.cart.id.ToString &
                                                                                "," & trans.transType &
                                                                                ",""" & origProductCategory &
                                                                                """,""" & createItem & """," & blazeItem.finalPrice.ToString &
                                                                                "," & blazeItem.cost.ToString &
                                                                                "," & newReceiptItem.TotalDiscount.ToString &
                                                                                "," & newReceiptItem.CalcCartDiscount.ToString &
                                                                                "," & newReceiptItem.LineDiscount.ToString &
                                                                                "," & newReceiptItem.LineCartDiscount.ToString &
                                                                                "," & trans.cart.totalDiscount.ToString &
                                                                                "," & blazeItem.cogs.ToString &
                                                                                "," & trans.status &
                                                                                "," & blazeItem.taxResult.totalALPostExciseTax.ToString &
                                                                                "," & blazeItem.taxResult.totalALExciseTax.ToString &
                                                                                "," & sales?.name &
                                                                                "," & sales?.priceIncludesALExcise
                                                            End If
                                                            CommonMethod.TransactionLogEntry(AppMethodHelper.itemLogFile, logHeader, detailsString)
                                                        End If
                                                    Next


                                                    ' Loop through paymetns array
                                                    Dim transTotal As Double = 0.0
                                                    ' transTotal and cashTotal are per-transaction sums
                                                    ' of payment change due, split by deposit break.
                                                    ' They start at zero for each transaction.
                                                    Dim cashTotal As Double = 0.0

                                                    ' processedTime is milliseconds since the Unix epoch
                                                    ' in UTC. It is moved to local time by the
                                                    ' whole-hour gap between the local clock and UTC
                                                    ' right now. For example, a gap of -7 turns 03:00
                                                    ' UTC into 20:00 on the previous day.
                                                    Dim bTime As Date = New DateTime(1970, 1, 1, 0, 0, 0, 0)
                                                    ' The epoch start has an unspecified kind, so adding
                                                    ' milliseconds gives a plain date and time. The next
                                                    ' step then moves it by whole hours.
                                                    bTime = bTime.AddMilliseconds(trans.processedTime)
                                                    Dim localChangeDueTime As Date = Date.Now
                                                    Dim utcDateNow As Date = Date.UtcNow
                                                    Dim timeDifference As Integer = DateDiff(DateInterval.Hour, utcDateNow, localChangeDueTime)

                                                    bTime = DateAdd(DateInterval.Hour, timeDifference, bTime)

                                                    ' rowHour starts at "0" and ends up holding the
                                                    ' break of the last payment. The change-due split
                                                    ' after the payment loop reads it.
                                                    Dim rowHour As String = "0"


                                                    ' Transactions with payment records are booked per
                                                    ' payment. Transactions without them are booked from
                                                    ' the cart in the Else branch, using the cart's
                                                    ' payment type.
                                                    If trans.payments.Count > 0 Then

                                                        ' Calculate CashBack associated with the given transaction as well as the total change
                                                        For Each payment As BlazeAPI.APITransactions.Payment In trans.payments
                                                            ' A payment type missing from the cross-reference
                                                            ' stops only this transaction's payment scan.
                                                            ' IncludeItem False keeps the invoice from being
                                                            ' added for the whole day. When a user answers Yes,
                                                            ' the run aborts after this transaction.
                                                            Dim payXrefFinder As AppClassHelper.PaymentXref = entity.PaymentItemXref.Find(Function(x) x.BlazeValue = payment.paymentOption)
                                                            If payXrefFinder Is Nothing Then
                                                                IncludeItem = False
                                                                LogEntry(logFile, "Payment Method: " & payment.paymentOption & " Not setup.  " &
                                                                        "Invoice Not created for " & receiptProcessDate.ToShortDateString, True)
                                                                If hideGUI Then
                                                                    invoiceCreated = False
                                                                Else
                                                                    Dim resultRep As DialogResult = MessageBox.Show("Payment Method: " & payment.paymentOption &
                                                                    " Not setup.  Invoice Not created for " & receiptProcessDate.ToShortDateString & " Do you want to abort?", "Sales Receipt Not Created", MessageBoxButtons.YesNo)
                                                                    If resultRep = Windows.Forms.DialogResult.Yes Then
                                                                        abortProcess = True
                                                                    Else
                                                                        invoiceCreated = False
                                                                    End If
                                                                End If
                                                                Exit For
                                                            End If

                                                            ' rowHour is the deposit break: "0" when the payment
                                                            ' type has no cutoff time, "1" before the cutoff,
                                                            ' "2" at or after it. A cutoff string that
                                                            ' Date.Parse cannot read throws to the per-day
                                                            ' handler, and the rest of the day is skipped.
                                                            Dim cutoffTime As String = entity.PaymentItemXref.Find(Function(x) x.BlazeValue = payment.paymentOption).CutoffTime

                                                            ' With an empty CutoffTime, every payment of this
                                                            ' type stays in break "0", so all of the day's
                                                            ' payments of that type form a single entry.
                                                            If cutoffTime = "" Then
                                                                rowHour = "0"
                                                            Else
                                                                ' Date.Parse reads the time text using the current
                                                                ' culture. Only the hour, minute and second of the
                                                                ' result are used.
                                                                Dim cutoffDate As Date = Date.Parse(cutoffTime)
                                                                ' The cutoff moment is the transaction's own local
                                                                ' date at the configured time. For example, with a
                                                                ' cutoff of 18:00, a 19:30 sale goes to break "2"
                                                                ' and a 17:59 sale to break "1".
                                                                Dim cutoffDateTime As Date = Date.Parse(bTime.ToShortDateString).Add(New TimeSpan(cutoffDate.Hour, cutoffDate.Minute, cutoffDate.Second))
                                                                If bTime.ToUniversalTime < cutoffDateTime.ToUniversalTime Then
                                                                    rowHour = "1"
                                                                Else
                                                                    rowHour = "2"
                                                                End If
                                                            End If

                                                            ' Card and transaction fees are added together.
                                                            ' Refunds reduce the total only when returns are not
                                                            ' shown separately.
                                                            If trans.transType = "Refund" And Not bShowReturn Then
                                                                cardFeeTotal = cardFeeTotal - (payment.cardFee + payment.transactionFee)
                                                            Else
                                                                cardFeeTotal = cardFeeTotal + (payment.cardFee + payment.transactionFee)
                                                            End If


                                                            If trans.transType = "Refund" And Not bShowReturn Then
                                                                tipTotal = tipTotal - payment.tips
                                                            Else
                                                                tipTotal = tipTotal + payment.tips
                                                            End If

                                                            ' For a refund, each payment adds its received
                                                            ' amount, the first one less this transaction's
                                                            ' embedded tax. The Refund line posts this total
                                                            ' negated.
                                                            If trans.transType = "Refund" Then
                                                                returnTotal = returnTotal + (payment.paymentReceived - Convert.ToSingle(Total_Tax_CalcDiscount))
                                                                ' The embedded tax comes off once per transaction, not once per payment.
                                                                Total_Tax_CalcDiscount = New Decimal
                                                            End If

                                                            If payment.paymentOption = "Credit" Then
                                                                isMonthRequired = True
                                                            End If

                                                            ' Change due is split by deposit break. Breaks "0"
                                                            ' and "1" go to transTotal and break "2" goes to
                                                            ' cashTotal. Refunds subtract.
                                                            If trans.transType = "Refund" Then
                                                                ' For refunds the change due is subtracted from its
                                                                ' break's sum, so a refund's change reduces the
                                                                ' change that sales in the same transaction type
                                                                ' built up.
                                                                If rowHour = "1" Or rowHour = "0" Then
                                                                    transTotal = transTotal - payment.changeDue
                                                                Else
                                                                    cashTotal = cashTotal - payment.changeDue
                                                                End If
                                                            Else
                                                                If rowHour = "1" Or rowHour = "0" Then
                                                                    transTotal = transTotal + payment.changeDue
                                                                Else
                                                                    cashTotal = cashTotal + payment.changeDue
                                                                End If
                                                            End If


                                                            ' Payments are kept per payment type and deposit
                                                            ' break. The same type before and after its cutoff
                                                            ' gives two entries, posted as separate payments.
                                                            Dim existingPayment As BlazeAPI.ReceiptPaymentData = blazePaymentsList.Find(Function(p) p.PaymentOption = payment.paymentOption AndAlso p.DepositBreak = rowHour)
                                                            ' An entry already exists for this type and break,
                                                            ' so this payment is added onto it rather than
                                                            ' creating a second entry.
                                                            If Not existingPayment Is Nothing Then
                                                                ' Existing payment method.  Add this data to the existing repository.

                                                                If payment.paymentOption = "BlazePay" Then
                                                                    ' BlazePay uses payment.total when that is non-zero
                                                                    ' and falls back to paymentReceived. Tips are not
                                                                    ' added for it. Every other type adds
                                                                    ' paymentReceived plus tips.
                                                                    If trans.transType = "Refund" Then
                                                                        ' For BlazePay a total of zero means the received
                                                                        ' amount is used instead. For example, total 0 and
                                                                        ' received 30 add 30, while total 28 and received 30
                                                                        ' add 28.
                                                                        If payment.total = 0 Then
                                                                            existingPayment.PaymentReceived = existingPayment.PaymentReceived - payment.paymentReceived
                                                                        Else
                                                                            existingPayment.PaymentReceived = existingPayment.PaymentReceived - payment.total
                                                                        End If
                                                                    Else
                                                                        If payment.total = 0 Then
                                                                            existingPayment.PaymentReceived = existingPayment.PaymentReceived + payment.paymentReceived
                                                                        Else
                                                                            existingPayment.PaymentReceived = existingPayment.PaymentReceived + payment.total
                                                                        End If

                                                                    End If
                                                                Else
                                                                    If trans.transType = "Refund" Then
                                                                        existingPayment.PaymentReceived = existingPayment.PaymentReceived - (payment.paymentReceived + payment.tips)
                                                                    Else
                                                                        existingPayment.PaymentReceived = existingPayment.PaymentReceived + (payment.paymentReceived + payment.tips)
                                                                    End If
                                                                End If

                                                                ' PaymentAmount adds payment.amount without a sign
                                                                ' change, even for refunds, while PaymentReceived is
                                                                ' signed by transaction type.
                                                                existingPayment.PaymentAmount = existingPayment.PaymentAmount + payment.amount
                                                                ' Change due is stored as a magnitude, so sales and
                                                                ' refunds both increase it.
                                                                existingPayment.ChangeDue = existingPayment.ChangeDue + Math.Abs(payment.changeDue)
                                                                ' CashBack is added as given. The sums per deposit
                                                                ' break are later taken off the Cash payment of the
                                                                ' same break.
                                                                existingPayment.CashBack = existingPayment.CashBack + payment.cashBack
                                                            Else
                                                                ' Add new Payment Type

                                                                Dim newPaymentDetails As BlazeAPI.ReceiptPaymentData = New BlazeAPI.ReceiptPaymentData
                                                                ' A new entry records metrcSaleTime from the first
                                                                ' transaction that uses this type and break.
                                                                newPaymentDetails.MetricSaleTime = trans.metrcSaleTime
                                                                newPaymentDetails.PaymentOption = payment.paymentOption
                                                                If payment.paymentOption = "BlazePay" Then
                                                                    If trans.transType = "Refund" Then
                                                                        If payment.total = 0 Then
                                                                            newPaymentDetails.PaymentReceived = newPaymentDetails.PaymentReceived - payment.paymentReceived
                                                                        Else
                                                                            newPaymentDetails.PaymentReceived = newPaymentDetails.PaymentReceived - payment.total
                                                                        End If
                                                                    Else
                                                                        If payment.total = 0 Then
                                                                            newPaymentDetails.PaymentReceived = newPaymentDetails.PaymentReceived + payment.paymentReceived
                                                                        Else
                                                                            newPaymentDetails.PaymentReceived = newPaymentDetails.PaymentReceived + payment.total
                                                                        End If
                                                                    End If
                                                                Else
                                                                    If trans.transType = "Refund" Then
                                                                        newPaymentDetails.PaymentReceived = newPaymentDetails.PaymentReceived - (payment.paymentReceived + payment.tips)
                                                                    Else
                                                                        newPaymentDetails.PaymentReceived = newPaymentDetails.PaymentReceived + (payment.paymentReceived + payment.tips)
                                                                    End If
                                                                End If

                                                                newPaymentDetails.PaymentAmount = CType(payment.amount, Double)
                                                                newPaymentDetails.ChangeDue = Math.Abs(payment.changeDue)
                                                                newPaymentDetails.CashBack = payment.cashBack

                                                                ' DepositBreak is stored on the entry. The Find
                                                                ' above keys on it, and AddPaymentLine receives it
                                                                ' when the payment is posted.
                                                                newPaymentDetails.DepositBreak = rowHour
                                                                blazePaymentsList.Add(newPaymentDetails)

                                                            End If

                                                            If appSettings.TrxLogging = True Then
                                                                Dim logHeader As String = "APIReceipt.transNo,APIReceipt.id,APIReceipt.cart.id,PaymentOption,payment.amount,payment.paymentReceived,Payment.total,payment.cashBack,payment.changeDue,Cart Change Due"

                                                                Dim detailsString As String
                                                                detailsString = trans.transNo &
                                                                                 "," & trans.id.ToString &
                                                                                 "," & trans.cart.id.ToString &
                                                                                 "," & payment.paymentOption &
                                                                                 "," & payment.amount.ToString &
                                                                                 "," & payment.paymentReceived.ToString &
                                                                                 "," & payment.total.ToString &
                                                                                 "," & payment.cashBack.ToString &
                                                                                 "," & payment.changeDue.ToString &
                                                                                 "," & trans.cart.changeDue.ToString
                                                                CommonMethod.TransactionLogEntry(AppMethodHelper.paymentLogFile, logHeader, detailsString)
                                                            End If
                                                        Next

                                                        ' Abort leaves the transaction loop here and the
                                                        ' paging loop further down. No invoice is built for
                                                        ' this day.
                                                        If abortProcess Then Exit For

                                                        ' rowHour here is the break of the last payment in
                                                        ' the transaction. When there is more than one
                                                        ' payment and one of them is Credit, the cart's
                                                        ' change due goes to that break's cash total.
                                                        If trans.payments.Count > 1 And isMonthRequired = True Then
                                                            ' For example, a sale paid with Credit and Cash,
                                                            ' with cart change 5 and the last payment in break
                                                            ' "1", adds 5 to cashPaymentTotal.
                                                            If rowHour = "1" Or rowHour = "0" Then
                                                                cashPaymentTotal = cashPaymentTotal + trans.cart.changeDue
                                                            Else
                                                                cashPaymentTotal2 = cashPaymentTotal2 + trans.cart.changeDue
                                                            End If
                                                        Else
                                                            ' For a sale whose cart change due exceeds the
                                                            ' payments' summed change, the cart figure is used.
                                                            ' Otherwise the per-break sum is used. For example,
                                                            ' cart change 6 against a payment change sum of 5
                                                            ' adds 6.
                                                            If trans.cart.changeDue > transTotal And Not trans.transType = "Refund" Then
                                                                If rowHour = "1" Or rowHour = "0" Then
                                                                    cashPaymentTotal = cashPaymentTotal + trans.cart.changeDue
                                                                Else
                                                                    cashPaymentTotal2 = cashPaymentTotal2 + trans.cart.changeDue
                                                                End If
                                                            Else
                                                                If rowHour = "1" Or rowHour = "0" Then
                                                                    ' Which sum is added depends only on the last
                                                                    ' payment's break. Breaks "0" and "1" add transTotal
                                                                    ' to cashPaymentTotal, and break "2" adds cashTotal
                                                                    ' to cashPaymentTotal2.
                                                                    cashPaymentTotal = cashPaymentTotal + transTotal
                                                                Else
                                                                    cashPaymentTotal2 = cashPaymentTotal2 + cashTotal
                                                                End If
                                                            End If
                                                        End If


                                                    Else
                                                        ' there are no payments.
                                                        If trans.transType = "Refund" Then
                                                            ' A transaction with no payment records is booked
                                                            ' from the cart. The cart's payment type and total
                                                            ' are used, and the subtotal less embedded tax is
                                                            ' added to returnTotal for refunds.
                                                            returnTotal = returnTotal + (trans.cart.subTotal - Convert.ToSingle(Total_Tax_CalcDiscount))
                                                            If trans.cart.paymentOption = "Cash" Then
                                                                cashTendered = cashTendered + trans.cart.total
                                                            End If
                                                        End If
                                                        ' This lookup matches on payment type only, ignoring
                                                        ' the deposit break. Cart-only amounts merge into
                                                        ' the first entry of that type.
                                                        Dim existing2ndPayment As BlazeAPI.ReceiptPaymentData = blazePaymentsList.Find(Function(p) p.PaymentOption = trans.cart.paymentOption)
                                                        If Not existing2ndPayment Is Nothing Then
                                                            ' Existing payment method.  Add this data to the existing repository.
                                                            If trans.transType = "Refund" Then
                                                                ' Cart-only refunds subtract the cart total from
                                                                ' both the amount and the received figure. Payment
                                                                ' records, by contrast, never negate their amount.
                                                                existing2ndPayment.PaymentAmount = existing2ndPayment.PaymentAmount - trans.cart.total
                                                                existing2ndPayment.PaymentReceived = existing2ndPayment.PaymentReceived - trans.cart.total
                                                            Else
                                                                existing2ndPayment.PaymentAmount = existing2ndPayment.PaymentAmount + trans.cart.total
                                                                existing2ndPayment.PaymentReceived = existing2ndPayment.PaymentReceived + trans.cart.total
                                                            End If

                                                        Else
                                                            Dim newPaymentDetails2 As BlazeAPI.ReceiptPaymentData = New BlazeAPI.ReceiptPaymentData

                                                            newPaymentDetails2.MetricSaleTime = trans.metrcSaleTime
                                                            newPaymentDetails2.PaymentOption = trans.cart.paymentOption
                                                            If trans.transType = "Refund" Then
                                                                newPaymentDetails2.PaymentAmount = trans.cart.total * -1
                                                                newPaymentDetails2.PaymentReceived = trans.cart.total * -1
                                                            Else
                                                                newPaymentDetails2.PaymentAmount = trans.cart.total
                                                                newPaymentDetails2.PaymentReceived = trans.cart.total
                                                            End If
                                                            ' Cart-only entries carry no change or cash back, so
                                                            ' they add nothing to the cash offsets applied
                                                            ' later.
                                                            newPaymentDetails2.ChangeDue = 0.0
                                                            newPaymentDetails2.CashBack = 0.0


                                                            blazePaymentsList.Add(newPaymentDetails2)

                                                        End If

                                                        If (appSettings.TrxLogging = True) Then
                                                            Dim logHeader As String = "APIReceipt.transNo,APIReceipt.id,APIReceipt.cart.id,PaymentOption,payment.amount,payment.paymentReceived,payment.Total,payment.cashBack,payment.changeDue"

                                                            Dim detailsString As String

                                                            detailsString = trans.transNo &
                                                                 "," & trans.id.ToString &
                                                                 "," & trans.cart.id.ToString &
                                                                 "," & trans.cart.paymentOption &
                                                                 "," & trans.cart.total.ToString &
                                                                 "," & trans.cart.total.ToString &
                                                                 ",0,0No Payments"

                                                            CommonMethod.TransactionLogEntry(AppMethodHelper.paymentLogFile, logHeader, detailsString)

                                                        End If


                                                    End If

                                                    ' Record tax transaction information, including city, state county and any other tax
                                                    Dim foundTaxItem As Boolean = False

                                                    ' City Tax

                                                    Dim CityPricePreTax As Decimal = New Decimal
                                                    ' With SeparateTax, the embedded tax gathered from
                                                    ' this transaction's items is added to the cart tax
                                                    ' of the same kind. Without it, only the cart tax
                                                    ' counts.
                                                    If entity.SeparateTax = True Then
                                                        CityPricePreTax = totalCityTax
                                                    Else
                                                        CityPricePreTax = 0.0
                                                    End If

                                                    ' A transaction whose city tax and embedded city tax
                                                    ' add up to zero creates no row. A day with no city
                                                    ' tax at all therefore has no City row and posts no
                                                    ' City line.
                                                    If (trans.cart.taxResult.totalCityTax + Convert.ToSingle(CityPricePreTax)) <> 0 Then

                                                        ' foundTaxItem only controls whether a tax log row
                                                        ' is written for this transaction.
                                                        foundTaxItem = True
                                                        ' TaxType strings are the keys later looked up in
                                                        ' TaxItemXref when tax lines are posted. Each must
                                                        ' equal a configured tax name, or the invoice is not
                                                        ' added.
                                                        Dim existingTax As BlazeAPI.ReceiptTaxData = (blazeTaxList.Find(Function(p) p.TaxType = "City"))

                                                        If Not existingTax Is Nothing Then
                                                            If trans.transType = "Refund" Then
                                                                existingTax.TaxAmount = existingTax.TaxAmount - (trans.cart.taxResult.totalCityTax + Convert.ToSingle(CityPricePreTax))
                                                            Else
                                                                existingTax.TaxAmount = existingTax.TaxAmount + (trans.cart.taxResult.totalCityTax + Convert.ToSingle(CityPricePreTax))
                                                            End If
                                                        Else
                                                            ' Add new City Tax Type

                                                            newTax = New BlazeAPI.ReceiptTaxData
                                                            ' The TaxType text is the key in blazeTaxList, so
                                                            ' every transaction of the day adds into one City
                                                            ' row.
                                                            newTax.TaxType = "City"
                                                            If trans.transType = "Refund" Then
                                                                newTax.TaxAmount = (trans.cart.taxResult.totalCityTax + Convert.ToSingle(CityPricePreTax)) * -1
                                                            Else
                                                                newTax.TaxAmount = trans.cart.taxResult.totalCityTax + Convert.ToSingle(CityPricePreTax)
                                                            End If
                                                            blazeTaxList.Add(newTax)
                                                        End If
                                                    End If
                                                    ' County Tax

                                                    Dim CountyPricePreTax As Decimal = New Decimal
                                                    If entity.SeparateTax = True Then
                                                        CountyPricePreTax = totalCountyTax
                                                    Else
                                                        CountyPricePreTax = 0.0
                                                    End If


                                                    If ((trans.cart.taxResult.totalCountyTax) + Convert.ToSingle(CountyPricePreTax)) <> 0 Then
                                                        foundTaxItem = True
                                                        Dim existingTax As BlazeAPI.ReceiptTaxData = (blazeTaxList.Find(Function(p) p.TaxType = "County"))
                                                        If Not existingTax Is Nothing Then
                                                            If trans.transType = "Refund" Then
                                                                existingTax.TaxAmount = existingTax.TaxAmount - (trans.cart.taxResult.totalCountyTax + Convert.ToSingle(CountyPricePreTax))
                                                            Else
                                                                existingTax.TaxAmount = existingTax.TaxAmount + (trans.cart.taxResult.totalCountyTax + Convert.ToSingle(CountyPricePreTax))
                                                            End If
                                                        Else
                                                            ' Add new County Tax Type
                                                            newTax = New BlazeAPI.ReceiptTaxData
                                                            newTax.TaxType = "County"
                                                            If trans.transType = "Refund" Then
                                                                newTax.TaxAmount = (trans.cart.taxResult.totalCountyTax + Convert.ToSingle(CountyPricePreTax)) * -1
                                                            Else
                                                                newTax.TaxAmount = trans.cart.taxResult.totalCountyTax + Convert.ToSingle(CountyPricePreTax)
                                                            End If
                                                            blazeTaxList.Add(newTax)
                                                        End If
                                                    End If


                                                    ' State, federal and county follow the city pattern.
                                                    ' Each is the cart tax plus, with SeparateTax on,
                                                    ' the embedded tax of the same kind, signed by
                                                    ' transaction type and summed into one row per type.
                                                    Dim StatePricePreTax As Decimal = New Decimal
                                                    If entity.SeparateTax = True Then
                                                        StatePricePreTax = totalStateTax
                                                    Else
                                                        StatePricePreTax = 0.0
                                                    End If

                                                    If (trans.cart.taxResult.totalStateTax + Convert.ToSingle(StatePricePreTax)) <> 0 Then
                                                        foundTaxItem = True
                                                        Dim existingTax As BlazeAPI.ReceiptTaxData = (blazeTaxList.Find(Function(p) p.TaxType = "State"))
                                                        If Not existingTax Is Nothing Then
                                                            If trans.transType = "Refund" Then
                                                                existingTax.TaxAmount = existingTax.TaxAmount - (trans.cart.taxResult.totalStateTax + Convert.ToSingle(StatePricePreTax))
                                                            Else
                                                                existingTax.TaxAmount = existingTax.TaxAmount + (trans.cart.taxResult.totalStateTax + Convert.ToSingle(StatePricePreTax))
                                                            End If
                                                        Else
                                                            ' Add new State Tax Type
                                                            newTax = New BlazeAPI.ReceiptTaxData
                                                            newTax.TaxType = "State"
                                                            If trans.transType = "Refund" Then
                                                                newTax.TaxAmount = (trans.cart.taxResult.totalStateTax + Convert.ToSingle(StatePricePreTax)) * -1
                                                            Else
                                                                newTax.TaxAmount = trans.cart.taxResult.totalStateTax + Convert.ToSingle(StatePricePreTax)
                                                            End If
                                                            blazeTaxList.Add(newTax)
                                                        End If
                                                    End If

                                                    Dim FedPricePreTax As Decimal = New Decimal
                                                    If entity.SeparateTax = True Then
                                                        FedPricePreTax = totalFedTax
                                                    Else
                                                        FedPricePreTax = 0.0
                                                    End If

                                                    If (trans.cart.taxResult.totalFedTax + Convert.ToSingle(FedPricePreTax)) <> 0 Then
                                                        foundTaxItem = True
                                                        ' The federal row uses the key "Federal", which is
                                                        ' the name TaxItemXref must carry for it.
                                                        Dim existingTax As BlazeAPI.ReceiptTaxData = (blazeTaxList.Find(Function(p) p.TaxType = "Federal"))
                                                        If Not existingTax Is Nothing Then
                                                            If trans.transType = "Refund" Then
                                                                existingTax.TaxAmount = existingTax.TaxAmount - (trans.cart.taxResult.totalFedTax + Convert.ToSingle(FedPricePreTax))
                                                            Else
                                                                existingTax.TaxAmount = existingTax.TaxAmount + (trans.cart.taxResult.totalFedTax + Convert.ToSingle(FedPricePreTax))
                                                            End If
                                                        Else
                                                            ' Add new Federal Tax Type
                                                            newTax = New BlazeAPI.ReceiptTaxData
                                                            newTax.TaxType = "Federal"
                                                            If trans.transType = "Refund" Then
                                                                newTax.TaxAmount = (trans.cart.taxResult.totalFedTax + Convert.ToSingle(FedPricePreTax)) * -1
                                                            Else
                                                                newTax.TaxAmount = trans.cart.taxResult.totalFedTax + Convert.ToSingle(FedPricePreTax)
                                                            End If
                                                            blazeTaxList.Add(newTax)
                                                        End If
                                                    End If

                                                    'AL Excise Tax
                                                    Dim ALExciseTax As Decimal = New Decimal
                                                    ' With SeparateTax the full AL excise is booked.
                                                    ' Otherwise only the post-excise part is booked,
                                                    ' since the pre-excise part stays inside the item
                                                    ' price. Both are rounded to cents first.
                                                    If entity.SeparateTax = True Then
                                                        ' Double Math.Round rounds half to even, so a cart
                                                        ' excise of 2.125 is stored as 2.12.
                                                        ALExciseTax = Math.Round(CType(trans.cart.taxResult.totalALExciseTax, Double), 2)
                                                    Else
                                                        ALExciseTax = Math.Round(CType(trans.cart.taxResult.totalALPostExciseTax, Double), 2)
                                                    End If

                                                    ' AL excise is tested after rounding, so an amount
                                                    ' below half a cent, such as 0.004, adds no row.
                                                    If ALExciseTax <> 0 Then
                                                        foundTaxItem = True
                                                        Dim existingTax As BlazeAPI.ReceiptTaxData = (blazeTaxList.Find(Function(p) p.TaxType = "AL Excise"))
                                                        If Not existingTax Is Nothing Then
                                                            If trans.transType = "Refund" Then
                                                                existingTax.TaxAmount = existingTax.TaxAmount - ALExciseTax
                                                            Else
                                                                existingTax.TaxAmount = existingTax.TaxAmount + ALExciseTax
                                                            End If
                                                        Else
                                                            ' Add new AL Excise Tax Type
                                                            newTax = New BlazeAPI.ReceiptTaxData
                                                            newTax.TaxType = "AL Excise"
                                                            If trans.transType = "Refund" Then
                                                                newTax.TaxAmount = ALExciseTax * -1
                                                            Else
                                                                newTax.TaxAmount = ALExciseTax
                                                            End If
                                                            blazeTaxList.Add(newTax)
                                                        End If
                                                    End If

                                                    'Excise Tax
                                                    Dim ExcisePricePreTax As Decimal = New Decimal
                                                    If entity.SeparateTax = True Then
                                                        ExcisePricePreTax = totalNALPreExciseTax
                                                    Else
                                                        ExcisePricePreTax = 0.0
                                                    End If

                                                    ' NAL excise combines the cart excise tax with the
                                                    ' embedded pre-excise amount. Each part is rounded
                                                    ' to cents before adding.
                                                    If (trans.cart.taxResult.totalExciseTax + Convert.ToSingle(ExcisePricePreTax)) <> 0 Then
                                                        foundTaxItem = True
                                                        ' The sum is tested before rounding, but each part
                                                        ' is rounded before it is stored. A tiny non-zero
                                                        ' sum can therefore still create a row holding zero.
                                                        Dim existingTax As BlazeAPI.ReceiptTaxData = (blazeTaxList.Find(Function(p) p.TaxType = "NAL Excise"))
                                                        If Not existingTax Is Nothing Then
                                                            If trans.transType = "Refund" Then
                                                                existingTax.TaxAmount = existingTax.TaxAmount - (Math.Round(CType(trans.cart.taxResult.totalExciseTax, Double), 2) + Convert.ToDouble(Math.Round(ExcisePricePreTax, 2)))
                                                            Else
                                                                existingTax.TaxAmount = existingTax.TaxAmount + (Math.Round(CType(trans.cart.taxResult.totalExciseTax, Double), 2) + Convert.ToDouble(Math.Round(ExcisePricePreTax, 2)))
                                                            End If
                                                        Else
                                                            ' Add new Excise Tax Type
                                                            newTax = New BlazeAPI.ReceiptTaxData
                                                            newTax.TaxType = "NAL Excise"
                                                            If trans.transType = "Refund" Then
                                                                newTax.TaxAmount = (Math.Round(CType(trans.cart.taxResult.totalExciseTax, Double), 2) + Convert.ToDouble(Math.Round(ExcisePricePreTax, 2))) * -1
                                                            Else
                                                                newTax.TaxAmount = Math.Round(CType(trans.cart.taxResult.totalExciseTax, Double), 2) + Convert.ToDouble(Math.Round(ExcisePricePreTax, 2))
                                                            End If
                                                            blazeTaxList.Add(newTax)
                                                        End If
                                                    End If
                                                    If (appSettings.TrxLogging = True) And foundTaxItem = True Then
                                                        Dim logHeader As String = "APIReceipt.transNo,APIReceipt.id,APIReceipt.cart.id,Trans Type,Tax Type,Total City Tax,Total City Pre Tax,Total County Tax,Total County Pre Tax,Total State Tax,Total State Pre Tax,Total Fed Tax,Total Fed Pre Tax,Total AL Post Excise Tax,Total Excise Tax,Total NAL Pre Excise Tax"

                                                        Dim detailsString As String

                                                        detailsString = trans.transNo &
                                                                    "," & trans.id.ToString &
                                                                    "," & trans.cart.id.ToString &
                                                                    "," & trans.transType &
                                                                    "," & newTax.TaxType &
                                                                    "," & trans.cart.taxResult.totalCityTax.ToString &
                                                                    "," & trans.cart.taxResult.totalCityPreTax.ToString &
                                                                    "," & trans.cart.taxResult.totalCountyTax.ToString &
                                                                    "," & trans.cart.taxResult.totalCountyPreTax.ToString &
                                                                    "," & trans.cart.taxResult.totalStateTax.ToString &
                                                                    "," & trans.cart.taxResult.totalStatePreTax.ToString &
                                                                    "," & trans.cart.taxResult.totalFedTax.ToString &
                                                                    "," & trans.cart.taxResult.totalFedPreTax.ToString &
                                                                    "," & trans.cart.taxResult.totalALPostExciseTax.ToString &
                                                                    "," & trans.cart.taxResult.totalExciseTax.ToString &
                                                                    "," & trans.cart.taxResult.totalNALPreExciseTax.ToString

                                                        CommonMethod.TransactionLogEntry(AppMethodHelper.taxLogFile, logHeader, detailsString)
                                                    End If

                                                End If

                                            Next

                                        End If
                                    End If

                                    ' An abort chosen in a payment prompt ends paging here, after
                                    ' the page that was partly read.
                                    If abortProcess Then
                                        Exit While
                                    End If

                                    ' Only a full page of exactly 100 asks for another page. For
                                    ' example, 250 transactions are read at offsets 0, 100 and
                                    ' 200, and the 50-row third page ends the loop. An empty page
                                    ' also ends it.
                                    If transactionResult IsNot Nothing AndAlso transactionResult.values.Count = skipLimit Then
                                        itemcount += skipLimit
                                    Else
                                        continueLoop = False
                                    End If

                                End While

                                'Add Sales Receipt to QB
                                If abortProcess = False And ((blazeReceiptsList IsNot Nothing AndAlso blazeReceiptsList.Count > 0) Or (blazeCOGSList IsNot Nothing AndAlso blazeCOGSList.Count > 0)) Then
                                    ' An invoice is built when there are sales lines or COGS lines
                                    ' and the run was not aborted.
                                    invoice = New Intuit.Ipp.Data.Invoice
                                    ' qbLineList collects the sales, subtotal, discount, fee, tax,
                                    ' payment-offset and adjustment lines in the order they are
                                    ' added. It then becomes invoice.Line.
                                    Dim qbLineList As List(Of Intuit.Ipp.Data.Line) = New List(Of Intuit.Ipp.Data.Line)
                                    ' cogsTotal and receiptTotal receive the same line amounts
                                    ' below. cogsTotal is what the Total Sales Adjustment line
                                    ' later brings back to zero.
                                    cogsTotal = New Decimal()
                                    ' The flag is reset so a journal entry added on an earlier day
                                    ' cannot let this day's date be saved.
                                    cogsJournalEntryCreated = False

                                    Dim customerReferenceType As Intuit.Ipp.Data.ReferenceType = New Intuit.Ipp.Data.ReferenceType()
                                    ' The invoice customer is the entity's receipt customer, the
                                    ' same id the duplicate lookup searches. A day posted here is
                                    ' therefore found again on a re-run.
                                    customerReferenceType.Value = entity.QBReceiptCustomerItemID
                                    invoice.CustomerRef = customerReferenceType

                                    ' TxnDate is the processed day, not the time of the run. The
                                    ' payments and the journal description take their date from it
                                    ' as well.
                                    invoice.TxnDate = receiptProcessDate
                                    invoice.TxnDateSpecified = True

                                    ' Per-transaction class tracking sets the class once on the
                                    ' invoice header. Per-line tracking keeps the class id in
                                    ' qbClassTxnLevel, which is passed to every line.
                                    ' qbClassTxnLevel stays empty when neither applies.
                                    If classTrackingPerTxn Then
                                        If Not String.IsNullOrEmpty(entity.QBClassID) Then
                                            Dim classReferenceType As Intuit.Ipp.Data.ReferenceType = New Intuit.Ipp.Data.ReferenceType()
                                            classReferenceType.Value = entity.QBClassID
                                            invoice.ClassRef = classReferenceType
                                        End If
                                    Else
                                        If classTrackingPerLine = True Then
                                            If String.IsNullOrEmpty(entity.QBClassID) Then
                                                qbClassTxnLevel = ""
                                            Else
                                                qbClassTxnLevel = entity.QBClassID
                                            End If
                                        End If
                                    End If

                                    ' The department is set only on the invoice header. Journal
                                    ' lines receive departmentID separately.
                                    If departmentTrackingEnabled = True Then
                                        If Not String.IsNullOrEmpty(entity.QBDepartmentID) Then
                                            Dim departmentReferenceType As Intuit.Ipp.Data.ReferenceType = New Intuit.Ipp.Data.ReferenceType()
                                            departmentReferenceType.Value = entity.QBDepartmentID
                                            invoice.DepartmentRef = departmentReferenceType
                                        End If
                                    End If

                                    ' Add Items for each category and type

                                    Dim arItemName As String = ""
                                    ' postItem holds the offset item id of a negative payment type
                                    ' while its balancing line is built.
                                    Dim postItem As String = ""
                                    Dim qbLineItem As Intuit.Ipp.Data.Line = Nothing
                                    Dim itemLabel As String
                                    ' localCostOfGoods is the sum of the day's COGS rows, and it
                                    ' decides whether a journal entry is built.
                                    ' localInventoryAsset holds one row's amount, made positive.
                                    Dim localCostOfGoods As Decimal = 0
                                    Dim localInventoryAsset As Decimal = 0
                                    ' localRetailTotal is the running total of the current
                                    ' customer-type group. It becomes that group's subtotal and
                                    ' restarts at zero for the next group.
                                    Dim localRetailTotal As Decimal = 0

                                    ' Sorting by customer type, then by category, keeps each
                                    ' type's lines together. A subtotal can then be inserted each
                                    ' time the type changes.
                                    Dim sortedReceipts As List(Of BlazeAPI.ReceiptData) = blazeReceiptsList.OrderBy(Function(m) m.CustomerType).ThenBy(Function(m) m.ProductCategory).ToList
                                    ' customerType starts as the first row's type, so no subtotal
                                    ' is written before the first group.
                                    customerType = sortedReceipts.First.CustomerType

                                    For Each item As BlazeAPI.ReceiptData In sortedReceipts

                                        ' A subtotal is added only for a non-empty customer type,
                                        ' which modes 2 to 7 set. It closes the group just
                                        ' finished before the running group total restarts.
                                        If Not item.CustomerType = customerType Then
                                            ' The Count test keeps a subtotal from being the first
                                            ' line. The empty-type test keeps mode 1 free of
                                            ' subtotals.
                                            If qbLineList.Count > 0 And Not String.IsNullOrEmpty(customerType) Then
                                                itemIndex += 1
                                                qbLineItem = CreateTxnSubtotalLine(itemIndex, localRetailTotal, customerType)
                                                qbLineList.Add(qbLineItem)
                                            End If
                                            customerType = item.CustomerType
                                            localRetailTotal = 0
                                            ' Each new group starts again from the
                                            ' transaction-level class. Only groups in modes 5 to 7
                                            ' go on to look up a different class.
                                            qbClassInvoiceSearch = ""
                                            customerRef = New Intuit.Ipp.Data.ReferenceType()
                                            customerRef.Value = qbClassTxnLevel
                                            ' arqbClassId still holds the value from the last item
                                            ' read. It is non-empty only in modes 5 to 7.
                                            If arqbClassId <> "" Then
                                                If String.IsNullOrEmpty(qbClassTxnLevel) = True Then
                                                    ' Without a transaction-level class, the customer
                                                    ' type alone, such as "Adult Use", is the class full
                                                    ' name searched for.
                                                    qbClassInvoiceSearch = customerType
                                                Else
                                                    classListingName = New List(Of Intuit.Ipp.Data.Class)
                                                    Try
                                                        If String.IsNullOrEmpty(_authTicketInfo.realmId) = False Then
                                                            Dim queryClass As String
                                                            ' The id lookup turns the transaction-level class id
                                                            ' into its full name. The group class can then be
                                                            ' searched as a sub-class, whose full name is the
                                                            ' parent's name, a colon and the child's name.
                                                            queryClass = "SELECT * FROM Class WHERE Id = '" & Replace(qbClassTxnLevel, "'", "\'") & "'"
                                                            classListingName = _qBOnlineHelper.GetList(Of Intuit.Ipp.Data.Class)(queryClass, _authTicketInfo, "Class")

                                                            If classListingName.Count = 1 Then
                                                                ' The class name is the transaction-level class's
                                                                ' full name joined to the customer type. For
                                                                ' example, "Store" and "Adult Use" give "Store:Adult
                                                                ' Use". Without a transaction-level class, the
                                                                ' customer type alone is used.
                                                                qbClassInvoiceSearch = classListingName(0).FullyQualifiedName & ":" & customerType
                                                            Else
                                                                qbClassInvoiceSearch = customerType
                                                            End If
                                                        End If
                                                    Catch ex As Exception
                                                        ' If the id lookup throws, the search falls back to
                                                        ' the customer type alone.
                                                        qbClassInvoiceSearch = customerType
                                                    End Try
                                                End If

                                                classListingName = New List(Of Intuit.Ipp.Data.Class)
                                                Try
                                                    If String.IsNullOrEmpty(_authTicketInfo.realmId) = False Then
                                                        Dim queryClass As String
                                                        queryClass = "SELECT * FROM Class WHERE FullyQualifiedName = '" & Replace(qbClassInvoiceSearch, "'", "\'") & "'"
                                                        classListingName = _qBOnlineHelper.GetList(Of Intuit.Ipp.Data.Class)(queryClass, _authTicketInfo, "Class")

                                                        ' Only an exact single match replaces the class. On
                                                        ' no match or an error, lines keep the
                                                        ' transaction-level class.
                                                        If classListingName.Count = 1 Then
                                                            customerRef = New Intuit.Ipp.Data.ReferenceType()
                                                            ' customerRef.Value then holds the group class id.
                                                            ' Every line in the group receives it until the type
                                                            ' changes.
                                                            customerRef.Value = classListingName.Item(0).Id
                                                        End If
                                                    End If
                                                Catch ex As Exception
                                                End Try

                                            End If
                                        End If

                                        ' Each sales line's original category must map to exactly
                                        ' one active inventory asset account. Otherwise the
                                        ' invoice is not added. A failed lookup query leaves the
                                        ' flags unchanged.
                                        Dim inventoryXref As AppClassHelper.InvAssetProductXref = entity.InvAssetProductXref.Find(Function(x) x.BlazeValue = item.OriginalProductCategory)
                                        If inventoryXref IsNot Nothing Then
                                            qbInventoryCOA = inventoryXref.QbInventoryAssetListID

                                            Dim qbAccountList As List(Of Intuit.Ipp.Data.Account) = New List(Of Intuit.Ipp.Data.Account)
                                            Try
                                                If Not String.IsNullOrEmpty(_authTicketInfo.realmId) Then

                                                    Dim queryAcct As String
                                                    queryAcct = "SELECT * FROM Account WHERE Id = '" & Replace(qbInventoryCOA, "'", "\'") & "'" & "AND Active = true"
                                                    qbAccountList = _qBOnlineHelper.GetList(Of Intuit.Ipp.Data.Account)(queryAcct, _authTicketInfo, "Account")

                                                    If Not qbAccountList.Count = 1 Then
                                                        salesReceiptAdded = False
                                                        invoiceCreated = False
                                                        LogEntry(logFile, entity.EntityName & " Invoice for " & receiptProcessDate.ToShortDateString, True)
                                                        LogEntry(logFile, "Blaze Product Type '" & item.OriginalProductCategory & "' is not mapped to a QuickBooks Inventory Asset Account.", True)
                                                    End If
                                                End If
                                            Catch ex As Exception
                                            End Try
                                        Else
                                            salesReceiptAdded = False
                                            invoiceCreated = False
                                            LogEntry(logFile, entity.EntityName & " Invoice for " & receiptProcessDate.ToShortDateString, True)
                                            LogEntry(logFile, "Blaze Product Type '" & item.OriginalProductCategory & "' is not mapped to a QuickBooks Inventory Asset Account.", True)
                                        End If

                                        ' arItemName is cleared for each row, so the previous
                                        ' row's item name cannot reach this row's search.
                                        arItemName = ""

                                        Dim qbItemList As List(Of Intuit.Ipp.Data.Item)
                                        Dim qbItemSearch As Intuit.Ipp.Data.Item
                                        ' The item is found in two steps. The cross-reference
                                        ' gives an item id, the id gives the full name, and the
                                        ' full name gives the item used on the line. Anything
                                        ' other than exactly one match by full name, or an error,
                                        ' stops the invoice.
                                        Dim itemXref As AppClassHelper.ProductXref = entity.ProductXref.Find(Function(x) x.BlazeValue = item.ProductCategory)
                                        If itemXref IsNot Nothing Then
                                            ' qbItemName holds an item id, which is looked up by
                                            ' Id to get the item's full name.
                                            qbItemName = itemXref.QBItemListID
                                            qbItemList = New List(Of Intuit.Ipp.Data.Item)
                                            qbItemSearch = New Intuit.Ipp.Data.Item()
                                            Try
                                                If Not String.IsNullOrEmpty(_authTicketInfo.realmId) Then
                                                    Dim queryitem As String
                                                    queryitem = "SELECT * FROM Item WHERE Id = '" & Replace(qbItemName, "'", "\'") & "'"
                                                    qbItemList = _qBOnlineHelper.GetList(Of Intuit.Ipp.Data.Item)(queryitem, _authTicketInfo, "Item")

                                                    If qbItemList.Count = 1 Then
                                                        arItemName = qbItemList(0).FullyQualifiedName
                                                    End If
                                                End If
                                            Catch ex As Exception
                                                ' Item is not found.  Yet.
                                            End Try
                                        End If

                                        ' Apostrophes in the full name are escaped with a
                                        ' backslash before the name goes into the quoted query
                                        ' value.
                                        If arItemName.Contains("'") Then
                                            arItemName = arItemName.Replace("'", "\'")
                                        End If
                                        qbItemList = New List(Of Intuit.Ipp.Data.Item)
                                        qbItemSearch = New Intuit.Ipp.Data.Item()
                                        Try
                                            If Not String.IsNullOrEmpty(_authTicketInfo.realmId) Then
                                                Dim queryitem2 As String
                                                queryitem2 = "SELECT * FROM Item WHERE FullyQualifiedName = '" & arItemName & "'"
                                                qbItemList = _qBOnlineHelper.GetList(Of Intuit.Ipp.Data.Item)(queryitem2, _authTicketInfo, "Item")

                                                If qbItemList.Count = 1 Then
                                                    ' qbItemSearch.Id becomes the item on this row's
                                                    ' line. On any other result it stays a blank Item.
                                                    qbItemSearch = qbItemList(0)
                                                Else
                                                    salesReceiptAdded = False
                                                    invoiceCreated = False
                                                    LogEntry(logFile, entity.EntityName & " Invoice for " & receiptProcessDate.ToShortDateString, True)
                                                    LogEntry(logFile, "Blaze Product Type '" & item.ProductCategory & "' is not mapped to a QuickBooks Item.", True)
                                                End If
                                            End If
                                        Catch ex As Exception
                                            ' An exception in the full-name search also blocks the
                                            ' invoice. A failure in the id lookup above, by
                                            ' contrast, only leaves the name empty.
                                            salesReceiptAdded = False
                                            invoiceCreated = False
                                            LogEntry(logFile, entity.EntityName & " Invoice for " & receiptProcessDate.ToShortDateString, True)
                                            LogEntry(logFile, "Blaze Product Type '" & item.ProductCategory & "' is not mapped to a QuickBooks Item.", True)
                                            ' Item is not found.  Yet.
                                        End Try
                                        ' itemIndex is set only at method level. Line numbering
                                        ' keeps rising across days within one call.
                                        itemIndex += 1

                                        ' With ShowDiscount on, the spread cart discount comes off
                                        ' each line. Without it, the discount is posted on its own
                                        ' lines below. Decimal Math.Round rounds half to even, so
                                        ' 12.345 becomes 12.34.
                                        If entity.ShowDiscount Then
                                            ' For example, a Total of 100.00 with a
                                            ' LineCartDiscount of 8.00 posts 92.00.
                                            qbLineItem = CreateTxnSalesItemLine(qbItemSearch.Id, Math.Round(item.Total - item.LineCartDiscount, 2), customerRef.Value, itemIndex, "")
                                        Else
                                            qbLineItem = CreateTxnSalesItemLine(qbItemSearch.Id, Math.Round(item.Total, 2), customerRef.Value, itemIndex, "")
                                        End If

                                        ' Lines that come to zero are not posted and add nothing
                                        ' to the totals.
                                        If qbLineItem.Amount <> 0.0 Then
                                            qbLineList.Add(qbLineItem)
                                            cogsTotal = cogsTotal + qbLineItem.Amount
                                            receiptTotal = receiptTotal + qbLineItem.Amount
                                            localRetailTotal = localRetailTotal + qbLineItem.Amount

                                            If (appSettings.TrxLogging = True) Then
                                                Dim logHeader As String = "Date,Entity,Prod Cat,Amount"
                                                Dim detailsString As String
                                                detailsString = receiptProcessDate.ToShortDateString & ", " & entity.EntityName & "," & item.ProductCategory & "," & qbLineItem.Amount.ToString
                                                CommonMethod.TransactionLogEntry(TransLogFile, logHeader, detailsString)
                                            End If
                                        End If

                                    Next

                                    ' One unmapped category blocks the whole day's invoice. In
                                    ' hidden mode the day is marked failed without a prompt.
                                    If Not salesReceiptAdded Then
                                        ' Do not create a Sales Receipt if one of the items is not found
                                        LogEntry(logFile, entity.EntityName & " Invoice for " & receiptProcessDate.ToShortDateString, False)
                                        LogEntry(logFile, "Invoice was not created", False)
                                        If hideGUI Then
                                            invoiceCreated = False
                                        Else
                                            Dim resultRep As DialogResult = MessageBox.Show("The Invoice was not created. Do you want to abort?", "Invoice Not Created", MessageBoxButtons.YesNo)
                                            If resultRep = Windows.Forms.DialogResult.Yes Then
                                                abortProcess = True
                                            Else
                                                invoiceCreated = False
                                            End If
                                        End If
                                    Else

                                        ' The last customer-type group gets its subtotal here
                                        ' because no further type change triggers it. A Total
                                        ' Sales subtotal follows when there is any line.
                                        If qbLineList.Count > 0 And Not String.IsNullOrEmpty(customerType) Then
                                            itemIndex += 1
                                            qbLineItem = CreateTxnSubtotalLine(itemIndex, localRetailTotal, customerType)
                                            qbLineList.Add(qbLineItem)
                                        End If

                                        If qbLineList.Count > 0 Then
                                            itemIndex += 1
                                            ' At this point receiptTotal holds only the category
                                            ' lines. Discounts, fees and taxes are added after the
                                            ' Total Sales subtotal, so they do not appear in it.
                                            qbLineItem = CreateTxnSubtotalLine(itemIndex, receiptTotal, "Total Sales")
                                            qbLineList.Add(qbLineItem)

                                        End If

                                    End If

                                    Dim itemsPrompted As Boolean = Not salesReceiptAdded
                                    ' Tips need a mapped tips item, or the invoice is not added.
                                    If Not tipTotal = 0 Then
                                        ' Or evaluates both sides. In Visual Basic, comparing a
                                        ' string that is Nothing with "" gives True, so the second
                                        ' test also covers the case of Nothing.
                                        If ((IsNothing(entity.QbTipsItemID)) Or (entity.QbTipsItemID = "")) Then
                                            salesReceiptAdded = False
                                            invoiceCreated = False
                                            LogEntry(logFile, entity.EntityName & " Invoice for " & receiptProcessDate.ToShortDateString, True)
                                            LogEntry(logFile, "There are Tips and the Tips item is not mapped", True)
                                            If Not hideGUI Then System.Windows.Forms.MessageBox.Show("There are Tips and the Tips item is not mapped")
                                        End If
                                    End If

                                    ' A non-zero delivery discount total needs a mapped delivery
                                    ' discount item, or the invoice is not added.
                                    If Not deliveryDiscountTotal = 0 Then
                                        If ((IsNothing(entity.QbDeliveryDiscountItemID)) Or (entity.QbDeliveryDiscountItemID = "")) Then
                                            salesReceiptAdded = False
                                            invoiceCreated = False
                                            LogEntry(logFile, entity.EntityName & " Invoice for " & receiptProcessDate.ToShortDateString, True)
                                            LogEntry(logFile, "There are Delivery Fees and the Delivery Fees item is not mapped", True)
                                            If Not hideGUI Then System.Windows.Forms.MessageBox.Show("There are Delivery Fees and the Delivery Fees item is not mapped")
                                        End If
                                    End If

                                    ' Reached when an item, a tip mapping or a delivery discount
                                    ' mapping failed. An item failure was prompted for above, so
                                    ' only the others prompt here. Answering No marks the day
                                    ' failed and continues with the next day.
                                    If salesReceiptAdded = False Then
                                        ' Do not create a Sales Receipt if one of the items is not found
                                        If Not itemsPrompted Then
                                            LogEntry(logFile, entity.EntityName & " Invoice for " & receiptProcessDate.ToShortDateString, False)
                                            LogEntry(logFile, "Invoice was not created", False)
                                            If hideGUI Then
                                                invoiceCreated = False
                                            Else
                                                Dim resultRep As DialogResult = MessageBox.Show("The Invoice was not created. Do you want to abort?", "Invoice Not Created", MessageBoxButtons.YesNo)
                                                If resultRep = Windows.Forms.DialogResult.Yes Then
                                                    abortProcess = True
                                                Else
                                                    invoiceCreated = False
                                                End If
                                            End If
                                        End If
                                    Else

                                        ' Discount totals are positive sums, so each is posted
                                        ' negated on the discount item. For example, 12.345 posts
                                        ' as -12.34 because of half-to-even rounding.
                                        If discountTotal <> 0.0 Then

                                            ' Each fixed line starts from the transaction-level
                                            ' class, so group classes from the category lines
                                            ' never reach discount, fee, tax or adjustment lines.
                                            qbClassInvoiceSearch = ""
                                            customerRef = New Intuit.Ipp.Data.ReferenceType()
                                            customerRef.Value = qbClassTxnLevel

                                            itemIndex += 1
                                            qbLineItem = CreateTxnSalesItemLine(entity.QBDiscountItemID, Math.Round((-1 * discountTotal), 2), customerRef.Value, itemIndex, " Discounts")
                                            qbLineList.Add(qbLineItem)
                                            ' cogsTotal and receiptTotal both take the line
                                            ' amount, so the balancing line at the end also covers
                                            ' discounts.
                                            cogsTotal = cogsTotal + qbLineItem.Amount
                                            receiptTotal = receiptTotal + qbLineItem.Amount

                                            If (appSettings.TrxLogging = True) Then
                                                Dim logHeader As String = "Date,Entity,Prod Cat,Amount"
                                                Dim detailsString As String
                                                detailsString = receiptProcessDate.ToShortDateString & ", " & entity.EntityName & ",Discounts," & qbLineItem.Amount.ToString
                                                CommonMethod.TransactionLogEntry(TransLogFile, logHeader, detailsString)
                                            End If
                                        End If

                                        If discountAdultTotal <> 0.0 Then

                                            qbClassInvoiceSearch = ""
                                            customerRef = New Intuit.Ipp.Data.ReferenceType()
                                            customerRef.Value = qbClassTxnLevel

                                            itemIndex += 1
                                            qbLineItem = CreateTxnSalesItemLine(entity.QBDiscountItemID, Math.Round((-1 * discountAdultTotal), 2), customerRef.Value, itemIndex, " Discounts Adult Use")
                                            qbLineList.Add(qbLineItem)
                                            cogsTotal = cogsTotal + qbLineItem.Amount
                                            receiptTotal = receiptTotal + qbLineItem.Amount

                                            If (appSettings.TrxLogging = True) Then
                                                Dim logHeader As String = "Date,Entity,Prod Cat,Amount"
                                                Dim detailsString As String
                                                detailsString = receiptProcessDate.ToShortDateString & ", " & entity.EntityName & ",Discounts Adult Use," & qbLineItem.Amount.ToString
                                                CommonMethod.TransactionLogEntry(TransLogFile, logHeader, detailsString)
                                            End If
                                        End If

                                        If discountMedicalTotal <> 0.0 Then

                                            qbClassInvoiceSearch = ""
                                            customerRef = New Intuit.Ipp.Data.ReferenceType()
                                            customerRef.Value = qbClassTxnLevel

                                            itemIndex += 1
                                            qbLineItem = CreateTxnSalesItemLine(entity.QBDiscountItemID, Math.Round((-1 * discountMedicalTotal), 2), customerRef.Value, itemIndex, " Discounts Medical Use")
                                            qbLineList.Add(qbLineItem)
                                            cogsTotal = cogsTotal + qbLineItem.Amount
                                            receiptTotal = receiptTotal + qbLineItem.Amount

                                            If (appSettings.TrxLogging = True) Then
                                                Dim logHeader As String = "Date,Entity,Prod Cat,Amount"
                                                Dim detailsString As String
                                                detailsString = receiptProcessDate.ToShortDateString & ", " & entity.EntityName & ",Discounts Medical Use," & qbLineItem.Amount.ToString
                                                CommonMethod.TransactionLogEntry(TransLogFile, logHeader, detailsString)
                                            End If
                                        End If

                                        If discountMed3rdTotal <> 0.0 Then

                                            qbClassInvoiceSearch = ""
                                            customerRef = New Intuit.Ipp.Data.ReferenceType()
                                            customerRef.Value = qbClassTxnLevel

                                            itemIndex += 1
                                            qbLineItem = CreateTxnSalesItemLine(entity.QBDiscountItemID, Math.Round((-1 * discountMed3rdTotal), 2), customerRef.Value, itemIndex, " Discounts Med 3rd Party")
                                            qbLineList.Add(qbLineItem)
                                            cogsTotal = cogsTotal + qbLineItem.Amount
                                            receiptTotal = receiptTotal + qbLineItem.Amount

                                            If (appSettings.TrxLogging = True) Then
                                                Dim logHeader As String = "Date,Entity,Prod Cat,Amount"
                                                Dim detailsString As String
                                                detailsString = receiptProcessDate.ToShortDateString & ", " & entity.EntityName & ",Discounts Med 3rd Party," & qbLineItem.Amount.ToString
                                                CommonMethod.TransactionLogEntry(TransLogFile, logHeader, detailsString)
                                            End If
                                        End If

                                        If deliveryFeeTotal <> 0.0 Then

                                            qbClassInvoiceSearch = ""
                                            customerRef = New Intuit.Ipp.Data.ReferenceType()
                                            customerRef.Value = qbClassTxnLevel

                                            itemIndex += 1
                                            ' Delivery fees post as positive amounts and raise the
                                            ' invoice. For example, three deliveries of 5 give a
                                            ' line of 15.00.
                                            qbLineItem = CreateTxnSalesItemLine(entity.QBDeliveryFeesItemID, Math.Round((deliveryFeeTotal), 2), customerRef.Value, itemIndex, " Delivery Fee")
                                            qbLineList.Add(qbLineItem)
                                            cogsTotal = cogsTotal + qbLineItem.Amount
                                            receiptTotal = receiptTotal + qbLineItem.Amount

                                            If (appSettings.TrxLogging = True) Then
                                                Dim logHeader As String = "Date,Entity,Prod Cat,Amount"
                                                Dim detailsString As String
                                                detailsString = receiptProcessDate.ToShortDateString & ", " & entity.EntityName & ",Delivery Fees," & qbLineItem.Amount.ToString
                                                CommonMethod.TransactionLogEntry(TransLogFile, logHeader, detailsString)
                                            End If

                                        End If

                                        If deliveryDiscountTotal <> 0.0 Then

                                            qbClassInvoiceSearch = ""
                                            customerRef = New Intuit.Ipp.Data.ReferenceType()
                                            customerRef.Value = qbClassTxnLevel

                                            itemIndex += 1
                                            ' The delivery discount is negated here so it reduces
                                            ' the invoice. After this line deliveryDiscountTotal
                                            ' holds the negative amount.
                                            deliveryDiscountTotal = deliveryDiscountTotal * -1
                                            ' For example, a delivery discount total of 4 posts as
                                            ' -4.00.
                                            qbLineItem = CreateTxnSalesItemLine(entity.QbDeliveryDiscountItemID, Math.Round(deliveryDiscountTotal, 2), customerRef.Value, itemIndex, " Delivery Discount")
                                            qbLineList.Add(qbLineItem)
                                            cogsTotal = cogsTotal + qbLineItem.Amount
                                            receiptTotal = receiptTotal + qbLineItem.Amount
                                            If (appSettings.TrxLogging = True) Then
                                                Dim logHeader As String = "Date,Entity,Prod Cat,Amount"
                                                Dim detailsString As String
                                                detailsString = receiptProcessDate.ToShortDateString & ", " & entity.EntityName & ",Delivery Discount," & qbLineItem.Amount.ToString
                                                CommonMethod.TransactionLogEntry(TransLogFile, logHeader, detailsString)
                                            End If
                                        End If

                                        If cardFeeTotal <> 0.0 Then

                                            qbClassInvoiceSearch = ""
                                            customerRef = New Intuit.Ipp.Data.ReferenceType()
                                            customerRef.Value = qbClassTxnLevel

                                            itemIndex += 1
                                            qbLineItem = CreateTxnSalesItemLine(entity.QBCardFeesItemID, Math.Round((cardFeeTotal), 2), customerRef.Value, itemIndex, " Card Fee")
                                            qbLineList.Add(qbLineItem)
                                            cogsTotal = cogsTotal + qbLineItem.Amount
                                            receiptTotal = receiptTotal + qbLineItem.Amount


                                            If (appSettings.TrxLogging = True) Then
                                                Dim logHeader As String = "Date,Entity,Prod Cat,Amount"
                                                Dim detailsString As String
                                                detailsString = receiptProcessDate.ToShortDateString & ", " & entity.EntityName & ",Card Fee," & qbLineItem.Amount.ToString
                                                CommonMethod.TransactionLogEntry(TransLogFile, logHeader, detailsString)
                                            End If
                                        End If

                                        If tipTotal <> 0.0 Then
                                            qbClassInvoiceSearch = ""
                                            customerRef = New Intuit.Ipp.Data.ReferenceType()
                                            customerRef.Value = qbClassTxnLevel

                                            itemIndex += 1
                                            qbLineItem = CreateTxnSalesItemLine(entity.QbTipsItemID, Math.Round(tipTotal, 2), customerRef.Value, itemIndex, " Tips")

                                            qbLineList.Add(qbLineItem)
                                            cogsTotal = cogsTotal + qbLineItem.Amount
                                            receiptTotal = receiptTotal + qbLineItem.Amount

                                            If (appSettings.TrxLogging = True) Then
                                                Dim logHeader As String = "Date,Entity,Prod Cat,Amount"
                                                Dim detailsString As String
                                                detailsString = receiptProcessDate.ToShortDateString & ", " & entity.EntityName & ",Tips," & qbLineItem.Amount.ToString
                                                CommonMethod.TransactionLogEntry(TransLogFile, logHeader, detailsString)
                                            End If
                                        End If

                                        ' The Refund line is posted only when returns are shown
                                        ' separately. returnTotal is negated so refunds lower the
                                        ' invoice.
                                        If bShowReturn And returnTotal <> 0 Then
                                            qbClassInvoiceSearch = ""
                                            customerRef = New Intuit.Ipp.Data.ReferenceType()
                                            customerRef.Value = qbClassTxnLevel

                                            itemIndex += 1
                                            ' For example, a returnTotal of 30.00 posts a Refund
                                            ' line of -30.00.
                                            qbLineItem = CreateTxnSalesItemLine(entity.QBReturnItemID, Math.Round(returnTotal * -1, 2), customerRef.Value, itemIndex, " Refund")

                                            qbLineList.Add(qbLineItem)
                                            cogsTotal = cogsTotal + qbLineItem.Amount
                                            receiptTotal = receiptTotal + qbLineItem.Amount

                                            If (appSettings.TrxLogging = True) Then
                                                Dim logHeader As String = "Date,Entity,Prod Cat,Amount"
                                                Dim detailsString As String
                                                detailsString = receiptProcessDate.ToShortDateString & ", " & entity.EntityName & ",Returns," & qbLineItem.Amount.ToString
                                                CommonMethod.TransactionLogEntry(TransLogFile, logHeader, detailsString)
                                            End If
                                        End If

                                        If adjustmentTotal <> 0 Then

                                            qbClassInvoiceSearch = ""
                                            customerRef = New Intuit.Ipp.Data.ReferenceType()
                                            customerRef.Value = qbClassTxnLevel

                                            itemIndex += 1
                                            ' The adjustment posts with the sign it was summed
                                            ' with, so a negative cart adjustment lowers the
                                            ' invoice.
                                            qbLineItem = CreateTxnSalesItemLine(entity.QbAdjItemID, Math.Round(adjustmentTotal, 2), customerRef.Value, itemIndex, "Adjustment")

                                            qbLineList.Add(qbLineItem)
                                            cogsTotal = cogsTotal + qbLineItem.Amount
                                            receiptTotal = receiptTotal + qbLineItem.Amount

                                            If (appSettings.TrxLogging = True) Then
                                                Dim logHeader As String = "Date,Entity,Prod Cat,Amount"
                                                Dim detailsString As String
                                                detailsString = receiptProcessDate.ToShortDateString & ", " & entity.EntityName & ",Adjustment Amount," & qbLineItem.Amount.ToString
                                                CommonMethod.TransactionLogEntry(TransLogFile, logHeader, detailsString)
                                            End If

                                        End If

                                        If Not blazeTaxList Is Nothing Then
                                            If blazeTaxList.Count > 0 Then

                                                For Each blazeTax As BlazeAPI.ReceiptTaxData In blazeTaxList

                                                    Dim blazeInclude As AppClassHelper.BlazeXref
                                                    ' The lookup key is the tax type text set while
                                                    ' transactions were read, such as "City" or "AL
                                                    ' Excise".
                                                    blazeInclude = entity.TaxItemXref.Find(Function(x) x.BlazeValue = blazeTax.TaxType)

                                                    ' A tax type must be mapped, marked Include and come
                                                    ' to a non-zero cents value to be posted. The Else
                                                    ' branch sets IncludeItem False, which keeps the
                                                    ' invoice from being added.
                                                    If blazeInclude IsNot Nothing AndAlso blazeInclude.Include = True And CType(blazeTax.TaxAmount.ToString("F2"), Decimal) <> 0.0 Then

                                                        ' The amount is rounded half to even before it is
                                                        ' passed, so 3.125 becomes 3.12.
                                                        AddTaxLine(entity.TaxItemXref, entity, blazeTax.TaxType, invoice.TxnDate,
                                                               Math.Round(blazeTax.TaxAmount, 2), receiptTotal, cogsTotal, qbLineList,
                                                               qbClassTxnLevel, itemIndex, receiptProcessDate)

                                                        If (appSettings.TrxLogging = True) Then
                                                            Dim logHeader As String = "Date,Entity,Prod Cat,Amount"
                                                            Dim detailsString As String
                                                            detailsString = receiptProcessDate.ToShortDateString & ", " &
                                                                            entity.EntityName & "," &
                                                                            blazeTax.TaxType & "," &
                                                                            blazeTax.TaxAmount.ToString
                                                            CommonMethod.TransactionLogEntry(TransLogFile, logHeader, detailsString)
                                                        End If
                                                    Else
                                                        ' IncludeItem set to False stops the add below, but
                                                        ' the remaining tax types are still checked, so each
                                                        ' unmapped type is reported.
                                                        IncludeItem = False

                                                        If Not hideGUI Then MessageBox.Show("Invoice not created.  Tax Item not setup for: " & blazeTax.TaxType)
                                                        LogEntry(logFile, "Invoice not created.  Tax Item not setup for: " & blazeTax.TaxType, True)
                                                    End If
                                                Next

                                            End If

                                        End If

                                        ' Round-up is posted only when the entity shows it.
                                        ' roundTotal was only summed under the same setting.
                                        If roundTotal <> 0.0 And bShowRoundUp = True Then

                                            qbClassInvoiceSearch = ""
                                            customerRef = New Intuit.Ipp.Data.ReferenceType()
                                            customerRef.Value = qbClassTxnLevel

                                            itemIndex += 1
                                            qbLineItem = CreateTxnSalesItemLine(entity.QbRoundUpItemID, Math.Round(roundTotal, 2), customerRef.Value, itemIndex, " Round Up")
                                            qbLineList.Add(qbLineItem)
                                            cogsTotal = cogsTotal + qbLineItem.Amount
                                            receiptTotal = receiptTotal + qbLineItem.Amount

                                            If (appSettings.TrxLogging = True) Then
                                                Dim logHeader As String = "Date,Entity,Prod Cat,Amount"
                                                Dim detailsString As String
                                                detailsString = receiptProcessDate.ToShortDateString & ", " & entity.EntityName & ",Round," & qbLineItem.Amount.ToString
                                                CommonMethod.TransactionLogEntry(TransLogFile, logHeader, detailsString)

                                            End If

                                        End If

                                        ' Adjust Total Sales for CashBack.

                                        Dim cashBackOffsetTotal As Double = blazePaymentsList.Where(Function(Pmt) Pmt.DepositBreak = "1" Or Pmt.DepositBreak = "0").Select(Function(Pmt) Pmt.CashBack).Sum

                                        ' Cash back is summed per deposit break: breaks "0" and
                                        ' "1" above, break "2" here. These sums are taken off the
                                        ' matching cash payment.
                                        Dim cashBackHourOffsetTotal As Double = blazePaymentsList.Where(Function(Pmt) Pmt.DepositBreak = "2").Select(Function(Pmt) Pmt.CashBack).Sum

                                        ' Find returns only the first Cash entry. If cash payments
                                        ' were split across deposit breaks, the other Cash entry
                                        ' stays in the list as a separate row.
                                        Dim existingCash As BlazeAPI.ReceiptPaymentData = (blazePaymentsList.Find(Function(p) p.PaymentOption = "Cash"))

                                        ' cashAdd tells the loop below, and the payment posting
                                        ' after the add, that the Cash row was made here rather
                                        ' than taken from the transactions.
                                        Dim cashAdd As Boolean = False

                                        ' With no cash payment at all, a Cash entry is created so
                                        ' that change and cash back still get offset. For example,
                                        ' change 5 and cash back 20 give a received amount of -25.
                                        ' The negative-payment step below then posts a +25 line
                                        ' for it.
                                        If existingCash Is Nothing Then
                                            Dim newCash As BlazeAPI.ReceiptPaymentData = New BlazeAPI.ReceiptPaymentData
                                            newCash.PaymentOption = "Cash"
                                            newCash.PaymentReceived = (cashPaymentTotal + cashBackOffsetTotal) * -1
                                            newCash.PaymentAmount = 0.0
                                            newCash.ChangeDue = 0.0
                                            newCash.CashBack = 0.0
                                            blazePaymentsList.Add(newCash)
                                            cashAdd = True
                                        End If


                                        For Each payment As BlazeAPI.ReceiptPaymentData In blazePaymentsList

                                            If payment.PaymentOption = "Cash" Then
                                                If cashAdd = True Then
                                                    ' A Cash row made above already has the offsets
                                                    ' folded in, so its received amount is added
                                                    ' unchanged.
                                                    cashPayment = cashPayment + payment.PaymentReceived
                                                Else
                                                    ' An existing cash payment is reduced by the change
                                                    ' and cash back of its own deposit break. For
                                                    ' example, 100 received with 15 change gives 85.
                                                    If payment.DepositBreak = "1" Or payment.DepositBreak = "0" Then
                                                        cashPayment = cashPayment + (payment.PaymentReceived - (cashPaymentTotal + cashBackOffsetTotal))
                                                    Else
                                                        cashPayment = cashPayment + (payment.PaymentReceived - (cashPaymentTotal2 + cashBackHourOffsetTotal))
                                                    End If
                                                End If
                                            ElseIf payment.PaymentOption = "Store Credit" And payment.PaymentReceived > 0.0 Then
                                                ' A positive store credit payment is counted against
                                                ' the cash total instead of adding to it.
                                                cashPayment = cashPayment + (payment.PaymentReceived * -1)
                                            Else
                                                cashPayment = cashPayment + payment.PaymentReceived
                                            End If

                                            ' intercept credit payments
                                            If payment.PaymentReceived < 0.0 Then

                                                ' Each negative payment is posted as a positive line
                                                ' to the payment type's offset item, so the invoice
                                                ' still balances. These lines are not added to
                                                ' receiptTotal or cogsTotal.
                                                Dim blazeInclude As AppClassHelper.PaymentXref
                                                blazeInclude = entity.PaymentItemXref.Find(Function(x) x.BlazeValue = payment.PaymentOption)

                                                ' An unmapped negative payment type is only logged
                                                ' here, and no balancing line is added for it.
                                                If blazeInclude Is Nothing Then
                                                    msg = "Blaze Payment Type '" & payment.PaymentOption & "' is not mapped. Update Settings and reprocess Invoices/Payments"
                                                    LogEntry(logFile, msg, False)
                                                Else
                                                    postItem = blazeInclude.QBPaymentOffsetListID

                                                    qbClassInvoiceSearch = ""
                                                    customerRef = New Intuit.Ipp.Data.ReferenceType()
                                                    customerRef.Value = qbClassTxnLevel

                                                    itemIndex += 1
                                                    qbLineItem = CreateTxnSalesItemLine(postItem, -payment.PaymentReceived, customerRef.Value, itemIndex, "Adjustment for negative ")
                                                    qbLineList.Add(qbLineItem)
                                                End If
                                            End If
                                        Next

                                        ' Offset Cash Payment Total by Cash payments, if any
                                        If cashPayment > 0 Then
                                            ' Only a positive net payment total reduces the
                                            ' running totals.
                                            cogsTotal = cogsTotal - cashPayment
                                            receiptTotal = receiptTotal - cashPayment
                                        End If


                                        ' Offset the total by value of the Cash Payment Total
                                        ' Post the offset to the Total Sales Offset Balance Account
                                        If Not cogsTotal = 0 Then
                                            ' The Count test keeps the adjustment off an invoice
                                            ' that has no lines.
                                            If qbLineList.Count > 0 Then

                                                itemIndex += 1

                                                itemLabel = "Total Sales Adjustment"

                                                ' The adjustment line is the negative of what
                                                ' remains. For example, lines summing 500.00 with
                                                ' 480.00 paid leave 20.00, so -20.00 is posted and
                                                ' the remainder becomes 0.
                                                qbLineItem = CreateTxnSalesItemLine(entity.QBTotalSalesOffsetItemID, -cogsTotal, qbClassTxnLevel, itemIndex, itemLabel)

                                                Dim myAmount As Decimal = Math.Round(qbLineItem.Amount, 2)

                                                If Not myAmount = 0 Then
                                                    qbLineList.Add(qbLineItem)
                                                    If (appSettings.TrxLogging = True) Then
                                                        Dim logHeader As String = "Date,Entity,Prod Cat,Amount"
                                                        Dim detailsString As String
                                                        detailsString = receiptProcessDate.ToShortDateString & ", " & entity.EntityName & ",Total Sales Adjustment," & qbLineItem.Amount.ToString
                                                        CommonMethod.TransactionLogEntry(TransLogFile, logHeader, detailsString)
                                                    End If
                                                End If
                                                ' Totals are updated even when the adjustment rounds
                                                ' to zero cents and is not added to the invoice.
                                                receiptTotal = receiptTotal + qbLineItem.Amount
                                                cogsTotal = cogsTotal + qbLineItem.Amount

                                            End If

                                        End If


                                        ' invoice.Line is set before the negative test. The test
                                        ' compares receiptTotal, after all offsets, with
                                        ' cashPayment.
                                        invoice.Line = qbLineList.ToArray

                                        ' Do not create a negative Sales Receipt in Quickbooks.
                                        ' Only submit the positive transaction.
                                        If receiptTotal < 0 AndAlso receiptTotal < cashPayment Then
                                            ' A negative invoice total that is also below the
                                            ' payments is not posted. In hidden mode the day is
                                            ' marked failed.
                                            LogEntry(logFile, entity.EntityName & " Invoice for " & receiptProcessDate.ToShortDateString, False)
                                            LogEntry(logFile, "Payment total of " & cashPayment.ToString("C2") & " exceeds receipt total of " & receiptTotal.ToString("C2") & " and receipt total is negative. Sales Receipt is not created.", True)
                                            If hideGUI Then
                                                invoiceCreated = False
                                            Else
                                                Dim resultRep As DialogResult = MessageBox.Show("Payment total of " & cashPayment.ToString("C2") & " exceeds Invoice total of " & receiptTotal.ToString("C2") & " and receipt total is negative. Sales Receipt is not created for " & entity.EntityName & " for " & receiptProcessDate.ToShortDateString & " Do you want to abort?", "Sales Receipt Not Created", MessageBoxButtons.YesNo)
                                                If resultRep = Windows.Forms.DialogResult.Yes Then
                                                    abortProcess = True
                                                Else
                                                    invoiceCreated = False
                                                End If
                                            End If
                                        Else
                                            ' Add Sales Receipt only if there are positive line items listed above
                                            If invoice.Line.Count > 0 AndAlso IncludeItem Then
                                                ' The invoice is added only when it has lines and no
                                                ' payment type or tax type was missing.
                                                Try
                                                    Try
                                                        If String.IsNullOrEmpty(_authTicketInfo.realmId) = False Then
                                                            ' The returned invoice replaces the local one, so
                                                            ' invoice.Id, DocNumber and TotalAmt below come from
                                                            ' QuickBooks.
                                                            invoice = _qBOnlineHelper.Add(Of Intuit.Ipp.Data.Invoice)((_authTicketInfo), invoice)
                                                            ' An empty Id after the add is treated as a failed
                                                            ' add. It is recorded in both the summary and the
                                                            ' error list.
                                                            If String.IsNullOrEmpty(invoice.Id) Then
                                                                msg = "Unkown issue from Intuit API while adding the Invoice. Invoice ws not created. Skipping to next processing date."
                                                                summaryList.Add(entity.EntityName, entity.ShopKey,
                                                                                    "Invoice/Payments", receiptProcessDate, msg)
                                                                summaryErrorList.Add(entity.EntityName, entity.ShopKey,
                                                                                    "Invoice/Payments", receiptProcessDate, msg)
                                                                LogEntry(logFile, msg, False)
                                                                LogEntry(logFile, msg, True)
                                                                ' Continue While skips the date increment at the
                                                                ' bottom of the day loop, so the date has to move
                                                                ' forward here. Without it the same day would be
                                                                ' fetched and posted again forever. This path also
                                                                ' skips the payments, the COGS journal, the
                                                                ' last-processed update and the abort check for this
                                                                ' day.
                                                                invoiceCreated = False
                                                                receiptProcessDate = receiptProcessDate.AddDays(1)
                                                                Continue While
                                                            Else
                                                                ' TotalAmt is shown as currency in the current
                                                                ' culture, for example "$1,234.50" in a US culture.
                                                                msg = "Invoice Added. Invoice amount " + CType(invoice.TotalAmt, Decimal).ToString("C2")
                                                                summaryList.Add(entity.EntityName, entity.ShopKey,
                                                                                    "Invoice/Payments", receiptProcessDate, msg)
                                                                LogEntry(logFile, msg, False)
                                                            End If
                                                        End If
                                                    Catch ex As Exception
                                                        msg = "There was an Error accessing QuickBooks Online While adding the Invoice" & vbLf & vbLf & ex.Message
                                                        If Not ex.InnerException Is Nothing Then
                                                            If Not String.IsNullOrEmpty(ex.InnerException.Message) Then
                                                                msg &= vbLf & vbLf & "Inner Exception " & ex.InnerException.Message
                                                            End If
                                                        End If
                                                        If hideGUI Then
                                                            LogEntry(logFile, msg, True)
                                                        Else
                                                            System.Windows.Forms.MessageBox.Show(msg, "File Selection", MessageBoxButtons.OK)
                                                        End If
                                                        ' Same skip as above, taken when adding the invoice
                                                        ' throws. The date must be advanced here because
                                                        ' Continue While bypasses the increment at the end
                                                        ' of the loop. No payments, credit memos or journal
                                                        ' entry are posted for this day.
                                                        invoiceCreated = False
                                                        receiptProcessDate = receiptProcessDate.AddDays(1)
                                                        Continue While
                                                    End Try

                                                    ' Payments are posted only after the invoice exists,
                                                    ' because each one refers to the new invoice Id.
                                                    If blazePaymentsList IsNot Nothing AndAlso blazePaymentsList.Count > 0 Then

                                                        For Each payment As BlazeAPI.ReceiptPaymentData In blazePaymentsList

                                                            Dim foundPaymentMethod As AppClassHelper.PaymentXref = entity.PaymentItemXref.Find(Function(x) x.BlazeValue = payment.PaymentOption)

                                                            If foundPaymentMethod Is Nothing Then
                                                                IncludeItem = False
                                                                LogEntry(logFile, "Payment Method: " & payment.PaymentOption & " Not setup.  " &
                                                                        "Invoice Not created for " & receiptProcessDate.ToShortDateString, True)
                                                                If hideGUI Then
                                                                    invoiceCreated = False
                                                                Else
                                                                    Dim resultRep As DialogResult = MessageBox.Show("Payment Method: " & payment.PaymentOption &
                                                                                        " Not setup.  Invoice Not created for " & receiptProcessDate.ToShortDateString & " Do you want to abort?", "Sales Receipt Not Created", MessageBoxButtons.YesNo)
                                                                    If resultRep = Windows.Forms.DialogResult.Yes Then
                                                                        abortProcess = True
                                                                    Else
                                                                        invoiceCreated = False
                                                                    End If
                                                                End If
                                                            Else

                                                                Dim paymentAmount As Decimal = New Decimal()
                                                                ' The cash amount applied is reduced by the change
                                                                ' and cash back of its deposit break, the same rule
                                                                ' used for cashPayment above. Every amount goes
                                                                ' through a two-decimal string first.
                                                                If payment.PaymentOption = "Cash" Then
                                                                    If cashAdd = True Then
                                                                        ' A Cash row made here already carries the negated
                                                                        ' offsets, so its received amount is used without
                                                                        ' further reduction.
                                                                        paymentAmount = CDec(payment.PaymentReceived.ToString("F2"))
                                                                    Else
                                                                        If payment.DepositBreak = "1" Or payment.DepositBreak = "0" Then
                                                                            ' For example, 100.00 received with 15.00 change and
                                                                            ' 20.00 cash back in break "1" applies 65.00.
                                                                            paymentAmount = CDec(payment.PaymentReceived.ToString("F2")) - (CDec(cashPaymentTotal.ToString("F2")) + CDec(cashBackOffsetTotal.ToString("F2")))
                                                                        Else
                                                                            paymentAmount = CDec(payment.PaymentReceived.ToString("F2")) - (CDec(cashPaymentTotal2.ToString("F2")) + CDec(cashBackHourOffsetTotal.ToString("F2")))
                                                                        End If

                                                                    End If
                                                                Else

                                                                    paymentAmount = CDec(payment.PaymentReceived.ToString("F2"))

                                                                End If

                                                                Dim addCreditMemo As Boolean = False
                                                                ' A credit memo follows every payment whose applied
                                                                ' amount is non-zero, except gift card payments.
                                                                If paymentAmount <> 0 Then
                                                                    addCreditMemo = True

                                                                End If

                                                                If payment.PaymentOption = "GiftCard" Then
                                                                    addCreditMemo = False
                                                                End If

                                                                ' The payment line is gated on the amount received,
                                                                ' not on the reduced cash amount.
                                                                If CDec(payment.PaymentReceived.ToString("F2")) <> 0 Then
                                                                    ' AddPaymentLine receives the new invoice id, so
                                                                    ' each payment is applied to that invoice. Cash rows
                                                                    ' pass the reduced amount.
                                                                    AddPaymentLine(_qBOnlineHelper, _authTicketInfo, entity,
                                                                                   payment.PaymentOption, invoice.TxnDate, paymentAmount, invoice.Id, receiptProcessDate, payment.DepositBreak)
                                                                End If


                                                                If addCreditMemo Then
                                                                    ' AddCreditMemo receives the added invoice, the
                                                                    ' applied amount, the per-transaction class flag and
                                                                    ' the department flag for this payment.
                                                                    Me.AddCreditMemo(_qBOnlineHelper, _authTicketInfo, entity, invoice,
                                                                          payment.PaymentOption, paymentAmount, classTrackingPerTxn,
                                                                          departmentTrackingEnabled, receiptProcessDate)
                                                                End If

                                                            End If
                                                        Next

                                                    End If

                                                    'Cost Of Goods Sold and Inventory Adjustment

                                                    localCostOfGoods = blazeCOGSList.Sum(Function(item) item.Cogs)

                                                    ' A COGS journal entry is posted only when the day's
                                                    ' cost of goods does not net to zero.
                                                    If localCostOfGoods <> 0 Then

                                                        ' adjustmentFrom and adjustmentTo are account ids
                                                        ' set per COGS row. The sign of the row decides
                                                        ' which account is on which side.
                                                        Dim adjustmentFrom As String
                                                        Dim adjustmentTo As String
                                                        Dim qbJournalListName As List(Of AppClassHelper.InvoiceItemTypeSummary)
                                                        qbJournalListName = New List(Of AppClassHelper.InvoiceItemTypeSummary)
                                                        For Each lineJournalItem As BlazeAPI.ReceiptCOGSData In blazeCOGSList

                                                            ' ProductXref is matched on the grouped key and
                                                            ' InvAssetProductXref on the original category. This
                                                            ' is the same pair that was checked while the
                                                            ' invoice lines were written.
                                                            Dim cogsJournalFrom = entity.ProductXref.Where(Function(x) x.BlazeValue = lineJournalItem.ProductCategory)
                                                            Dim cogsInventoryFrom = entity.InvAssetProductXref.Where(Function(x) x.BlazeValue = lineJournalItem.OriginalProductCategory)

                                                            ' Only categories with exactly one item mapping and
                                                            ' one inventory asset mapping reach the journal. Any
                                                            ' other category is left out without a message.
                                                            If cogsJournalFrom.Count = 1 And cogsInventoryFrom.Count = 1 Then
                                                                localInventoryAsset = lineJournalItem.Cogs
                                                                ' Positive COGS moves cost from inventory to the
                                                                ' cost of goods account. Negative COGS reverses the
                                                                ' direction, with the amount made positive.
                                                                If localInventoryAsset > 0 Then
                                                                    adjustmentTo = cogsInventoryFrom.Single.QbInventoryAssetListID
                                                                    adjustmentFrom = cogsJournalFrom.Single.QBCostOfGoodsSoldListID

                                                                Else
                                                                    localInventoryAsset = localInventoryAsset * -1
                                                                    adjustmentFrom = cogsInventoryFrom.Single.QbInventoryAssetListID
                                                                    adjustmentTo = cogsJournalFrom.Single.QBCostOfGoodsSoldListID

                                                                End If
                                                                ' Amounts are gathered per account. Each account
                                                                ' keeps the "From" or "To" label it was first added
                                                                ' with, and an amount for the other side is netted
                                                                ' against it. For example, two categories sharing
                                                                ' accounts A and B with 30 and 20 give A 50 From and
                                                                ' B 50 To; with 30 and -20 they give A 10 From and B
                                                                ' 10 To.
                                                                Dim fromJournalLines = qbJournalListName.Where(Function(j) j.ItemTypeID = adjustmentFrom)

                                                                If localInventoryAsset <> 0 Then
                                                                    If fromJournalLines.Count = 1 Then
                                                                        fromJournalLines.Single.Amount += If(fromJournalLines.Single.ItemDescription = "From", 1, -1) * Convert.ToDouble(localInventoryAsset)
                                                                    Else
                                                                        Dim firstJournalAmount As New AppClassHelper.InvoiceItemTypeSummary
                                                                        firstJournalAmount.Amount = Convert.ToDouble(localInventoryAsset)
                                                                        firstJournalAmount.ItemTypeID = adjustmentFrom
                                                                        firstJournalAmount.ItemDescription = "From"
                                                                        qbJournalListName.Add(firstJournalAmount)
                                                                    End If
                                                                End If

                                                                Dim toJournalLines = qbJournalListName.Where(Function(j) j.ItemTypeID = adjustmentTo)

                                                                If localInventoryAsset <> 0 Then
                                                                    If toJournalLines.Count = 1 Then
                                                                        toJournalLines.Single.Amount += If(toJournalLines.Single.ItemDescription = "To", 1, -1) * Convert.ToDouble(localInventoryAsset)
                                                                    Else
                                                                        Dim secondJournalAmount As New AppClassHelper.InvoiceItemTypeSummary
                                                                        secondJournalAmount.Amount = Convert.ToDouble(localInventoryAsset)
                                                                        secondJournalAmount.ItemTypeID = adjustmentTo
                                                                        secondJournalAmount.ItemDescription = "To"
                                                                        qbJournalListName.Add(secondJournalAmount)
                                                                    End If
                                                                End If


                                                            End If

                                                        Next
                                                        ' A day whose COGS rows all lack mappings builds no
                                                        ' journal. cogsJournalEntryCreated then stays False,
                                                        ' and the saved date does not advance.
                                                        If qbJournalListName.Count > 0 Then
                                                            Dim newjournal = New Intuit.Ipp.Data.JournalEntry
                                                            Dim qbJournalDebitLineList As List(Of Intuit.Ipp.Data.Line)
                                                            qbJournalDebitLineList = New List(Of Intuit.Ipp.Data.Line)
                                                            newjournal.TxnDate = receiptProcessDate.Date
                                                            newjournal.TxnDateSpecified = True
                                                            newjournal.PrivateNote = "Sales COGS"
                                                            For Each journalLineItem As AppClassHelper.InvoiceItemTypeSummary In qbJournalListName

                                                                ' DocNumber comes from the invoice returned by the
                                                                ' add, so the description names the invoice that was
                                                                ' posted.
                                                                Dim journalDescription As String = "Invoice " & invoice.DocNumber & " COGS For " & invoice.TxnDate.ToShortDateString
                                                                ' A positive "From" is a debit and a positive "To"
                                                                ' is a credit. Negative amounts swap sides and post
                                                                ' their size. Class
                                                                ' and department come from the entity settings
                                                                ' worked out above.
                                                                If journalLineItem.ItemDescription = "To" Then
                                                                    If journalLineItem.Amount > 0.0 Then
                                                                        Dim qbJournalLineItem As Intuit.Ipp.Data.Line = CreateTxnJournalEntryLine(Intuit.Ipp.Data.PostingTypeEnum.Credit, journalLineItem.ItemTypeID, journalLineItem.Amount, classID, departmentID, journalDescription)
                                                                        qbJournalDebitLineList.Add(qbJournalLineItem)
                                                                    Else
                                                                        Dim qbJournalLineItem As Intuit.Ipp.Data.Line = CreateTxnJournalEntryLine(Intuit.Ipp.Data.PostingTypeEnum.Debit, journalLineItem.ItemTypeID, Math.Abs(journalLineItem.Amount), classID, departmentID, journalDescription)
                                                                        qbJournalDebitLineList.Add(qbJournalLineItem)
                                                                    End If
                                                                Else
                                                                    If journalLineItem.Amount > 0.0 Then
                                                                        Dim qbJournalLineItem As Intuit.Ipp.Data.Line = CreateTxnJournalEntryLine(Intuit.Ipp.Data.PostingTypeEnum.Debit, journalLineItem.ItemTypeID, journalLineItem.Amount, classID, departmentID, journalDescription)
                                                                        qbJournalDebitLineList.Add(qbJournalLineItem)
                                                                    Else
                                                                        Dim qbJournalLineItem As Intuit.Ipp.Data.Line = CreateTxnJournalEntryLine(Intuit.Ipp.Data.PostingTypeEnum.Credit, journalLineItem.ItemTypeID, Math.Abs(journalLineItem.Amount), classID, departmentID, journalDescription)
                                                                        qbJournalDebitLineList.Add(qbJournalLineItem)
                                                                    End If
                                                                End If

                                                            Next
                                                            newjournal.Line = qbJournalDebitLineList.ToArray
                                                            Try
                                                                If String.IsNullOrEmpty(_authTicketInfo.realmId) = False Then
                                                                    newjournal = _qBOnlineHelper.Add(Of Intuit.Ipp.Data.JournalEntry)(_authTicketInfo, newjournal)
                                                                    ' Only a journal entry that was actually added lets
                                                                    ' the last-processed date advance for this day.
                                                                    cogsJournalEntryCreated = True
                                                                    msg = "Inventory COGS Journal Entry Ref Number '" & newjournal.DocNumber & "', ID '" & newjournal.Id & "' is added. Total COGS:" & localCostOfGoods.ToString("C2")
                                                                    summaryList.Add(entity.EntityName, entity.ShopKey,
                                                                                            "Invoice/Payments", receiptProcessDate, msg)
                                                                    LogEntry(logFile, msg, False)
                                                                End If

                                                            Catch ex As Exception
                                                                ' A journal error is caught here. The payments
                                                                ' already posted stay in QuickBooks, and only
                                                                ' cogsJournalEntryCreated stays False, which keeps
                                                                ' the saved date from moving.
                                                                msg = "QB SDK error adding the Inventory COGS  Journal Entry" & vbLf & vbLf & ex.Message
                                                                If Not ex.InnerException Is Nothing Then
                                                                    If Not String.IsNullOrEmpty(ex.InnerException.Message) Then
                                                                        msg &= vbLf & vbLf & "Inner Exception: " & ex.InnerException.Message
                                                                    End If
                                                                End If
                                                                If Not hideGUI Then System.Windows.Forms.MessageBox.Show(msg, "SDK Error", MessageBoxButtons.OK)
                                                                LogEntry(logFile, msg, True)
                                                                msg = "QB SDK error adding the Inventory COGS  Journal Entry. See logs for more information"
                                                                summaryErrorList.Add(entity.EntityName, entity.ShopKey,
                                                                                        "Invoice/Payments", receiptProcessDate, msg)

                                                            End Try
                                                        End If
                                                    End If

                                                Catch ex As Exception
                                                    ' Any error while posting payments or the journal
                                                    ' marks the day failed. The invoice already added
                                                    ' stays in QuickBooks.
                                                    invoiceCreated = False
                                                    LogEntry(logFile, "QuickBooks SDK error while processing " & entity.EntityName & " Invoice for " & receiptProcessDate.ToShortDateString, True)
                                                    LogEntry(logFile, "Error message: " & ex.Message, True)
                                                    If ex.InnerException IsNot Nothing AndAlso Not String.IsNullOrEmpty(ex.InnerException.Message) Then
                                                        LogEntry(logFile, vbTab & "Inner Exception: " & ex.InnerException.Message, True)
                                                    End If
                                                    If Not hideGUI Then MessageBox.Show(ex.Message)
                                                End Try

                                            Else
                                                ' With no lines or a missing mapping, no journal is
                                                ' posted for this day.
                                                cogsJournalEntryCreated = False
                                            End If

                                        End If

                                    End If

                                Else
                                    ' A day with no sales posts nothing and leaves the journal
                                    ' flag False, so the saved date does not advance for it.
                                    cogsJournalEntryCreated = False
                                    ' There are no data
                                    LogEntry(logFile, "No Sales for customer on " & receiptProcessDate.ToShortDateString & ". Invoice is not added.", False)
                                    If Not hideGUI Then MessageBox.Show("No Sales for customer on " & receiptProcessDate.ToShortDateString & ". Invoice is not added.")
                                End If


                            Else
                                ' The existing invoice numbers are listed using the same class
                                ' rules as the duplicate check above.
                                Dim sTxnNums As String = ""
                                ' cSNum counts the listed invoices only to choose between
                                ' "Invoice" and "Invoices" in the message.
                                Dim cSNum As Integer = 0
                                For Each CusxInv As Intuit.Ipp.Data.Invoice In colInvoice
                                    If classTrackingEnabled Then
                                        If classTrackingPerTxn Then
                                            If CusxInv.ClassRef IsNot Nothing AndAlso CusxInv.ClassRef.Value = localItemClassID Then
                                                If Not sTxnNums = "" Then sTxnNums = sTxnNums & ", "
                                                sTxnNums = sTxnNums & CusxInv.DocNumber
                                                cSNum = cSNum + 1
                                            End If
                                        Else
                                            For Each lineItem As Intuit.Ipp.Data.Line In CusxInv.Line
                                                Dim dLID As Intuit.Ipp.Data.LineDetailTypeEnum = lineItem.DetailType
                                                If dLID = Intuit.Ipp.Data.LineDetailTypeEnum.SalesItemLineDetail Then
                                                    If CType(lineItem.AnyIntuitObject, Intuit.Ipp.Data.SalesItemLineDetail).ClassRef IsNot Nothing AndAlso CType(lineItem.AnyIntuitObject, Intuit.Ipp.Data.SalesItemLineDetail).ClassRef.Value = localItemClassID Then
                                                        If Not sTxnNums = "" Then sTxnNums = sTxnNums & ", "
                                                        sTxnNums = sTxnNums & CusxInv.DocNumber
                                                        cSNum = cSNum + 1
                                                        Exit For
                                                    End If
                                                End If
                                            Next
                                        End If
                                    Else
                                        If Not sTxnNums = "" Then sTxnNums = sTxnNums & ", "
                                        sTxnNums = sTxnNums & CusxInv.DocNumber
                                        cSNum = cSNum + 1
                                    End If
                                Next

                                If cSNum > 1 Then
                                    sTxnNums = "Invoices " & sTxnNums
                                Else
                                    sTxnNums = "Invoice " & sTxnNums
                                End If
                                ' The customer name comes from the first invoice found, whatever
                                ' its class.
                                LogEntry(logFile, colInvoice.Item(0).CustomerRef.name & " " & sTxnNums & " already exists for " & receiptProcessDate.ToShortDateString & ". New Sales Receipt is not added.", False)
                                If hideGUI = False Then MessageBox.Show(colInvoice.Item(0).CustomerRef.name & " " & sTxnNums & " already exists for " & receiptProcessDate.ToShortDateString & ". New Sales Receipt is not added.")
                            End If

                            ' The last-processed date is saved only when three things hold: the
                            ' invoice was added, a COGS journal entry was added, and no single
                            ' date was picked. invoiceCreated starts True once per call and is
                            ' never set back to True inside the loop. So after one failed day, no
                            ' later day in this call moves the saved date, and the next run starts
                            ' again from the failed day.
                            If invoiceCreated And cogsJournalEntryCreated And Not dtReceipts.Checked Then
                                ' If sales receipts and journal entry are added and no specific dates were picked update the entity

                                Dim theEntitytoUpdate = (From e As AppClassHelper.BlazeEntity In appSettings.BlazeEntitySettings
                                                        Where e.ShopKey = entity.ShopKey)


                                ' The last-processed date is written only when exactly one entity
                                ' in the settings has this shop key.
                                If theEntitytoUpdate.Count = 1 Then

                                    theEntitytoUpdate.Single.ReceiptLastProcessed = receiptProcessDate

                                    ' *  Construct the pathname of the data file
                                    strXMLAppSettingsFullFileName = Path.Combine(My.Settings.CommonDataFolder, String.Concat(My.Application.Info.ProductName, ".XML"))

                                    ' Settings are saved to the common data folder and reloaded,
                                    ' so the next day's lookup sees the new date. A save failure
                                    ' is logged and the run continues.
                                    Try
                                        ' Save the Settings
                                        appSettings.Save(strXMLAppSettingsFullFileName)

                                        ' Reload settings from file
                                        appSettings = New AppClassHelper.AppSettings(My.Settings.CommonDataFolder)
                                    Catch ex As Exception
                                        LogEntry(logFile, "Exception while updating Last Process Date: " & ex.Message, True)
                                        If ex.InnerException IsNot Nothing Then
                                            If Not String.IsNullOrEmpty(ex.InnerException.Message) Then
                                                LogEntry(logFile, vbTab & "Inner Exception: " & ex.InnerException.Message, True)
                                            End If
                                        End If
                                        If Not hideGUI Then MessageBox.Show("Error saving the updated Settings data", "Settings File Save Error", MessageBoxButtons.OK)
                                    End Try
                                End If
                            End If

                        Catch ex As Exception
                            ' An error inside one day is logged and the run goes on with the next
                            ' day. The date still advances below.
                            LogEntry(logFile, "Exception while processing Invoices on " & receiptProcessDate.ToShortDateString & ": " & ex.Message, True)
                            If ex.InnerException IsNot Nothing Then
                                If Not String.IsNullOrEmpty(ex.InnerException.Message) Then
                                    LogEntry(logFile, vbTab & "Inner Exception: " & ex.InnerException.Message, True)
                                End If
                            End If
                            If Not hideGUI Then MessageBox.Show("Error processing Invoices on " & receiptProcessDate.ToShortDateString & ":" & vbLf & vbLf & ex.Message)
                        End Try

                        ' This summary line is written for every day, failed days included, except
                        ' on the two paths that move to the next day early.
                        msg = "Invoice and Payments processing completed for " & receiptProcessDate.ToShortDateString
                        summaryList.Add(entity.EntityName, entity.ShopKey, "Invoice/Payments", receiptProcessDate, msg)
                        LogEntry(logFile, entity.EntityName & "Invoice and Payments processing completed for " & receiptProcessDate.ToShortDateString, False)

                        ' This is the only date increment on the normal path. The early Continue
                        ' While paths advance the date themselves.
                        receiptProcessDate = receiptProcessDate.AddDays(1)
                        ' Abort stops after the current day. Later days stay unprocessed and the
                        ' saved date is not moved past them.
                        If abortProcess Then
                            Exit While
                        End If

                    End While
                    ' The status labels are reset after all days, whether the loop ended normally
                    ' or by abort.
                    LogEntry(logFile, entity.EntityName & " Invoice processing completed.", False)
                    lblQBFileStatus.ForeColor = Color.Red
                    lblQBFileStatus.Text = "Closing Connection to " & ActiveQBFileAndPath
                    lblQBFileStatus.Refresh()
                    LogEntry(logFile, "Closing Connection to " & ActiveQBFileAndPath, False)
                    ActiveQBFileAndPath = ""    ' Closed so reset ActiveQBFileAndPath value
                    lblQBFileStatus.ForeColor = Color.Red
                    lblQBFileStatus.Text = "Not connected to QuickBooks"
                    lblQBFileStatus.Refresh()

                    lbltrxID.Visible = False
                    lbltrxBatch.Visible = False
                    lblTransBatch.Visible = False
                    lblTransID.Visible = False


                    ' The label shows the entity's saved date. It does not change when a single
                    ' picked date was run.
                    lblReceiptsProcessed.Text = entity.ReceiptLastProcessed
                    pbTrxBatch.Visible = False
                    pbTrxID.Visible = False

                End If

            End If
            ' lblStatus is cleared whether or not the entity had a realm id.
            lblStatus.Text = ""
            lblStatus.Refresh()
        Catch ex As Exception
            ' Errors outside the day loop end the whole run after logging.
            LogEntry(logFile, "Exception while processing Invoices: " & ex.Message, True)
            If ex.InnerException IsNot Nothing Then
                If Not String.IsNullOrEmpty(ex.InnerException.Message) Then
                    LogEntry(logFile, vbTab & "Inner Exception: " & ex.InnerException.Message, True)
                End If
            End If
            If Not hideGUI Then MessageBox.Show("Error processing Invoices:" & vbLf & vbLf & ex.Message)
        End Try
    End Sub

End Class
