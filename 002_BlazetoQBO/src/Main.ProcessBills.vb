Imports System.IO
Imports Intuit.Ipp.Data
Imports BlazeAPIHelper.BlazeAPI

Partial Public Class Main
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Posts each Blaze purchase order as one QuickBooks Online bill, for each day from the day
    ''' after BillLastProcessed to yesterday, or up to the cutoff date, or for the single date in
    ''' dtBills. The saved date advances only while every purchase order of the run has its bill,
    ''' and never for a single date.
    ''' </summary>
    Private Sub ProcessBills(entity As AppClassHelper.BlazeEntity)
        ' Starts a fresh summary for this call, so the entries collected below belong only to this
        ' entity's bill run.
        summaryList = New CommonClass.SummaryList()
        dbErrMessage = ""

        ' Stops before any Blaze or QuickBooks call when the shop key is not valid. dbErrMessage
        ' is set only on the GUI path.
        If entity.ShopKeyValid = False Then
            If hideGUI Then
                LogEntry(logFile, "Blaze API Is Not setup correctly", True)
            Else
                MessageBox.Show("Blaze API Is Not setup correctly")
                dbErrMessage = "Blaze API Is Not setup correctly"
            End If
            Exit Sub
        End If

        ' Rejects a cutoff on or before the last processed day, because no day after it would be
        ' left to process. For example, with the last processed day on the 10th and a cutoff on
        ' the 10th, the run stops here.
        If cbCutoffDate.Checked = True And dtpCutoffDate.Value.Date <= entity.BillLastProcessed Then
            MessageBox.Show("Cutoff Date Is before the last processed Date")
            dbErrMessage = "Cutoff Date Is before the last processed Date"
            Exit Sub
        End If

        Try
            ' Product lines find their inventory asset account through the category name.
            Dim blazeCategoryList As New List(Of BlazeCategory)
            ' Categories are fetched once per call and reused for every day and every purchase
            ' order. Without them no product line could be mapped, so the run stops.
            Dim blazeProductCategories = APIProductCategories.GetProductCategories("YOUR_BLAZE_PARTNER_KEY", entity.ShopKey)
            If blazeProductCategories Is Nothing OrElse blazeProductCategories.values.Count = 0 Then
                If hideGUI Then
                    LogEntry(logFile, "Blaze Product Categories Not setup", True)
                Else
                    MessageBox.Show("Blaze Product Categories Not setup")
                End If
                Exit Sub
            End If
            For Each value As APIProductCategories.Value In blazeProductCategories.values
                blazeCategoryList.Add(New BlazeCategory With {.CategoryId = value.id, .ProductCategory = value.name})
            Next

            ' An entity with no realm is skipped silently. An empty QBORealmID means the last
            ' connect attempt failed, so nothing can be posted.
            If String.IsNullOrEmpty(entity.QBORealmID) Then Exit Sub
            If String.IsNullOrEmpty(QBORealmID) Then
                lblQBFileStatus.ForeColor = Color.Red
                lblQBFileStatus.Text = "Not connected To QuickBooks"
                lblQBFileStatus.Refresh()
                LogEntry(logFile, "Not connected To QuickBooks", False)
                Exit Sub
            End If

            ' Rebinds entity to the matching object in appSettings, so the BillLastProcessed read
            ' below comes from settings. If zero or several entries share the shop key, the passed
            ' entity is kept.
            Dim getEntity = appSettings.BlazeEntitySettings.Where(Function(e) e.ShopKey = entity.ShopKey)
            If getEntity.Count = 1 Then entity = getEntity.Single

            ' Example: last processed on the 10th and today the 15th gives the 11th through the
            ' 14th. A checked cutoff on the 12th shortens this to the 11th and 12th. A checked
            ' dtBills date replaces both ends, so the loop runs exactly once. The loop compares
            ' only the .Date parts, so the time of day in Date.Now does not matter.
            Dim billProcessDate As Date = entity.BillLastProcessed.AddDays(1)
            Dim lastProcessDay As Date = Date.Now.AddDays(-1)
            If cbCutoffDate.Checked = True And dtpCutoffDate.Value.Date < lastProcessDay Then
                lastProcessDay = dtpCutoffDate.Value.Date
            End If
            If dtBills.Checked = True Then
                billProcessDate = dtBills.Value.Date
                lastProcessDay = billProcessDate
            End If

            ' Bills take the class on each line and the department on the header, where the
            ' company tracks them and the entity names them.
            classTrackingEnabled = False
            classID = ""
            departmentTrackingEnabled = False
            departmentID = ""
            ' Preferences are read once per call and decide the class and department used for
            ' every bill below. Each preference counts only when its Specified flag is also set.
            ' When tracking is off, classID stays empty, so the lines carry no class.
            companyPreferences = _qBOnlineHelper.GetQBOCompanyPreferences(_authTicketInfo)
            If companyPreferences IsNot Nothing AndAlso companyPreferences.AccountingInfoPrefs IsNot Nothing Then
                Dim prefs = companyPreferences.AccountingInfoPrefs
                If Not String.IsNullOrEmpty(entity.QBClassID) AndAlso
                   ((prefs.ClassTrackingPerTxnSpecified And prefs.ClassTrackingPerTxn) Or (prefs.ClassTrackingPerTxnLineSpecified And prefs.ClassTrackingPerTxnLine)) Then
                    classTrackingEnabled = True
                    classID = entity.QBClassID
                End If
                If Not String.IsNullOrEmpty(entity.QBDepartmentID) AndAlso prefs.TrackDepartmentsSpecified And prefs.TrackDepartments Then
                    departmentTrackingEnabled = True
                    departmentID = entity.QBDepartmentID
                End If
            End If

            lblTransBatch.Visible = True
            lblTransID.Visible = True
            lbltrxBatch.Visible = True
            lbltrxID.Visible = True

            ' billCreated is set True once and never reset. After one failed bill or one failed
            ' day, no later day moves BillLastProcessed, so the saved date stays before the first
            ' failure.
            Dim billCreated As Boolean = True
            Dim abortProcess As Boolean = False
            While billProcessDate.Date <= lastProcessDay.Date
                msg = "Processing " & entity.EntityName & " Bills for " & billProcessDate.ToShortDateString()
                LogEntry(logFile, msg, False)
                lblStatus.Text = msg
                lblStatus.Refresh()
                summaryList.Add(entity.EntityName, entity.ShopKey, "Bills", billProcessDate, msg)
                Try
                    Dim skip As Integer = 0
                    Dim purchaseOrders As APIPurchaseOrders.PurchaseOrder
                    ' Pages through the day's purchase orders skipLimit at a time. Example: with
                    ' skipLimit 50 and total 120, pages at skip 0, 50 and 100 return 50, 50 and
                    ' 20; the short page ends the loop, and the batch bar gets a maximum of
                    ' Ceiling(120/50) = 3. With a total of exactly 100, a third request returns
                    ' nothing and Exit Do ends the paging.
                    Do
                        purchaseOrders = APIPurchaseOrders.GetPurchaseOrders("YOUR_BLAZE_PARTNER_KEY", entity.ShopKey, billProcessDate.ToShortDateString, skip.ToString, skipLimit.ToString)
                        If purchaseOrders Is Nothing OrElse purchaseOrders.values Is Nothing OrElse purchaseOrders.values.Count = 0 Then Exit Do
                        If skip = 0 Then SetupProgressBar(pbTrxBatch, 0, CInt(Math.Ceiling(purchaseOrders.total / skipLimit)))
                        IncrementProgressBar(pbTrxBatch)
                        SetupProgressBar(pbTrxID, 1, purchaseOrders.values.Count)
                        lbltrxBatch.Text = skip.ToString
                        lbltrxBatch.Refresh()
                        For Each po As APIPurchaseOrders.Value In purchaseOrders.values
                            lbltrxID.Text = po.poNumber
                            lbltrxID.Refresh()
                            IncrementProgressBar(pbTrxID)
                            ' AndAlso keeps AddBill from being called for deleted or archived
                            ' purchase orders, so those never count as failures.
                            If Not po.deleted AndAlso Not po.archive AndAlso Not AddBill(entity, po, blazeCategoryList, billProcessDate) Then
                                billCreated = False
                                ' Only the GUI can abort. Exit For leaves this page, the Loop
                                ' While condition stops further pages, and the check after the day
                                ' ends the While. With hideGUI set, failures go on without a
                                ' prompt.
                                If Not hideGUI AndAlso MessageBox.Show("The Bill was not created. Do you want to abort?", "Bill Not Created", MessageBoxButtons.YesNo) = DialogResult.Yes Then
                                    abortProcess = True
                                    Exit For
                                End If
                            End If
                        Next
                        skip += skipLimit
                    Loop While purchaseOrders.values.Count = skipLimit And Not abortProcess

                    ' The day is saved only while every bill so far has succeeded and no single
                    ' date was chosen. entity is re-pointed at the settings object before the
                    ' save, so the written file carries the new date. appSettings is then reloaded
                    ' from the data folder, so the next day's lookup reads the reloaded copy.
                    If billCreated And Not dtBills.Checked Then
                        Dim theEntitytoUpdate = appSettings.BlazeEntitySettings.Where(Function(e) e.ShopKey = entity.ShopKey)
                        If theEntitytoUpdate.Count = 1 Then
                            entity = theEntitytoUpdate.Single
                            entity.BillLastProcessed = billProcessDate
                            strXMLAppSettingsFullFileName = Path.Combine(My.Settings.CommonDataFolder, String.Concat(My.Application.Info.ProductName, ".XML"))
                            appSettings.Save(strXMLAppSettingsFullFileName)
                            appSettings = New AppClassHelper.AppSettings(My.Settings.CommonDataFolder)
                        End If
                    End If
                Catch ex As Exception
                    ' An exception marks the day as failed, so no later day is saved, yet the loop
                    ' still moves on to the next day.
                    billCreated = False
                    LogEntry(logFile, "Exception while processing Bills on " & billProcessDate.ToShortDateString & ": " & ex.Message, True)
                    If Not hideGUI Then MessageBox.Show("Error processing Bills on " & billProcessDate.ToShortDateString & ":" & vbLf & vbLf & ex.Message)
                End Try
                msg = "Bills processing completed for " & billProcessDate.ToShortDateString
                summaryList.Add(entity.EntityName, entity.ShopKey, "Bills", billProcessDate, msg)
                LogEntry(logFile, entity.EntityName & " " & msg, False)
                ' The day advances before the abort check, so the summary line for the aborted day
                ' has already been added.
                billProcessDate = billProcessDate.AddDays(1)
                If abortProcess Then Exit While
            End While

            LogEntry(logFile, entity.EntityName & " Bills processing completed.", False)
            lblQBFileStatus.ForeColor = Color.Red
            lblQBFileStatus.Text = "Not connected to QuickBooks"
            lblQBFileStatus.Refresh()
            lbltrxID.Visible = False
            lbltrxBatch.Visible = False
            lblTransBatch.Visible = False
            lblTransID.Visible = False
            pbTrxBatch.Visible = False
            pbTrxID.Visible = False
            ' Shows the last day saved by this run, or the earlier value if no day advanced.
            lblBillsProcessed.Text = entity.BillLastProcessed
        Catch ex As Exception
            LogEntry(logFile, "Exception while processing Bills: " & ex.Message, True)
            If Not hideGUI Then MessageBox.Show("Error processing Bills:" & vbLf & vbLf & ex.Message)
        End Try
        ' Runs after the Try or its Catch finishes. The early Exit Sub paths inside the Try skip
        ' it and leave the status text as it was.
        lblStatus.Text = ""
        lblStatus.Refresh()
    End Sub

    ''' <summary>
    ''' Adds the bill of one purchase order, unless the vendor already has a bill with its number.
    ''' Returns False when the bill could not be made: an unmapped category or account, no vendor,
    ''' or an error from QuickBooks Online.
    ''' </summary>
    Private Function AddBill(entity As AppClassHelper.BlazeEntity, po As APIPurchaseOrders.Value, blazeCategoryList As List(Of BlazeCategory), billProcessDate As Date) As Boolean
        ' Amounts are gathered per account: products to the inventory asset account of their
        ' category, excise and fees to the entity's bill accounts.
        Dim billLines As New List(Of BillLineData)
        ' The category id comes from the embedded product, or else from GetProduct. If that
        ' returns Nothing, the id is Nothing, no category matches, and the product name is used as
        ' the lookup key instead.
        For Each product As APIPurchaseOrders.Poproductrequestresultlist In po.poProductRequestResultList
            Dim categoryId As String = If(product.product Is Nothing, GetProduct(product.productId, entity.ShopKey)?.categoryId, product.product.categoryId)
            Dim category = blazeCategoryList.Find(Function(c) c.CategoryId = categoryId)
            Dim categoryName = If(category Is Nothing, product.productName, category.ProductCategory)
            Dim assetXref As AppClassHelper.InvAssetProductXref = Nothing
            If entity.InvAssetProductXref IsNot Nothing Then assetXref = entity.InvAssetProductXref.Find(Function(x) x.BlazeValue = categoryName)
            ' A single unmapped product fails the whole purchase order, so no partial bill is
            ' posted.
            If assetXref Is Nothing OrElse String.IsNullOrEmpty(assetXref.QbInventoryAssetListID) Then
                Return NotCreated(entity, billProcessDate, "Blaze Product Type '" & categoryName & "' is not mapped to a QuickBooks Inventory Asset Account. Bill not created for PO " & po.poNumber & ".")
            End If
            ' finalTotalCost is preferred, with totalCost as the fallback and 0 when both are
            ' missing. Products whose categories map to the same asset account merge into one line
            ' that keeps the first category's description. For example, 100 and 40 become one line
            ' of 140.
            AddBillLine(billLines, assetXref.QbInventoryAssetListID, If(product.finalTotalCost, product.totalCost).GetValueOrDefault, "Inventory", categoryName)
        Next
        ' Excise is added only when a tax result exists. Fees include the delivery charge only
        ' when it is enabled, so fees of 5 plus an enabled delivery charge of 10 give a Fees line
        ' of 15.
        If po.taxResult IsNot Nothing Then AddBillLine(billLines, entity.QBBillExciseCOGSAccountID, po.taxResult.totalExciseTax.GetValueOrDefault, "Excise", "Excise Tax")
        AddBillLine(billLines, entity.QbBillFeesAccountID, po.fees.GetValueOrDefault + If(po.enableDeliveryCharge, po.deliveryCharge.GetValueOrDefault, 0), "Fees", "Fees")

        Dim lines As New List(Of Line)
        For Each billLine As BillLineData In billLines
            ' Rounding comes before the zero test. For example, 0.004 becomes 0 and is dropped, so
            ' an unmapped excise or fees account fails the bill only when that amount is non-zero.
            Dim amount As Decimal = Math.Round(CDec(billLine.Amount), 2)
            If amount = 0 Then Continue For
            If String.IsNullOrEmpty(billLine.AccountListID) Then
                Return NotCreated(entity, billProcessDate, "There is " & billLine.Description & " and its QuickBooks Account is not mapped. Bill not created for PO " & po.poNumber & ".")
            End If
            lines.Add(CreateTxnBillLine(billLine.AccountListID, amount, classID, billLine.Description))
        Next
        ' Single lines may be negative, but the bill total must be above zero.
        If lines.Sum(Function(l) l.Amount) <= 0 Then
            Return NotCreated(entity, billProcessDate, "The PO " & po.poNumber & " total is not positive. Bill not created.")
        End If

        Dim vendorName As String = ""
        If po.vendor IsNot Nothing AndAlso po.vendor.name IsNot Nothing Then vendorName = AdjustVendorName(po.vendor.name)
        If vendorName = "" Then Return NotCreated(entity, billProcessDate, "The PO " & po.poNumber & " has no vendor. Bill not created.")
        Dim vendor As Vendor
        ' Single quotes in the name are escaped with a backslash for the query. When several
        ' vendors share the display name, the first one returned is used.
        Dim vendors = _qBOnlineHelper.GetList(Of Vendor)("SELECT * FROM Vendor WHERE DisplayName = '" & Replace(vendorName, "'", "\'") & "'", _authTicketInfo, "Vendor")
        If vendors.Count > 0 Then
            vendor = vendors(0)
        Else
            ' Builds one row of contact details for AddVendor. Empty address parts are left out,
            ' so a street, city, state and zip with no second line give "street, city, state,
            ' zip".
            Dim vendorTable As New DataTable
            For Each column As String In {"contact", "phone", "email", "address"}
                vendorTable.Columns.Add(column)
            Next
            Dim address As String = ""
            If po.vendor.address IsNot Nothing Then
                With po.vendor.address
                    address = String.Join(", ", { .address, .addressLine2, .city, .state, .zipCode}.Where(Function(part) Not String.IsNullOrEmpty(part)))
                End With
            End If
            vendorTable.Rows.Add((po.vendor.firstName & " " & po.vendor.lastName).Trim, po.vendor.phone, po.vendor.email, address)
            vendor = AddVendor(_authTicketInfo, _qBOnlineHelper, entity, vendorName, vendorTable.Rows(0), "Bills", billProcessDate)
        End If
        ' Fails when AddVendor gives back nothing or a vendor without an Id, since the bill needs
        ' a vendor reference.
        If vendor Is Nothing OrElse String.IsNullOrEmpty(vendor.Id) Then Return NotCreated(entity, billProcessDate, "Vendor '" & vendorName & "' is not in QuickBooks. Bill not created for PO " & po.poNumber & ".")

        Dim docNumber As String = po.poNumber
        ' AlwaysUsePONo defaults to False when unset, so the purchase order's reference is used
        ' whenever it is present.
        If Not entity.AlwaysUsePONo.GetValueOrDefault AndAlso Not String.IsNullOrEmpty(po.reference) Then docNumber = po.reference
        Dim existingBills = _qBOnlineHelper.GetList(Of Bill)("SELECT * FROM Bill WHERE DocNumber = '" & Replace(docNumber, "'", "\'") & "'", _authTicketInfo, "Bill")
        ' A bill counts as a duplicate only when both the number and the vendor match. A duplicate
        ' returns True, so it does not stop the saved date from advancing, while the same number
        ' from a different vendor is still added.
        If existingBills.Any(Function(b) b.VendorRef IsNot Nothing AndAlso b.VendorRef.Value = vendor.Id) Then
            msg = vendorName & " Bill " & docNumber & " already exists. New Bill is not added."
            summaryList.Add(entity.EntityName, entity.ShopKey, "Bills", billProcessDate, msg)
            LogEntry(logFile, msg, False)
            Return True
        End If

        ' The bill is dated by the purchase order date the entity chooses, in local time.
        Dim poTime As Long = po.created
        ' Timestamps are milliseconds since the Unix epoch. An unset completed date becomes 0, and
        ' then the processing day is used as the bill date.
        If entity.BillDate = "Delivery Date" Then poTime = po.deliveryDate
        If entity.BillDate = "Completed Date" Then poTime = If(po.completedDate Is Nothing, 0, Convert.ToInt64(po.completedDate))

        Dim bill As New Bill
        bill.VendorRef = New ReferenceType With {.Value = vendor.Id}
        bill.APAccountRef = New ReferenceType With {.Value = entity.QBBillAPAccountID}
        ' The UTC instant is converted to local time before taking the date, so a timestamp near
        ' midnight UTC may land on the local day before or after.
        bill.TxnDate = If(poTime > 0, New DateTime(1970, 1, 1, 0, 0, 0, DateTimeKind.Utc).AddMilliseconds(poTime).ToLocalTime.Date, billProcessDate.Date)
        bill.TxnDateSpecified = True
        bill.DocNumber = docNumber
        ' The department goes on the bill header only, while the class was placed on each line in
        ' CreateTxnBillLine.
        If departmentTrackingEnabled Then bill.DepartmentRef = New ReferenceType With {.Value = departmentID}
        bill.Line = lines.ToArray
        Try
            ' Add returns the stored bill. A thrown error is shown in the GUI and then recorded
            ' through NotCreated.
            bill = _qBOnlineHelper.Add(Of Bill)(_authTicketInfo, bill)
        Catch ex As Exception
            msg = "There was an Error accessing QuickBooks Online While adding the Bill for PO " & po.poNumber & vbLf & vbLf & ex.Message
            If Not hideGUI Then MessageBox.Show(msg, "File Selection", MessageBoxButtons.OK)
            Return NotCreated(entity, billProcessDate, msg)
        End Try
        ' A response without an Id is treated as a failure, so the saved date does not move for
        ' that day.
        If String.IsNullOrEmpty(bill.Id) Then Return NotCreated(entity, billProcessDate, "Unknown issue from Intuit API while adding the Bill for PO " & po.poNumber & ".")
        msg = "Bill Added for PO " & po.poNumber & ". Bill amount " & bill.TotalAmt.ToString("C2")
        summaryList.Add(entity.EntityName, entity.ShopKey, "Bills", billProcessDate, msg)
        LogEntry(logFile, msg, False)
        Return True
    End Function

    ''' <summary>
    ''' Records the message in both the summary and the error summary, logs it as an error and
    ''' returns False, so callers can write Return NotCreated(...) in one step.
    ''' </summary>
    Private Function NotCreated(entity As AppClassHelper.BlazeEntity, billProcessDate As Date, message As String) As Boolean
        summaryList.Add(entity.EntityName, entity.ShopKey, "Bills", billProcessDate, message)
        summaryErrorList.Add(entity.EntityName, entity.ShopKey, "Bills", billProcessDate, message)
        LogEntry(logFile, message, True)
        Return False
    End Function

    ''' <summary>
    ''' Lines are keyed by account and line type together. If the excise and fees accounts are the
    ''' same, they still stay as two separate lines. Amounts add up as Double and are rounded to
    ''' Decimal only in AddBill.
    ''' </summary>
    Private Shared Sub AddBillLine(billLines As List(Of BillLineData), accountID As String, amount As Double, lineType As String, description As String)
        Dim existing = billLines.Find(Function(l) l.AccountListID = accountID AndAlso l.LineType = lineType)
        If existing Is Nothing Then
            billLines.Add(New BillLineData With {.AccountListID = accountID, .Amount = amount, .LineType = lineType, .Description = description})
        Else
            existing.Amount += amount
        End If
    End Sub

    ''' <summary>
    ''' Builds an account-based expense line. The Specified flags are set so that DetailType and
    ''' Amount are serialized. An empty class id leaves ClassRef unset.
    ''' </summary>
    Private Shared Function CreateTxnBillLine(ByVal accountRefID As String, ByVal amount As Decimal, ByVal classRefID As String, ByVal description As String) As Line
        Dim line As New Line
        line.DetailType = LineDetailTypeEnum.AccountBasedExpenseLineDetail
        line.DetailTypeSpecified = True
        Dim expenseLine As New AccountBasedExpenseLineDetail
        expenseLine.AccountRef = New ReferenceType With {.Value = accountRefID}
        If Not String.IsNullOrEmpty(classRefID) Then expenseLine.ClassRef = New ReferenceType With {.Value = classRefID}
        line.AnyIntuitObject = expenseLine
        line.AmountSpecified = True
        line.Amount = amount
        line.Description = description
        Return line
    End Function
End Class
