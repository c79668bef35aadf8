' Turns point-of-sale sales, tax and payment totals into QuickBooks Online objects (invoice lines,
' payments, credit memos, journal entry lines, vendors) and posts the finished documents through
' the QBOnlineHelper Add call, alongside a few form event handlers and progress helpers. The
' Create* factories only build Line or Payment objects; AddTaxLine appends its line to the
' caller's list and updates the caller's running totals through ByRef parameters, while
' AddPaymentLine and AddCreditMemo handle a payment type's net amount by sign: positive becomes a
' payment, negative becomes a credit memo. Every Add* method reports through the form-level msg
' field, summaryList, summaryErrorList and logFile, and returns msg. A failed lookup or a failed
' QuickBooks call is caught and reported inside these methods rather than thrown. The remaining
' handlers keep the single-date and cutoff-date options exclusive, open log files, draw progress
' captions and clear the active realm on disconnect.
Imports System.IO

Imports Microsoft.VisualBasic.FileIO

Imports Intuit.Ipp.Data

Imports BlazeAPIHelper.BlazeAPI
Imports CommonClass.ExcelFileImportHelper
Imports QBOnlineHelper.QBOnlineHelper
Imports CommonClass.CommonMethod
Imports AppClassHelper.BlazeEntity
Imports CommonClass.SummaryList
Imports ZALROVIOEncryption.Encryption
Imports ApplicationUpdater.UpdaterApps
Imports <xmlns="http://schemas.datacontract.org/2004/07/QBOAuth">
Imports CommonClass

Partial Public Class Main
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds one sales-item line that points at a QuickBooks item by id. The class reference and
    ''' description are set only when non-empty, and a lineCtr of 0 or less leaves LineNum unset so
    ''' the service can number the line itself.
    ''' </summary>
    Private Shared Function CreateTxnSalesItemLine(ByVal itemRefId As String, ByVal amount As Decimal, Optional ByVal classRefID As String = "", Optional ByVal lineCtr As Integer = 0, Optional ByVal description As String = "") As Line
        Dim line As New Line
        If lineCtr > 0 Then line.LineNum = lineCtr.ToString

        'set line type
        line.DetailType = LineDetailTypeEnum.SalesItemLineDetail
        ' The Intuit data classes pair value-type fields with *Specified flags, and a field whose
        ' flag is False is left out when serialized. That is why DetailType and Amount each set
        ' their flag here.
        line.DetailTypeSpecified = True
        'create line detail
        Dim salesItemLine As New SalesItemLineDetail
        Dim itemRef As New Intuit.Ipp.Data.ReferenceType
        itemRef.Value = itemRefId
        salesItemLine.ItemRef = itemRef

        ' The detail object goes into AnyIntuitObject. Its concrete type must agree with
        ' DetailType, here SalesItemLineDetail.
        line.AnyIntuitObject = salesItemLine
        line.AmountSpecified = True
        line.Amount = amount
        If Not String.IsNullOrEmpty(classRefID) Then
            Dim classRef As New Intuit.Ipp.Data.ReferenceType
            classRef.Value = classRefID
            salesItemLine.ClassRef = classRef
        End If

        If Not String.IsNullOrEmpty(description) Then line.Description = description

        Return line
    End Function


    ''' <summary>
    ''' Produces a description-only line whose text carries the subtotal. No Amount is assigned, so
    ''' the figure appears only inside the description.
    ''' </summary>
    Private Function CreateTxnSubtotalLine(ByVal lineCtr As Integer, ByVal amount As Decimal, ByVal subtotalType As String) As Line
        Dim line As New Line
        line.LineNum = lineCtr.ToString
        line.AmountSpecified = True
        ' With subtotalType "Tax" and amount 12.5, the text is "Tax Subtotal: " followed by 12.5
        ' in the current culture's currency format. With an empty subtotalType, Trim removes the
        ' leading space so the text starts with "Subtotal:".
        line.Description = String.Concat(subtotalType & " Subtotal: ", amount.ToString("C2")).Trim
        line.DetailType = LineDetailTypeEnum.DescriptionOnly
        line.DetailTypeSpecified = True
        'create line detail
        Dim descrLineDetail As New DescriptionLineDetail

        line.AnyIntuitObject = descrLineDetail
        Return line
    End Function

    ''' <summary>
    ''' Maps a Blaze tax type to a QuickBooks item and appends a rounded tax line to the caller's
    ''' invoiceLines. The tax amount is also added to both running totals, and lineCtr is advanced,
    ''' all through ByRef so the caller sees the changes. The return value is empty on success and a
    ''' message when the mapping is missing or an exception occurs.
    ''' </summary>
    Private Function AddTaxLine(ByVal taxItemXref As List(Of AppClassHelper.BlazeXref), ByVal entity As AppClassHelper.BlazeEntity,
                                ByVal BlazeTaxType As String, ByVal txnDate As DateTime, ByVal tax_amount As Decimal,
                                ByRef totalSalesReceiptAmt As Decimal, ByRef netSalesReceiptAmt As Double,
                                ByRef invoiceLines As List(Of Line), ByVal classRefIDTxnLine As String,
                                ByRef lineCtr As Integer, ByVal processingDate As Date) As String

        ' msg is a form-level field shared by the Add* methods. It is cleared first so that a
        ' message left by an earlier call is never returned as this call's result.
        msg = ""
        Try
            ' Find returns the first xref whose BlazeValue equals the tax type exactly, case
            ' included, and Nothing when none matches. When two entries share a value, the first
            ' one wins.
            Dim xref As AppClassHelper.BlazeXref = taxItemXref.Find(Function(x) x.BlazeValue = BlazeTaxType)
            If xref Is Nothing Then
                msg = "Blaze Tax '" & BlazeTaxType & "' is not mapped. Update Settings and reprocess Sales Receipts"
                msg &= " See Log for details. Sales Receipt not added for " & txnDate.ToShortDateString & "."
                summaryList.Add(entity.EntityName, entity.ShopKey, "Invoice/Payments", processingDate, msg)
                LogEntry(logFile, msg, False)
            Else
                ' The counter is advanced before the zero check. A zero tax amount therefore still
                ' uses up a line number even though its line is not added.
                lineCtr += 1

                Dim taxLine As Line = CreateTxnSalesItemLine(xref.QBListID, Math.Round(tax_amount, 2), classRefIDTxnLine, lineCtr)
                ' Tax is rounded to two places with Math.Round's default to-even rule, so 1.245
                ' becomes 1.24. Zero lines are left out of the invoice, yet adding zero to the
                ' totals below changes nothing.
                If taxLine.Amount <> 0 Then invoiceLines.Add(taxLine)
                totalSalesReceiptAmt += taxLine.Amount
                netSalesReceiptAmt += taxLine.Amount
            End If
        Catch ex As Exception
            ' The exception path writes the message to both summary lists and to the log,
            ' including the stack trace. It then returns msg extended with the transaction date.
            msg = "Exception processing Blaze Tax '" & BlazeTaxType & "'."
            summaryList.Add(entity.EntityName, entity.ShopKey, "Invoice/Payments", processingDate, msg & " See logs for more information.")
            summaryErrorList.Add(entity.EntityName, entity.ShopKey, "Invoice/Payments", processingDate, msg & " See logs for more information.")
            LogEntry(logFile, msg & " Error: " & ex.Message, False)
            LogEntry(logFile, msg, True)
            LogEntry(logFile, vbTab & " Error: " & ex.Message, True)
            LogEntry(logFile, vbTab & " Trace: " & ex.StackTrace, True)
            msg &= " See Logs for details. Invoice not added for " & txnDate.ToShortDateString & "."
        End Try
        Return msg
    End Function

    ''' <summary>
    ''' Builds a journal entry line that posts an amount as a debit or credit, given by postingType,
    ''' to an account. Class and department references are attached only when their ids are
    ''' non-empty.
    ''' </summary>
    Private Shared Function CreateTxnJournalEntryLine(ByVal postingType As PostingTypeEnum,
                                                      ByVal accountRefID As String, ByVal amount As Decimal,
                                                      Optional ByVal classRefId As String = "", Optional ByVal departmentRefId As String = "",
                                                      Optional ByVal description As String = "") As Line
        Dim line As New Line

        'set line type
        line.DetailType = LineDetailTypeEnum.JournalEntryLineDetail
        line.DetailTypeSpecified = True

        'create line detail
        Dim jeLineDetail As New JournalEntryLineDetail
        ' PostingType is a value type, so PostingTypeSpecified must be True or the debit/credit
        ' side is not sent.
        jeLineDetail.PostingType = postingType
        jeLineDetail.PostingTypeSpecified = True
        Dim accountRef As New Intuit.Ipp.Data.ReferenceType
        accountRef.Value = accountRefID
        jeLineDetail.AccountRef = accountRef
        If Not String.IsNullOrEmpty(classRefId) Then
            Dim classRef As New Intuit.Ipp.Data.ReferenceType
            classRef.Value = classRefId
            jeLineDetail.ClassRef = classRef
        End If

        If Not String.IsNullOrEmpty(departmentRefId) Then
            Dim deptRef As New Intuit.Ipp.Data.ReferenceType
            deptRef.Value = departmentRefId
            jeLineDetail.DepartmentRef = deptRef
        End If

        line.AnyIntuitObject = jeLineDetail
        line.AmountSpecified = True
        line.Amount = amount
        If Not String.IsNullOrEmpty(description) Then line.Description = description

        Return line
    End Function

    ''' <summary>
    ''' Posts a payment against invoiceId for one payment type's net amount, but only when the
    ''' amount is above zero. Zero or negative amounts return an empty string, and negative ones are
    ''' covered by AddCreditMemo. An unmapped payment type returns a message telling the user to add
    ''' the payment manually.
    ''' </summary>
    Private Function AddPaymentLine(ByVal _qBOnlineHelper As QBOnlineHelper.QBOnlineHelper, ByVal _authTicketInfo As QBOnlineHelper.QBOnlineHelper.AuthTicketInfo, ByVal entity As AppClassHelper.BlazeEntity,
                                          ByVal BlazePaymentType As String, ByVal txnDate As DateTime, ByVal netPayTypeAmount As Double, ByVal invoiceId As String, ByVal processingDate As Date, ByVal DepositBreak As String) As String
        msg = ""
        If netPayTypeAmount > 0 Then
            Try
                Dim xref As AppClassHelper.PaymentXref = entity.PaymentItemXref.Find(Function(x) x.BlazeValue = BlazePaymentType)
                If xref Is Nothing Then
                    msg = "Blaze Payment Type '" & BlazePaymentType & "' is not mapped. Manually add a payment for " & netPayTypeAmount.ToString("C2")
                    summaryList.Add(entity.EntityName, entity.ShopKey, "Invoice/Payments", processingDate, msg)
                    LogEntry(logFile, msg, False)
                Else
                    ' CreatePayment only builds the object, and nothing is sent until the Add call
                    ' below.
                    Dim qboPayment As Intuit.Ipp.Data.Payment = CreatePayment(invoiceId, entity.QBReceiptCustomerItemID, xref.QBDepositAccountListID, xref.QBPaymentMethodListID, txnDate, netPayTypeAmount, DepositBreak)
                    Try
                        ' When realmId is empty the payment is built but never posted. msg then
                        ' stays empty, so the caller sees the same result as a success that
                        ' produced no message.
                        If Not String.IsNullOrEmpty(_authTicketInfo.realmId) Then
                            qboPayment = _qBOnlineHelper.Add(Of Intuit.Ipp.Data.Payment)(_authTicketInfo, qboPayment)
                            msg = "Payment applied for net " & BlazePaymentType & " receipts. Payment amount " & qboPayment.TotalAmt.ToString("C2")
                            summaryList.Add(entity.EntityName, entity.ShopKey, "Invoice/Payments", processingDate, msg)
                            LogEntry(logFile, msg, False)
                        End If
                    Catch ex As Exception
                        ' Service errors here are shown in a message box and returned rather than
                        ' written to the summary lists, unlike the outer handler.
                        msg = "There was an Error accessing QuickBooks Online for " & BlazePaymentType & " payment " & vbLf & vbLf & ex.Message
                        If ex.InnerException IsNot Nothing AndAlso Not String.IsNullOrEmpty(ex.InnerException.Message) Then msg &= vbLf & vbLf & "Inner Exception " & ex.InnerException.Message
                        MessageBox.Show(msg, "File Selection", MessageBoxButtons.OK)
                    End Try
                End If
            Catch ex As Exception
                msg = "Exception processing Blaze Payment Type '" & BlazePaymentType & "'. See logs for more information."
                summaryList.Add(entity.EntityName, entity.ShopKey, "Invoice/Payments", processingDate, msg)
                summaryErrorList.Add(entity.EntityName, entity.ShopKey, "Invoice/Payments", processingDate, msg)
                msg = "Exception processing blaze Payment Type '" & BlazePaymentType & "'."
                LogEntry(logFile, msg, True)
                LogEntry(logFile, vbTab & " Error: " & ex.Message, True)
                LogEntry(logFile, vbTab & " Trace: " & ex.StackTrace, True)
                msg &= " See Logs for details. Sales Receipt not added for " & txnDate.ToShortDateString & "."
            End Try
        End If
        Return msg
    End Function

    ''' <summary>
    ''' For a payment type whose net amount is below zero, adds a credit memo for the invoice's
    ''' customer, dated on the invoice date. Its two lines cancel each other: for a net of -25.50,
    ''' the offset item gets 25.50 and the refund item gets -25.50, so the memo totals zero. Amounts
    ''' of zero or above return an empty string.
    ''' </summary>
    Private Function AddCreditMemo(ByVal _qBOnlineHelper As QBOnlineHelper.QBOnlineHelper, ByVal _authTicketInfo As QBOnlineHelper.QBOnlineHelper.AuthTicketInfo, ByVal entity As AppClassHelper.BlazeEntity,
                                   ByVal invoice As Intuit.Ipp.Data.Invoice,
                                   ByVal BlazePaymentType As String, ByVal netPayTypeAmount As Double, ByVal classTrackingPerTxn As Boolean, ByVal departmentTrackingEnabled As Boolean, ByVal processingDate As Date) As String
        msg = ""
        If netPayTypeAmount < 0 Then
            Try
                Dim xref As AppClassHelper.PaymentXref = entity.PaymentItemXref.Find(Function(x) x.BlazeValue = BlazePaymentType)
                If xref Is Nothing Then
                    msg = "Blaze Payment Type '" & BlazePaymentType & "' is not mapped. Update Settings and reprocess Invoices/Payments"
                    summaryList.Add(entity.EntityName, entity.ShopKey, "Invoice/Payments", processingDate, msg)
                    LogEntry(logFile, msg, False)
                Else
                    ' The memo is built in full before any service call, so a mapping failure
                    ' above means nothing is sent.
                    Dim creditMemoToAdd As CreditMemo = New CreditMemo
                    Dim lines As New List(Of Intuit.Ipp.Data.Line)

                    Dim cm_CustomerRef As New Intuit.Ipp.Data.ReferenceType
                    cm_CustomerRef.Value = entity.QBReceiptCustomerItemID
                    creditMemoToAdd.CustomerRef = cm_CustomerRef

                    ' A class reference is set on the memo header only when per-transaction class
                    ' tracking is on and the entity has a class id. The lines below always receive
                    ' entity.QBClassID, which CreateTxnSalesItemLine skips when it is empty.
                    If classTrackingPerTxn = True Then
                        If Not String.IsNullOrEmpty(entity.QBClassID) Then
                            Dim classRef As New Intuit.Ipp.Data.ReferenceType
                            classRef.Value = entity.QBClassID
                            creditMemoToAdd.ClassRef = classRef
                        End If
                    End If

                    If departmentTrackingEnabled Then
                        If Not String.IsNullOrEmpty(entity.QBDepartmentID) Then
                            Dim classRef As New Intuit.Ipp.Data.ReferenceType
                            classRef.Value = entity.QBDepartmentID
                            creditMemoToAdd.DepartmentRef = classRef
                        End If
                    End If

                    ' Only the date part of the invoice date is used, with its flag set so that
                    ' the date is serialized.
                    creditMemoToAdd.TxnDate = invoice.TxnDate.Date
                    creditMemoToAdd.TxnDateSpecified = True

                    ' Negating the negative net gives a positive amount on the offset item. The
                    ' description ties the memo back to the invoice number and date.
                    Dim txnLine As Intuit.Ipp.Data.Line = CreateTxnSalesItemLine(xref.QBPaymentOffsetListID, Math.Round(-netPayTypeAmount, 2), entity.QBClassID, 0, "Adjustment For Invoice " & invoice.DocNumber & " (" & invoice.TxnDate.ToShortDateString & ") negative " & BlazePaymentType & " receipts")
                    lines.Add(txnLine)

                    ' This line carries the negative net unchanged, so the two lines net to zero
                    ' after rounding.
                    txnLine = CreateTxnSalesItemLine(xref.QBRefundItemListID, Math.Round(netPayTypeAmount, 2), entity.QBClassID, 0, "Adjustment For Invoice " & invoice.DocNumber & " (" & invoice.TxnDate.ToShortDateString & ") negative " & BlazePaymentType & " receipts")
                    lines.Add(txnLine)

                    creditMemoToAdd.Line = lines.ToArray

                    Try
                        If Not String.IsNullOrEmpty(_authTicketInfo.realmId) Then
                            creditMemoToAdd = _qBOnlineHelper.Add(Of Intuit.Ipp.Data.CreditMemo)(_authTicketInfo, creditMemoToAdd)
                            msg = "Credit Memo For negative Cash added. Negative cash amount " & netPayTypeAmount.ToString("C2")
                            summaryList.Add(entity.EntityName, entity.ShopKey, "Invoice/Payments", processingDate, msg)
                            LogEntry(logFile, msg, False)
                        End If
                    Catch ex As Exception
                        msg = "There was an Error accessing QuickBooks Online While adding negative " & BlazePaymentType & " Credit Memo" & vbLf & vbLf & ex.Message
                        If ex.InnerException IsNot Nothing AndAlso Not String.IsNullOrEmpty(ex.InnerException.Message) Then msg &= vbLf & vbLf & "Inner Exception " & ex.InnerException.Message
                        MessageBox.Show(msg, "File Selection", MessageBoxButtons.OK)
                    End Try
                End If
            Catch ex As Exception
                msg = "Exception error creating a " & BlazePaymentType & " adjustment Credit Memo. See logs for more information."
                summaryList.Add(entity.EntityName, entity.ShopKey, "Invoice/Payments", processingDate, msg)
                summaryErrorList.Add(entity.EntityName, entity.ShopKey, "Invoice/Payments", processingDate, msg)
                msg = "Exception error creating a " & BlazePaymentType & " adjustment Credit Memo: " & ex.Message
                LogEntry(logFile, msg & ex.StackTrace, True)
            End Try
        End If
        Return msg
    End Function

    ''' <summary>
    ''' Builds a payment for the customer, deposit account and payment method that applies the whole
    ''' amount to a single invoice. DepositBreak is stored as the private note.
    ''' </summary>
    Private Function CreatePayment(ByVal invoiceId As String, ByVal CustRefId As String, ByVal depositToId As String, ByVal paymentMethodId As String,
                                   ByVal txnDate As DateTime, ByVal amount As Double, DepositBreak As String) As Intuit.Ipp.Data.Payment
        Dim newPayment As Intuit.Ipp.Data.Payment = New Intuit.Ipp.Data.Payment
        Dim customerRef As New Intuit.Ipp.Data.ReferenceType
        customerRef.Value = CustRefId
        newPayment.CustomerRef = customerRef
        Dim depositRef As New Intuit.Ipp.Data.ReferenceType
        depositRef.Value = depositToId
        newPayment.DepositToAccountRef = depositRef
        ' Only the date part of txnDate is kept, so any time of day is dropped.
        newPayment.TxnDate = txnDate.Date
        newPayment.TxnDateSpecified = True
        Dim paymentMethodRef As New Intuit.Ipp.Data.ReferenceType
        paymentMethodRef.Value = paymentMethodId
        newPayment.PaymentMethodRef = paymentMethodRef

        newPayment.PrivateNote = DepositBreak

        ' The same two-place rounding is applied to the total and to the single line, so the two
        ' amounts always match.
        newPayment.TotalAmt = Math.Round(amount, 2)
        newPayment.TotalAmtSpecified = True

        Dim newPaymentLines As New List(Of Intuit.Ipp.Data.Line)
        ' The Double amount becomes a Decimal when passed to CreateTxnPaymentLine, after rounding.
        Dim newPaymentLine As Intuit.Ipp.Data.Line = CreateTxnPaymentLine(invoiceId, Math.Round(amount, 2))
        newPaymentLines.Add(newPaymentLine)

        newPayment.Line = newPaymentLines.ToArray

        Return newPayment
    End Function

    ''' <summary>
    ''' Builds the payment's one line. The link to the invoice lives in LinkedTxn, not in the detail
    ''' object, which stays empty.
    ''' </summary>
    Private Shared Function CreateTxnPaymentLine(ByVal invoiceId As String, ByVal amount As Decimal) As Line
        Dim line As New Line

        'set line type
        line.DetailType = LineDetailTypeEnum.PaymentLineDetail
        line.DetailTypeSpecified = True
        'create line detail
        Dim paymentItemLineDetail As New PaymentLineDetail


        line.AnyIntuitObject = paymentItemLineDetail
        line.AmountSpecified = True
        line.Amount = amount
        ' TxnType is the enum name as text, so the link identifies the target as an Invoice by id.
        Dim linkedTxnsList As New List(Of LinkedTxn)
        Dim linkedTxnItem1 As New LinkedTxn
        linkedTxnItem1.TxnId = invoiceId
        linkedTxnItem1.TxnType = TxnTypeEnum.Invoice.ToString
        linkedTxnsList.Add(linkedTxnItem1)
        line.LinkedTxn = linkedTxnsList.ToArray

        Return line
    End Function

    ''' <summary>
    ''' Returns the vendor from the Add call on success, or Nothing when the Add fails. Errors are
    ''' caught and logged here rather than thrown to the caller.
    ''' </summary>
    Private Function AddVendor(ByVal _authTicketInfo As QBOnlineHelper.QBOnlineHelper.AuthTicketInfo, ByVal _qBOnlineHelper As QBOnlineHelper.QBOnlineHelper,
                               ByVal entity As AppClassHelper.BlazeEntity, ByVal vendorName As String,
                               ByVal vendorRow As DataRow,
                               ByVal processType As String, ByVal processingDate As Date) As Vendor
        ' Maps a vendor data row to a QuickBooks vendor. The row must contain contact, phone,
        ' email and address columns, and each is trimmed and skipped when blank.
        Dim vendor As New Vendor

        vendor.DisplayName = vendorName
        vendor.Active = True
        vendor.ActiveSpecified = True

        ' ToString turns a DBNull cell into an empty string, so a null cell is treated the same as
        ' a blank one.
        If Not String.IsNullOrEmpty(vendorRow.Item("contact").ToString.Trim) Then vendor.ContactName = vendorRow.Item("contact").ToString.Trim

        If Not String.IsNullOrEmpty(vendorRow.Item("phone").ToString.Trim) Then
            Dim phone As New Intuit.Ipp.Data.TelephoneNumber
            phone.FreeFormNumber = vendorRow.Item("phone").ToString.Trim
            vendor.PrimaryPhone = phone
        End If

        If Not String.IsNullOrEmpty(vendorRow.Item("email").ToString.Trim) Then
            Dim email As New Intuit.Ipp.Data.EmailAddress
            email.Address = vendorRow.Item("email").ToString.Trim
            vendor.PrimaryEmailAddr = email
        End If

        If Not String.IsNullOrEmpty(vendorRow.Item("address").ToString.Trim) Then
            ' The address is split on commas into up to five lines. For example, "12 Main St,
            ' Suite 4, Springfield" fills Line1 to Line3 with the trimmed parts.
            Dim addrLines As String() = vendorRow.Item("address").ToString.Trim.Split(","c)
            Dim vendorAddress As Intuit.Ipp.Data.PhysicalAddress = New Intuit.Ipp.Data.PhysicalAddress
            For i As Integer = 0 To addrLines.Length - 1
                Select Case i
                    Case 0
                        vendorAddress.Line1 = addrLines(i).Trim
                    Case 1
                        vendorAddress.Line2 = addrLines(i).Trim
                    Case 2
                        vendorAddress.Line3 = addrLines(i).Trim

                    Case 3
                        vendorAddress.Line4 = addrLines(i).Trim

                    Case 4
                        vendorAddress.Line5 = addrLines(i).Trim
                    ' Each component past the fifth adds a log entry and a summary entry, and its
                    ' text is not stored on the address.
                    Case Else
                        LogEntry(logFile, entity.EntityName & " Vendor '" & vendorName & "' Address has more than 5 components in Blaze. Review results in QuickBooks.", False)
                        summaryList.Add(entity.EntityName, entity.ShopKey, processType, processingDate, msg)
                        LogEntry(logFile, msg, False)
                End Select
            Next
            vendor.BillAddr = vendorAddress
        End If

        Try
            ' On success, the vendor returned by the service replaces the local one. On failure,
            ' the Catch sets it to Nothing, which the check below relies on.
            vendor = _qBOnlineHelper.Add(Of Vendor)(_authTicketInfo, vendor)
        Catch ex As Exception
            ' The vendor was not stored, so none is handed back.
            vendor = Nothing
            msg = "Vendor not added: QuickBooks SDK error while processing " & entity.EntityName & ", Vendor " & vendorName
            summaryList.Add(entity.EntityName, entity.ShopKey, processType, processingDate, msg & ". See logs for more information.")
            summaryErrorList.Add(entity.EntityName, entity.ShopKey, processType, processingDate, msg & ". See logs for more information.")
            LogEntry(logFile, msg, False)
            LogEntry(logFile, "Error message: " & ex.Message, True)
            LogEntry(logFile, "Stack Trace: " & ex.StackTrace, True)
            If ex.InnerException IsNot Nothing AndAlso Not String.IsNullOrEmpty(ex.InnerException.Message) Then
                LogEntry(logFile, vbTab & "Inner Exception: " & ex.InnerException.Message, True)
            End If
        End Try
        ' A success message is written only when the Add call returned an object.
        If vendor IsNot Nothing Then
            msg = entity.EntityName & " Vendor '" & vendorName & "' has been added to QuickBooks."
            summaryList.Add(entity.EntityName, entity.ShopKey, processType, processingDate, msg)
            LogEntry(logFile, msg, False)
        End If
        Return vendor
    End Function

    ''' <summary>
    ''' Fetches a product from the Blaze API for the shop. The function has no declared return type,
    ''' so it returns Object, and any exception during the call becomes Nothing.
    ''' </summary>
    Private Function GetProduct(ByVal ProductID As String, ByVal ShopKey As String)
        Dim prod As BlazeAPIHelper.BlazeAPI.APIProduct.Product
        Try
            prod = BlazeAPIHelper.BlazeAPI.APIProduct.GetProduct("YOUR_BLAZE_PARTNER_KEY", ShopKey, ProductID)
        Catch ex As Exception
            prod = Nothing
        End Try

        Return prod
    End Function

    ''' <summary>
    ''' Produces a vendor name of at most 41 characters with everything from the first colon onward
    ''' removed. For example, "Acme Supply:West" becomes "Acme Supply".
    ''' </summary>
    Private Function AdjustVendorName(ByVal fullName As String) As String
        Dim vendorName As String = fullName

        ' Truncation happens before the colon search, so a colon past position 41 has no effect.
        If fullName.Length > 41 Then vendorName = fullName.Substring(0, 41)

        ' A colon at index 0 produces an empty name, which the caller has to handle. IndexOf
        ' returning -1 leaves the name as it is.
        Dim i As Integer = vendorName.IndexOf(":")
        If i > 0 Then
            vendorName = vendorName.Substring(0, i)
        ElseIf i = 0 Then
            vendorName = ""
        End If

        Return vendorName
    End Function

    ''' <summary>
    ''' Turning on single-date mode shows both date pickers and turns cutoff-date mode off. Turning
    ''' it off hides the pickers and restores the buttons and labels from the selected location's
    ''' last-processed dates.
    ''' </summary>
    Private Sub cbSingleDate_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbSingleDate.CheckedChanged
        If cbSingleDate.Checked Then
            Label2.Visible = True
            dtReceipts.Visible = True
            dtReceipts.Checked = True
            dtBills.Visible = True
            dtBills.Checked = True
            ' Setting cutoff mode to False raises its CheckedChanged handler, which hides the
            ' cutoff controls. The two options are kept mutually exclusive this way.
            cbCutoffDate.Checked = False
            lblCutoffDate.Visible = False
            dtpCutoffDate.Visible = False
            btnProcessBills.Enabled = True
            btnProcessReceipts.Enabled = True
        Else
            Label2.Visible = False
            dtReceipts.Visible = False
            dtReceipts.Checked = False
            dtBills.Visible = False
            dtBills.Checked = False
            ' The cast assumes a BlazeEntity is selected in cmbSelectLocation whenever single-date
            ' mode is turned off.
            SetButtonAndDate(lblReceiptsProcessed, btnProcessReceipts, CType(cmbSelectLocation.SelectedItem, AppClassHelper.BlazeEntity).ReceiptLastProcessed, dtReceipts)
            SetButtonAndDate(lblBillsProcessed, btnProcessBills, CType(cmbSelectLocation.SelectedItem, AppClassHelper.BlazeEntity).BillLastProcessed, dtBills)
        End If

        ' new TimeSpan(1) is one tick, so midnight today minus one tick lands on the last instant
        ' of yesterday, and .Date then gives yesterday at midnight. This runs on both branches.
        Dim yesterday As Date = Date.Today.Subtract(New TimeSpan(1))
        Dim dateValue As Date = yesterday.Date
        dtReceipts.Value = dateValue
        dtBills.Value = dateValue
        dtReceipts.Refresh()
        dtBills.Refresh()
    End Sub

    ''' <summary>
    ''' Turning on cutoff mode unchecks single-date mode, which runs that handler's off branch, and
    ''' then hides the single-date pickers.
    ''' </summary>
    Private Sub cbCutoffDate_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbCutoffDate.CheckedChanged
        If cbCutoffDate.Checked Then
            lblCutoffDate.Visible = True
            dtpCutoffDate.Visible = True
            cbSingleDate.Checked = False
            Label2.Visible = False
            dtReceipts.Visible = False
            dtBills.Visible = False
        Else
            lblCutoffDate.Visible = False
            dtpCutoffDate.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Lets the user choose a log or summary file from the log folder and opens it with its
    ''' associated program. Any exception is shown in a message box with its stack trace.
    ''' </summary>
    Private Sub ViewLogFilesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ViewLogFilesToolStripMenuItem.Click
        Dim logFileDialog As New OpenFileDialog
        Try
            logFileDialog.AddExtension = True
            logFileDialog.InitialDirectory = logFolder
            ' One filter entry matches both .log files and .xlsx summaries.
            logFileDialog.Filter = "Logs and Summaries|*.log; *.xlsx"

            Dim result As DialogResult = logFileDialog.ShowDialog()

            If result = DialogResult.OK Then
                If logFileDialog.CheckFileExists And logFileDialog.CheckPathExists Then
                    System.Diagnostics.Process.Start(logFileDialog.FileName)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show("Exception when attempting to access the Log files" & vbLf & vbLf & "Message: " & ex.Message & vbLf & vbLf & "Stack Trace: " & ex.StackTrace.ToString, "Log FIles Error", MessageBoxButtons.OK)
        End Try

    End Sub

    ''' <summary>
    ''' Resets the bar for a new run. A maximum below the minimum is raised to the minimum so the
    ''' bar never gets an invalid range.
    ''' </summary>
    Private Sub SetupProgressBar(ByVal progressBar As ProgressBar, ByVal minValue As Integer, ByVal maxValue As Integer)
        'PROGRESS BAR
        progressBar.Minimum = minValue
        ' For example, min 0 and max -1 becomes a 0..0 range, which IncrementProgressBar then
        ' shows as 100%.
        If maxValue < minValue Then maxValue = minValue
        progressBar.Maximum = maxValue
        progressBar.Value = minValue
        progressBar.Visible = True
    End Sub

    ''' <summary>
    ''' Steps the bar by one and draws a caption such as "3 of 10 (30%)" centered on it.
    ''' ProgressBar.Increment stops at Maximum, so the count never passes it.
    ''' </summary>
    Private Sub IncrementProgressBar(ByVal progressBar As ProgressBar)
        progressBar.Increment(1)
        'Update the caption with the current percentage.
        Dim percentComplete As Integer

        ' An empty range is reported as 100% instead of dividing by zero.
        If progressBar.Maximum - progressBar.Minimum > 0 Then
            ' The division yields a Double that is rounded when stored in the Integer. For
            ' example, 1 of 3 gives 33.33 and is stored as 33.
            percentComplete = (progressBar.Value - progressBar.Minimum) / (progressBar.Maximum - progressBar.Minimum) * 100
        Else
            percentComplete = 100
        End If

        Dim stringText As String = ""

        'Display the caption in the center of the progress bar.
        stringText = progressBar.Value.ToString + " of " + progressBar.Maximum.ToString + " (" + percentComplete.ToString + "%)"

        ' The text is drawn straight onto the control's surface and is not kept, so the next
        ' repaint of the bar removes it.
        Using gfx As Graphics = progressBar.CreateGraphics()
            gfx.DrawString(stringText, SystemFonts.DefaultFont,
            Brushes.Black,
            New PointF(progressBar.Width / 2 - (gfx.MeasureString(stringText,
            SystemFonts.DefaultFont).Width / 2.0F),
            progressBar.Height / 2 - (gfx.MeasureString(stringText,
            SystemFonts.DefaultFont).Height / 2.0F)))
        End Using

    End Sub

    ''' <summary>
    ''' Clearing ActiveQBORealmID marks the app as disconnected. Refresh forces the label to repaint
    ''' right away even while the UI thread is busy.
    ''' </summary>
    Private Sub CloseQBO()
        lblQBFileStatus.ForeColor = Color.Red
        lblQBFileStatus.Text = "Closing QBO Connection"
        lblQBFileStatus.Refresh()

        ActiveQBORealmID = ""

        lblQBFileStatus.ForeColor = Color.Red
        lblQBFileStatus.Text = "Not connected"
        lblQBFileStatus.Refresh()
    End Sub

    ''' <summary>
    ''' Designer-pattern Dispose: it releases the component container when disposing, and the
    ''' Finally makes sure the base Form always disposes as well.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
