Imports Intuit.Ipp.Data

Public Class ReceiptsTests

    Private Shared Function Invoices() As Dictionary(Of Date, Invoice)
        ' Keys each invoice by its date; two invoices on one date would make ToDictionary throw,
        ' so a caller expects at most one per day.
        Return Query(Of Invoice)("SELECT * FROM Invoice").ToDictionary(Function(i) i.TxnDate)
    End Function

    Private Shared Function Journal(day As Date) As String
        ' Exactly one journal entry must exist on the day; its lines render as posting type,
        ' account id and amount joined by "|", e.g. "Debit 5=15.00".
        Dim cogs = Query(Of JournalEntry)("SELECT * FROM JournalEntry WHERE TxnDate = '" & day.ToString("yyyy-MM-dd") & "'").Single
        Assert.Equal("Sales COGS", cogs.PrivateNote)
        Return String.Join("|", cogs.Line.Select(Function(l) CType(l.AnyIntuitObject, JournalEntryLineDetail).PostingType.ToString & " " &
                                                             CType(l.AnyIntuitObject, JournalEntryLineDetail).AccountRef.Value & "=" & l.Amount.ToString("0.00")))
    End Function

    Private Shared Function SalesLines(invoice As Invoice) As IEnumerable(Of SalesItemLineDetail)
        ' Keeps only item lines, dropping lines of any other detail kind.
        Return invoice.Line.Where(Function(l) TypeOf l.AnyIntuitObject Is SalesItemLineDetail).Select(Function(l) CType(l.AnyIntuitObject, SalesItemLineDetail))
    End Function

    Private Shared Function Payments(day As Date) As String
        ' Renders each payment of the day as payment method id=total; 80, 81 and 82 are the Cash,
        ' Credit Card and Debit Card methods in NewEntity.
        Return String.Join(" ", Query(Of Payment)("SELECT * FROM Payment WHERE TxnDate = '" & day.ToString("yyyy-MM-dd") & "'").
                                Select(Function(p) p.PaymentMethodRef.Value & "=" & p.TotalAmt.ToString("0.00")))
    End Function

    <Fact>
    Public Sub ReceiptsPostsEachDay()
        Dim main = OpenMain(NewEntity())
        Assert.Equal("Sales Receipt processing Is completed", Run(main, main.btnProcessReceipts, cutoff:=SecondDay))

        Dim posted = Invoices()
        Assert.Equal(109.84D, posted(FirstDay).TotalAmt)
        Assert.Equal(128.55D, posted(SecondDay).TotalAmt)
        ' Each day is one invoice for customer 70 on class 50, the entity's receipt customer and
        ' class.
        Assert.Equal("70", posted(FirstDay).CustomerRef.Value)
        Assert.Equal("50", posted(FirstDay).ClassRef.Value)
        ' Day one: cash less change and the cash refund, the card with its tip, the debit delivery.
        Assert.Equal("80=54.00 81=18.53 82=37.31", Payments(FirstDay))
        Assert.Equal("80=101.00 81=27.55", Payments(SecondDay))
        ' Each tax of the day goes to its item: city, county, state, federal, AL and NAL excise.
        Assert.Equal({"29=1.20", "30=0.60", "31=4.35", "32=0.50", "33=1.00", "34=9.00"},
                     posted(SecondDay).Line.Where(Function(l) TypeOf l.AnyIntuitObject Is SalesItemLineDetail).
                         Select(Function(l) CType(l.AnyIntuitObject, SalesItemLineDetail).ItemRef.Value & "=" & l.Amount.ToString("0.00")).
                         Where(Function(l) l >= "29" AndAlso l < "35").OrderBy(Function(l) l))
        Dim payment = Query(Of Payment)("SELECT * FROM Payment").First
        Assert.Equal(LineDetailTypeEnum.PaymentLineDetail, payment.Line.Single.DetailType)
        ' A payment is applied to its day's invoice through a single linked line.
        Assert.Equal(posted(FirstDay).Id, payment.Line.Single.LinkedTxn.Single.TxnId)
        ' Day two's debit refund leaves a negative debit total, moved by a credit memo.
        Assert.Equal({SecondDay}, Query(Of CreditMemo)("SELECT * FROM CreditMemo").Select(Function(c) c.TxnDate))

        ' Flower costs move from asset account 3 to cost account 5 and Edibles costs from 4 to 6,
        ' 15.00 and 18.00 on the first day.
        Assert.Equal("Debit 5=15.00|Credit 3=15.00|Debit 6=18.00|Credit 4=18.00", Journal(FirstDay))
        ' The cutoff becomes the saved last processed date.
        Assert.Equal(SecondDay, SavedEntity.ReceiptLastProcessed)
    End Sub

    <Fact>
    Public Sub HiddenRunPostsEveryEntity()
        ' The first entity's shop is no longer served; the entity after it is still posted.
        Dim closed = NewEntity()
        closed.EntityName = "Petaluma"
        closed.ShopKey = "CLOSED-SHOP"
        Dim main = OpenMain(closed, NewEntity())
        ' Setting the private hideGUI field makes AutoProcess run without message boxes, as the
        ' empty Texts checks.
        SetField(main, "hideGUI", True)
        main.cbCutoffDate.Checked = True
        main.dtpCutoffDate.Value = FirstDay
        Using boxes As New Dialogs
            Dim ui = UiContext.Current
            ' WaitAll is given the Task that AutoProcess returns and waits for it.
            ui.WaitAll(CType(CallPrivate(main, "AutoProcess"), Task))
            Assert.Empty(boxes.Texts)
        End Using
        Assert.Equal({FirstDay}, Invoices.Keys)
        ' Only the Santa Rosa entity posts: one invoice for FirstDay and the two purchase orders
        ' due that day.
        Assert.Equal(2, Query(Of Bill)("SELECT * FROM Bill").Count)
        Assert.Contains("Invalid shop key", ReadLog)
        Assert.Contains("Begin Processing Entity Santa Rosa", ReadLog)
        Assert.Contains("Processing Completed", ReadLog)
    End Sub

    <Fact>
    Public Sub DayAlreadyPostedIsNotPostedAgainForTheSameCustomer()
        Dim main = OpenMain(NewEntity())
        ' The customer's invoice of that day with no class, as posted before class tracking.
        Store(New Invoice With {.CustomerRef = New ReferenceType With {.Value = "70"}, .TxnDate = FirstDay, .TxnDateSpecified = True, .Line = {}})
        ' The classless invoice does not count as this customer's posting, so the first run posts
        ' one with class 50 and the second finds it.
        Run(main, main.btnProcessReceipts, singleDate:=FirstDay)
        Dim shown = Run(main, main.btnProcessReceipts, singleDate:=FirstDay)
        Assert.Contains("already exists for " & FirstDay.ToShortDateString, shown)
        Assert.Single(Query(Of Invoice)("SELECT * FROM Invoice").Where(Function(i) i.ClassRef IsNot Nothing))
        ' A single date leaves the saved date as it was.
        Assert.Equal(FirstDay.AddDays(-1), SavedEntity.ReceiptLastProcessed)

        ' Another customer has no invoice that day, so it is posted for that one.
        Dim entity = SavedEntity()
        ' SaveSetup rewrites the settings file, so the next click uses customer 71.
        entity.QBReceiptCustomerItemID = "71"
        SaveSetup(entity)
        Run(main, main.btnProcessReceipts, singleDate:=FirstDay)
        ' Three invoices on FirstDay: the stored classless one, customer 70's and customer 71's.
        Assert.Equal(3, Query(Of Invoice)("SELECT * FROM Invoice WHERE TxnDate = '2026-12-01'").Count)
        Assert.Single(Query(Of Invoice)("SELECT * FROM Invoice WHERE CustomerRef = '71'"))
    End Sub

    <Fact>
    Public Sub UnmappedPaymentTypeStopsTheInvoice()
        Dim entity = NewEntity()
        ' Without a Debit Card mapping the first day, which has a debit delivery, cannot be
        ' invoiced, and the saved date stays put.
        entity.PaymentItemXref.RemoveAll(Function(x) x.BlazeValue = "Debit Card")
        Dim main = OpenMain(entity)
        Dim shown = Run(main, main.btnProcessReceipts, cutoff:=FirstDay, answer:=DialogResult.No)
        Assert.Contains("Payment Method: Debit Card Not setup.  Invoice Not created for " & FirstDay.ToShortDateString, shown)
        Assert.Empty(Invoices)
        Assert.Equal(FirstDay.AddDays(-1), SavedEntity.ReceiptLastProcessed)
    End Sub

    <Fact>
    Public Sub TaxTypeNotIncludedStopsTheInvoice()
        Dim entity = NewEntity()
        ' Excluding the State tax item stops the invoice with a message naming it.
        entity.TaxItemXref.Single(Function(x) x.BlazeValue = "State").Include = False
        Dim main = OpenMain(entity)
        Assert.Contains("Invoice not created.  Tax Item not setup for: State", Run(main, main.btnProcessReceipts, cutoff:=FirstDay))
        Assert.Empty(Invoices)
    End Sub

    <Fact>
    Public Sub RefundsComeOffTheDaysTotalsOnce()
        ' Day two's refund takes back edibles with city tax in their price, paid back on two debit
        ' payments.
        Dim entity = NewEntity()
        ' The changed shop is served under its own key, so the sample shop stays as it was for
        ' other tests.
        entity.ShopKey = ShopWith("REFUND-SHOP",
            Sub(shop)
                Dim refund = shop("transactions").Single(Function(t) CStr(t("id")) = "trans-1008")
                Dim item = refund("cart")("items")(0)
                item("productId") = "prod-gummies"
                item("cogs") = 10
                item("taxResult")("totalCityPreTax") = 2
                ' Each amount field of the first payment becomes 25.05, and the copy added next
                ' makes a second equal payment, 50.10 paid back in all.
                For Each amount In {"amount", "paymentReceived", "total"}
                    refund("payments")(0)(amount) = 25.05
                Next
                CType(refund("payments"), Newtonsoft.Json.Linq.JArray).Add(refund("payments")(0).DeepClone)
            End Sub)
        entity.SeparateTax = True
        entity.ShowReturn = True
        ' Edibles share the flower cost of goods account.
        entity.ProductXref.Single(Function(x) x.BlazeValue = "Edibles").QBCostOfGoodsSoldListID = "5"
        Dim main = OpenMain(entity)
        Run(main, main.btnProcessReceipts, singleDate:=SecondDay)

        ' The refund line is what was paid back less the tax in the price, taken off once.
        Dim invoice = Query(Of Invoice)("SELECT * FROM Invoice").Single
        ' 50.10 paid back less the 2.00 of city tax in the price gives the -48.10 line on item 27,
        ' the entity's return item.
        Assert.Equal(-48.1D, invoice.Line.Single(Function(l) TypeOf l.AnyIntuitObject Is SalesItemLineDetail AndAlso
                                                            CType(l.AnyIntuitObject, SalesItemLineDetail).ItemRef.Value = "27").Amount)
        ' The edibles' net refund is netted on the shared account, so the entry balances.
        Assert.Equal("Debit 5=28.00|Credit 3=30.00|Debit 4=2.00", Journal(SecondDay))
    End Sub

    <Fact>
    Public Sub BreakoutByClassPostsEachConsumerTypeOnItsClass()
        Dim entity = NewEntity()
        entity.ShopKey = ShopWith("MEDICAL-SHOP",
            Sub(shop) shop("transactions").Single(Function(t) CStr(t("id")) = "trans-1007")("cart")("consumerType") = "MedicinalState")
        entity.BreakoutAdultMedical = True
        entity.GroupAdultMedicalBy = "Class"
        entity.GroupMedicalThirdPartyBy = "With Adult"
        entity.AdultUseSuffix = "REC"
        entity.MedUseSuffix = "MED"
        Dim main = OpenMain(entity)
        ' The Medical Use class is stored after OpenMain, and item 41, the Edibles item, must land
        ' on its id.
        Dim medical = Store(New [Class] With {.FullyQualifiedName = "Medical Use", .Active = True})
        Run(main, main.btnProcessReceipts, singleDate:=SecondDay)
        Dim lines = SalesLines(Query(Of Invoice)("SELECT * FROM Invoice").Single)
        Assert.Equal(medical.Id, lines.Single(Function(l) l.ItemRef.Value = "41").ClassRef.Value)
    End Sub

    <Fact>
    Public Sub WithoutEntitiesNothingCanBeProcessed()
        Dim main = OpenMain()
        ' With no entity saved, both process buttons stay disabled.
        Assert.False(main.btnProcessReceipts.Enabled)
        Assert.False(main.btnProcessBills.Enabled)
    End Sub

    <Fact>
    Public Sub CutoffBeforeTheLastProcessedDatePostsNothing()
        Dim main = OpenMain(NewEntity())
        ' The saved date is FirstDay less one; a cutoff one day before that is refused and nothing
        ' posts.
        Assert.Contains("Cutoff Date Is before the last processed Date", Run(main, main.btnProcessReceipts, cutoff:=FirstDay.AddDays(-1)))
        Assert.Empty(Invoices)
    End Sub
End Class
