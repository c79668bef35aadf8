Imports Blaze_to_QBO.AppClassHelper

''' <summary>
''' OpenSettings returns a shown form that the caller has to close. Loading settings and calling
''' Show first means the form and its controls exist before ShowPage changes the selected node.
''' </summary>
Public Class SettingsTests

    Private Shared Function OpenSettings(node As String) As AppSettingsTree
        Dim tree As New AppSettingsTree
        tree.LoadSettings("", True)
        tree.Show()
        ShowPage(tree, node)
        Return tree
    End Function

    Private Shared Sub ShowPage(tree As AppSettingsTree, node As String)
        ' Only the children of each root node are searched. First throws when no child's text
        ' matches exactly, so a top-level page name or a misspelt one fails the test here.
        ' DoEvents lets the selection's handlers run before the test reads any control.
        tree.tvSettings.SelectedNode = tree.tvSettings.Nodes.Cast(Of TreeNode).SelectMany(Function(n) n.Nodes.Cast(Of TreeNode)).First(Function(n) n.Text = node)
        Application.DoEvents()
    End Sub

    ''' <summary>The Entity page with the sample entity picked from the list.</summary>
    Private Shared Function OpenEntity(entity As BlazeEntity) As AppSettingsTree
        ' The shop is set up before the form loads its settings, so the entity is already in the
        ' list when index 0 of lbEntity is picked.
        SetUpShop(entity)
        Dim tree = OpenSettings("Entity")
        Pick(tree.lbEntity, 0)
        Return tree
    End Function

    Private Shared Function Names(combo As ComboBox) As String
        ' Each item is read late-bound through Object, so every item in the combo needs a
        ' FullyQualifiedName member. The joined text keeps list order, so assertions on it check
        ' order as well as content.
        Return String.Join(",", combo.Items.Cast(Of Object).Select(Function(i) CStr(i.FullyQualifiedName)))
    End Function

    <Fact>
    Public Sub ConnectQBOAndSaveKeepsTheCompany()
        ' The form is closed before the saved file is read. A fresh AppSettings from the data
        ' folder then shows that the realm, company name and refresh token reached the file, not
        ' just the form.
        UseSampleCompany()
        Using boxes As New Dialogs
            Dim tree = OpenSettings("QB Files")
            Click(tree.btnQBOnLine)
            Assert.Equal("Green Leaf Dispensary", tree.txtQBCompanyName.Text)
            Click(tree.btnSaveQBFiles)
            tree.Close()
            ' An empty Texts collection after close means neither connecting nor saving raised any
            ' message.
            Assert.Empty(boxes.Texts)
        End Using
        Dim saved = New AppSettings(Settings.CommonDataFolder).QBFileInfoList.Single
        Assert.Equal(SampleRealm, saved.QBPathOrRealm)
        Assert.Equal("Green Leaf Dispensary", saved.QBCompanyname)
        Assert.False(String.IsNullOrEmpty(saved.RefreshToken))
    End Sub

    <Fact>
    Public Sub GeneralSaveKeepsTheFolderAndLogOptions()
        NewDataFolder()
        ' The shared folder is made inside the current data folder. After saving, the test expects
        ' Settings.CommonDataFolder to point at it and the log options to be stored there.
        Dim folder = IO.Directory.CreateDirectory(IO.Path.Combine(Settings.CommonDataFolder, "Shared")).FullName
        Using boxes As New Dialogs
            Dim tree = OpenSettings("General")
            tree.txtSharedFolder.Text = folder
            ' Browsing and cancelling keeps the folder.
            Click(tree.btnBrowseSharedFolder)
            Assert.Equal(folder, tree.txtSharedFolder.Text)
            tree.txtLogRetention.Text = "45"
            tree.cbTrxLogging.Checked = True
            Click(tree.btnSave)
            Click(tree.btnExit)
            Assert.Empty(boxes.Texts)
        End Using
        Assert.Equal(folder, Settings.CommonDataFolder)
        ' Reading AppSettings from the new folder, not the old one, shows that the options moved
        ' with the folder.
        Dim saved = New AppSettings(folder)
        Assert.Equal(45, saved.LogFileRetention)
        Assert.True(saved.TrxLogging)
    End Sub

    <Fact>
    Public Sub PickingAnEntityLoadsItsCompanyLists()
        Using boxes As New Dialogs
            Dim tree = OpenEntity(NewEntity())
            ' Optional lists start with the "<Not Selected>" entry, while the A/P account list has
            ' none. DoesNotContain works on the joined string, so it is a substring check against
            ' every discount item name.
            Assert.Equal("<Not Selected>,Blaze Daily Sales,Walk-in Customer", Names(tree.cmbSalesRecCustomer))
            Assert.Equal("<Not Selected>,Petaluma,Santa Rosa", Names(tree.cmbQBClass))
            Assert.Equal("Accounts Payable", Names(tree.cmbBillAPAccount))
            Assert.DoesNotContain("Retired Item", Names(tree.cmbDiscountItem))
            Assert.DoesNotContain("Flower Sales", Names(tree.cmbDiscountItem))
            ' The entity's saved choices are selected again.
            Assert.Equal({"70", "50", "60", "20", "7", "8", "9"},
                         {tree.cmbSalesRecCustomer, tree.cmbQBClass, tree.cmbQBDepartment, tree.cmbDiscountItem,
                          tree.cmbBillAPAccount, tree.cmbBillExciseCOGSAccount, tree.cmbBillFeesAccount}.Select(Function(c) CStr(c.SelectedValue)))
            tree.Close()
            Assert.Empty(boxes.Texts)
        End Using
    End Sub

    <Fact>
    Public Sub SavingACompanyKeepsItsReportingLogin()
        SetUpShop(NewEntity())
        ' The reporting login is written straight into the saved file, under the product name plus
        ' ".XML". Saving the company from the page must then keep the login, which the fresh read
        ' at the end checks.
        Dim setup As New AppSettings(Settings.CommonDataFolder)
        setup.QBFileInfoList.Single.ReportingUser = "reports"
        setup.QBFileInfoList.Single.ReportingPassword = "secret"
        setup.Save(IO.Path.Combine(Settings.CommonDataFolder, Blaze_to_QBO.My.MyProject.Application.Info.ProductName & ".XML"))
        Using boxes As New Dialogs
            Dim tree = OpenSettings("QB Files")
            Pick(tree.lbQBFiles, 0)
            Click(tree.btnSaveQBFiles)
            tree.Close()
        End Using
        Dim saved = New AppSettings(Settings.CommonDataFolder).QBFileInfoList.Single
        ' Both values are joined with "|" so that one assertion reports the user and password
        ' together.
        Assert.Equal("reports|secret", saved.ReportingUser & "|" & saved.ReportingPassword)
    End Sub

    <Fact>
    Public Sub TestApiChecksTheShopKey()
        Using boxes As New Dialogs
            Dim tree = OpenEntity(NewEntity())
            Click(tree.btnAPITest)
            ' All must equal this single message, so any other message shown during the test fails
            ' it. The payments link is checked as enabled after a successful test.
            Assert.Equal("API Connection Successful", boxes.All)
            Assert.True(tree.lnkMapPayments.Enabled)

            tree.txtShopKey.Text = "NOT-A-SHOP"
            ' The handler's exception comes back wrapped in TargetInvocationException. The failure
            ' text is therefore read from InnerException.
            Dim refused = Assert.Throws(Of Reflection.TargetInvocationException)(Sub() Click(tree.btnAPITest))
            Assert.Contains("Test Connection Failed: Invalid shop key", refused.InnerException.Message)
            tree.Close()
        End Using
    End Sub

    <Fact>
    Public Sub UpdateSavesTheEntity()
        Using boxes As New Dialogs
            Dim tree = OpenEntity(NewEntity())
            ' The value "71" is selected by value rather than by index. SavedEntity then shows the
            ' receipt customer was stored while the shop key stayed the same.
            tree.cmbSalesRecCustomer.SelectedValue = "71"
            Click(tree.btnEntityAddUpdate)
            tree.Close()
            Assert.Empty(boxes.Texts)
        End Using
        Assert.Equal("71", SavedEntity.QBReceiptCustomerItemID)
        Assert.Equal(ShopKey, SavedEntity.ShopKey)
    End Sub

    <Fact>
    Public Sub RemoveTakesAwayTheLastEntityAndCompany()
        Using boxes As New Dialogs
            Dim tree = OpenEntity(NewEntity())
            ' Each removal is checked against a fresh read of the file right after its click,
            ' before the test moves on to the QB Files page.
            Click(tree.btnEntityDelete)
            Assert.Empty(New AppSettings(Settings.CommonDataFolder).BlazeEntitySettings)
            ShowPage(tree, "QB Files")
            tree.lbQBFiles.SelectedIndex = 0
            Click(tree.btnDelete)
            Assert.Empty(New AppSettings(Settings.CommonDataFolder).QBFileInfoList)
            tree.Close()
            Assert.Empty(boxes.Texts)
        End Using
    End Sub

    <Fact>
    Public Sub AddNamesWhatIsMissing()
        Dim entity = NewEntity()
        ' Giving the viewed entity a processed date lets the test show that Clear resets the date
        ' picker's value to its MinDate instead of keeping that date.
        entity.InvAdjustLastProcessed = FirstDay
        Using boxes As New Dialogs
            Dim tree = OpenEntity(entity)
            Click(tree.btnEntityClear)
            ' The new entity takes no date from the one viewed before.
            Assert.Equal(tree.dtInvAdjustProcessed.MinDate, tree.currentEntity.InvAdjustLastProcessed)
            ' The test expects "Entity Name is already used." for this lower-case name and
            ' adult/medical breakout grouped by Class.
            tree.txtEntityName.Text = "santa rosa"
            tree.cbBreakoutAdultMedical.Checked = True
            tree.cmbGroupAdultMedicalBy.SelectedItem = "Class"
            Click(tree.btnEntityAddUpdate)
            tree.Close()
            ' Every listed message must appear in the collected text, so Update reports all
            ' missing fields at once. Afterwards the file must still hold exactly one entity,
            ' meaning nothing was added.
            For Each problem In {"Shop Key is required.", "QuickBooks File selection is required.", "Entity Name is already used.",
                                 "QBO Invoice Customer selection is required.", "QBO Discount Item selection is required.",
                                 "QBO Tips Item selection is required.", "QBO Bill A/P Account selection is required.",
                                 "QBO Company settings for Class Tracking per row must be enabled.", "Adult Use Suffix is required.",
                                 "Medical 3rd Party selection is required"}
                Assert.Contains(problem, boxes.All)
            Next
        End Using
        Assert.Single(New AppSettings(Settings.CommonDataFolder).BlazeEntitySettings)
    End Sub

    ''' <summary>Opens a mapping dialog from its link and hands it to act, then updates the entity.</summary>
    Private Shared Function MapAndUpdate(Of T As Form)(entity As BlazeEntity, link As Func(Of AppSettingsTree, LinkLabel), act As Action(Of T)) As String
        ' OnForm is set before the link is clicked, so the dialog the link opens is handed to act
        ' once it is shown. The link is fired through its protected OnLinkClicked with its first
        ' link. Update then saves the entity, and the method returns every message seen.
        Using boxes As New Dialogs
            Dim tree = OpenEntity(entity)
            boxes.OnForm = Sub(f) act(DirectCast(f, T))
            Dim clicked = link(tree)
            CallPrivate(clicked, "OnLinkClicked", New LinkLabelLinkClickedEventArgs(clicked.Links(0)))
            Click(tree.btnEntityAddUpdate)
            tree.Close()
            Return boxes.All
        End Using
    End Function

    Private Shared Sub SetColumn(grid As DataGridView, column As String, value As Object)
        ' The grid's new-row placeholder is skipped so that only real rows are changed or listed.
        For Each row In grid.Rows.Cast(Of DataGridViewRow).Where(Function(r) Not r.IsNewRow)
            row.Cells(column).Value = value
        Next
    End Sub

    Private Shared Function Column(grid As DataGridView, name As String) As String
        ' Empty cells give empty entries, for example "A,,C", so a blank mapping still shows up in
        ' the result.
        Return String.Join(",", grid.Rows.Cast(Of DataGridViewRow).Where(Function(r) Not r.IsNewRow).Select(Function(r) CStr(r.Cells(name).Value)))
    End Function

    <Fact>
    Public Sub ProductsMapListsActiveCategoriesAndKeepsTheChoices()
        Dim entity = NewEntity()
        ' Clearing ProductXref makes the grid start empty, so Refresh alone supplies the listed
        ' types.
        entity.ProductXref = Nothing
        Dim listed As String = ""
        Dim shown = MapAndUpdate(Of ProductItemMap)(entity, Function(t) t.lnkMapProducts,
            Sub(map)
                Click(map.btnRefresh)
                listed = Column(map.dgvProductMap, "Blaze Product Type")
                SetColumn(map.dgvProductMap, "QB Item", "40")
                SetColumn(map.dgvProductMap, "QB Cost of Goods Sold", "5")
                Click(map.btnUpdate)
            End Sub)
        Assert.Equal("", shown)
        ' The grid lists "Flower,Edibles,Old Stock", but the saved cross reference is asserted as
        ' Edibles, Flower, Old Stock. Assert.Equal checks order, so the saved list comes back in
        ' that order.
        Assert.Equal("Flower,Edibles,Old Stock", listed)
        Assert.Equal({"Edibles=40/5", "Flower=40/5", "Old Stock=40/5"}, SavedEntity.ProductXref.Select(Function(x) x.BlazeValue & "=" & x.QBItemListID & "/" & x.QBCostOfGoodsSoldListID))
    End Sub

    <Fact>
    Public Sub DuplicateRowInAMapIsRefused()
        Dim shown = MapAndUpdate(Of ProductItemMap)(NewEntity(), Function(t) t.lnkMapProducts,
            Sub(map)
                ' "flower" is lower case yet still collides with the existing Flower row. The
                ' message quotes the value as typed, and the saved count stays at 2.
                Dim added = map.dgvProductMap.Rows.Add()
                map.dgvProductMap.Rows(added).Cells("Blaze Product Type").Value = "flower"
                map.dgvProductMap.Rows(added).Cells("QB Item").Value = "40"
                map.dgvProductMap.Rows(added).Cells("QB Cost of Goods Sold").Value = "5"
                Click(map.btnUpdate)
                ' The dialog is closed here so MapAndUpdate can go on to the entity update.
                map.Close()
            End Sub)
        Assert.Contains("The Blaze Product 'flower' is already in the cross reference table.", shown)
        Assert.Equal(2, SavedEntity.ProductXref.Count)
    End Sub

    <Fact>
    Public Sub InventoryAssetMapKeepsTheChoices()
        Dim entity = NewEntity()
        entity.InvAssetProductXref = Nothing
        Dim leftRow As Exception = Nothing
        Dim shown = MapAndUpdate(Of InvAssetAcctMap)(entity, Function(t) t.LnkMapInvAssetAccts,
            Sub(map)
                Click(map.btnRefresh)
                ' A row given an account and no product type, left as a user moves on.
                Dim added = map.dgvInvAssetMap.Rows.Add()
                map.dgvInvAssetMap.Rows(added).Cells("QB Inventory Asset").Value = "3"
                ' OnRowValidated is called directly for the half-filled row. Record.Exception
                ' captures any throw, so the test can assert that none happened. The row is then
                ' removed so it is not saved.
                leftRow = Record.Exception(Sub() CallPrivate(map.dgvInvAssetMap, "OnRowValidated", New DataGridViewCellEventArgs(0, added)))
                map.dgvInvAssetMap.Rows.RemoveAt(added)
                SetColumn(map.dgvInvAssetMap, "QB Inventory Asset", "3")
                Click(map.btnUpdate)
            End Sub)
        Assert.Equal("", shown)
        Assert.Null(leftRow)
        Assert.Equal({"Edibles=3", "Flower=3", "Old Stock=3"}, SavedEntity.InvAssetProductXref.Select(Function(x) x.BlazeValue & "=" & x.QbInventoryAssetListID))
    End Sub

    <Fact>
    Public Sub TaxMapOpenedAgainOffersOnePlaceholder()
        Using boxes As New Dialogs
            Dim tree = OpenEntity(NewEntity())
            For opened = 1 To 2
                ' The link is clicked twice. qboTaxItemList must still hold exactly one item with
                ' an empty Id, so reopening the map does not add a second placeholder.
                CallPrivate(tree.lnkMapTaxes, "OnLinkClicked", New LinkLabelLinkClickedEventArgs(tree.lnkMapTaxes.Links(0)))
            Next
            Assert.Single(tree.qboTaxItemList, Function(item) item.Id = "")
            tree.Close()
        End Using
    End Sub

    <Fact>
    Public Sub PaymentMapListsTheLastMonthsPaymentTypes()
        ' A shop whose sample sales were made yesterday, inside the month the dialog looks at.
        Dim entity = NewEntity()
        entity.ShopKey = ShopWith("RECENT-SHOP",
            Sub(shop)
                For Each sale In shop("transactions")
                    ' processedTime is in milliseconds since 1970-01-01. Yesterday at 12:00 is
                    ' that day's count times 86,400,000, plus 43,200,000, which keeps the sale
                    ' away from day boundaries.
                    sale("processedTime") = CLng((Date.Today.AddDays(-1).AddHours(12) - New DateTime(1970, 1, 1)).TotalMilliseconds)
                Next
            End Sub)
        entity.PaymentItemXref = Nothing
        Dim listed As String = ""
        Dim shown = MapAndUpdate(Of PaymentItemMap)(entity, Function(t) t.lnkMapPayments,
            Sub(map)
                Click(map.btnGetPaymentMethods)
                listed = Column(map.dgvPaymentItemMap, "Blaze Payment Type")
                SetColumn(map.dgvPaymentItemMap, "QB Payment Method", "80")
                SetColumn(map.dgvPaymentItemMap, "QB Deposit Acct", "2")
                SetColumn(map.dgvPaymentItemMap, "QB Offset Item", "35")
                SetColumn(map.dgvPaymentItemMap, "QB Refund Item", "36")
                Click(map.btnUpdate)
            End Sub)
        Assert.Equal("", shown)
        Assert.Equal("Cash,Credit Card,Debit Card", listed)
        ' Four columns are set, but only the payment method is checked on the saved entries, in
        ' name order.
        Assert.Equal({"Cash=80", "Credit Card=80", "Debit Card=80"}, SavedEntity.PaymentItemXref.Select(Function(x) x.BlazeValue & "=" & x.QBPaymentMethodListID))
    End Sub

    <Fact>
    Public Sub TaxMapOffersEachTaxAndKeepsTheChoices()
        Dim entity = NewEntity()
        entity.TaxItemXref = Nothing
        Dim listed As String = ""
        Dim shown = MapAndUpdate(Of TaxItemMap)(entity, Function(t) t.lnkMapTaxes,
            Sub(map)
                ' The grid is read without a refresh, so the six taxes are already listed when the
                ' dialog opens.
                listed = Column(map.dgvTaxItemMap, "Blaze Tax")
                SetColumn(map.dgvTaxItemMap, "QB Tax Item", "31")
                SetColumn(map.dgvTaxItemMap, "Include", True)
                Click(map.btnUpdate)
            End Sub)
        Assert.Equal("", shown)
        Assert.Equal("City,State,County,Federal,AL Excise,NAL Excise", listed)
        Assert.All(SavedEntity.TaxItemXref, Sub(x) Assert.True(x.Include AndAlso x.QBListID = "31"))
        ' The count of 6 shows that no tax row was dropped while every row got Include and item
        ' "31".
        Assert.Equal(6, SavedEntity.TaxItemXref.Count)
    End Sub
End Class
