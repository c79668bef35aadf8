Imports Intuit.Ipp.Data

Public Class BillsTests

    Private Shared Function Lines(bill As Bill) As String
        ' Renders each line as account id=amount in line order, e.g. "3=370.00"; every line is
        ' cast to AccountBasedExpenseLineDetail, so a line of any other detail kind ends the test
        ' with a cast error.
        Return String.Join(" ", bill.Line.Select(Function(l) CType(l.AnyIntuitObject, AccountBasedExpenseLineDetail).AccountRef.Value & "=" & l.Amount.ToString("0.00")))
    End Function

    <Fact>
    Public Sub BillsPostsOneBillPerPurchaseOrder()
        Dim main = OpenMain(NewEntity())
        ' A cutoff of SecondDay takes in the purchase orders of both sample days, so all three
        ' become bills in one click.
        Assert.Equal("Bills processing is completed", Run(main, main.btnProcessBills, cutoff:=SecondDay))
        Dim bills = Query(Of Bill)("SELECT * FROM Bill").ToDictionary(Function(b) b.DocNumber)
        Assert.Equal({"PO-5001", "PO-5002", "PO-5003"}, bills.Keys.OrderBy(Function(k) k))
        ' The account ids come from NewEntity: 3 and 4 are the Flower and Edibles asset accounts,
        ' 8 the excise cost of goods account and 9 the fees account.
        Assert.Equal("3=370.00 8=36.00 9=15.00", Lines(bills("PO-5001")))
        Assert.Equal("4=300.00 8=24.00", Lines(bills("PO-5002")))
        Assert.Equal("3=125.00 4=75.00 8=16.00 9=5.00", Lines(bills("PO-5003")))
        ' The total is the sum of PO-5001's lines: 370 + 36 + 15 = 421.
        Assert.Equal(421D, bills("PO-5001").TotalAmt)
        ' 7 is the entity's AP account, 60 its department and 50 its class, which every line must
        ' carry.
        Assert.Equal("7", bills("PO-5001").APAccountRef.Value)
        ' With BillDate set to "Create Date" the bill is dated FirstDay, although the run reached
        ' SecondDay.
        Assert.Equal(FirstDay, bills("PO-5001").TxnDate)
        Assert.Equal("60", bills("PO-5001").DepartmentRef.Value)
        Assert.All(bills("PO-5001").Line, Sub(l) Assert.Equal("50", CType(l.AnyIntuitObject, AccountBasedExpenseLineDetail).ClassRef.Value))
        ' The farm's vendor is added with the first purchase order and found for the third.
        Dim vendors = Query(Of Vendor)("SELECT * FROM Vendor")
        Assert.Equal({"Emerald Farms", "Sweet Kitchen Edibles"}, vendors.Select(Function(v) v.DisplayName).OrderBy(Function(n) n))
        Assert.Equal(bills("PO-5001").VendorRef.Value, bills("PO-5003").VendorRef.Value)
        Assert.Equal("100 Farm Road", vendors.First(Function(v) v.DisplayName = "Emerald Farms").BillAddr.Line1)
        ' A cutoff run saves the cutoff as the last processed date and shows it on the main
        ' window.
        Assert.Equal(SecondDay, SavedEntity.BillLastProcessed)
        Assert.Equal(SecondDay.ToShortDateString, main.lblBillsProcessed.Text)
    End Sub

    <Fact>
    Public Sub CategoryWithoutAssetAccountLeavesItsPurchaseOrderUnbilled()
        Dim entity = NewEntity()
        entity.InvAssetProductXref.RemoveAll(Function(x) x.BlazeValue = "Edibles")
        Dim main = OpenMain(entity)
        ' Answering No to the abort question lets the run go on past the failed purchase order.
        Dim shown = Run(main, main.btnProcessBills, cutoff:=FirstDay, answer:=DialogResult.No)
        Assert.Contains("The Bill was not created. Do you want to abort?", shown)
        ' PO-5002 has the Edibles asset lines (account 4), so only PO-5001 of the first day is
        ' billed.
        Assert.Equal({"PO-5001"}, Query(Of Bill)("SELECT * FROM Bill").Select(Function(b) b.DocNumber))
        Assert.Contains("Blaze Product Type 'Edibles' is not mapped to a QuickBooks Inventory Asset Account", ReadLog)
        Assert.Equal(FirstDay.AddDays(-1), SavedEntity.BillLastProcessed)
    End Sub

    <Fact>
    Public Sub VendorNameTakenByACustomerLeavesItsPurchaseOrderUnbilled()
        Dim main = OpenMain(NewEntity())
        ' A customer holding the vendor's display name stops the vendor from being added, so
        ' PO-5001, Emerald Farms' order, is not billed.
        Store(New Customer With {.DisplayName = "Emerald Farms", .Active = True})
        Run(main, main.btnProcessBills, cutoff:=FirstDay, answer:=DialogResult.No)
        Assert.Equal({"PO-5002"}, Query(Of Bill)("SELECT * FROM Bill").Select(Function(b) b.DocNumber))
        Assert.Contains("Vendor not added", ReadLog)
        Assert.DoesNotContain("Vendor 'Emerald Farms' has been added", ReadLog)
    End Sub

    <Fact>
    Public Sub WithoutAlwaysUsePONoTheBillTakesTheReference()
        Dim entity = NewEntity()
        entity.AlwaysUsePONo = False
        Dim main = OpenMain(entity)
        Run(main, main.btnProcessBills, cutoff:=FirstDay)
        ' With AlwaysUsePONo off, the DocNumber comes from each order's reference, e.g.
        ' REF-PO-5001.
        Assert.Equal({"REF-PO-5001", "REF-PO-5002"}, Query(Of Bill)("SELECT * FROM Bill").Select(Function(b) b.DocNumber).OrderBy(Function(n) n))
    End Sub

    <Fact>
    Public Sub SingleDateIsPostedOnceAndLeavesTheSavedDate()
        Dim main = OpenMain(NewEntity())
        Run(main, main.btnProcessBills, singleDate:=SecondDay)
        Run(main, main.btnProcessBills, singleDate:=SecondDay)
        Assert.Equal({"PO-5003"}, Query(Of Bill)("SELECT * FROM Bill").Select(Function(b) b.DocNumber))
        Assert.Contains("Bill PO-5003 already exists", ReadLog)
        Assert.Equal(FirstDay.AddDays(-1), SavedEntity.BillLastProcessed)
    End Sub
End Class
