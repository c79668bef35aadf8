Imports Blaze_to_QBO.AppClassHelper

Public Class SettingsTests

    Private Shared Function OpenSettings(node As String) As AppSettingsTree
        Dim tree As New AppSettingsTree
        tree.LoadSettings("", True)
        tree.Show()
        tree.tvSettings.SelectedNode = tree.tvSettings.Nodes.Cast(Of TreeNode).SelectMany(Function(n) n.Nodes.Cast(Of TreeNode)).First(Function(n) n.Text = node)
        Application.DoEvents()
        Return tree
    End Function

    ''' <summary>The Entity page with the sample entity picked from the list.</summary>
    Private Shared Function OpenEntity(entity As BlazeEntity) As AppSettingsTree
        StartBlaze()
        UseSampleCompany()
        SaveSetup(entity)
        Dim tree = OpenSettings("Entity")
        Pick(tree.lbEntity, 0)
        Return tree
    End Function

    Private Shared Function Names(combo As ComboBox) As String
        Return String.Join(",", combo.Items.Cast(Of Object).Select(Function(i) CStr(i.FullyQualifiedName)))
    End Function

    <Fact>
    Public Sub ConnectQBOAndSaveKeepsTheCompany()
        UseSampleCompany()
        Using boxes As New Dialogs
            Dim tree = OpenSettings("QB Files")
            Click(tree.btnQBOnLine)
            Assert.Equal("Green Leaf Dispensary", tree.txtQBCompanyName.Text)
            Click(tree.btnSaveQBFiles)
            tree.Close()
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
        Dim folder = IO.Directory.CreateDirectory(IO.Path.Combine(Settings.CommonDataFolder, "Shared")).FullName
        Using boxes As New Dialogs
            Dim tree = OpenSettings("General")
            tree.txtSharedFolder.Text = folder
            tree.txtLogRetention.Text = "45"
            tree.cbTrxLogging.Checked = True
            Click(tree.btnSave)
            Click(tree.btnExit)
            Assert.Empty(boxes.Texts)
        End Using
        Assert.Equal(folder, Settings.CommonDataFolder)
        Dim saved = New AppSettings(folder)
        Assert.Equal(45, saved.LogFileRetention)
        Assert.True(saved.TrxLogging)
    End Sub

    <Fact>
    Public Sub PickingAnEntityLoadsItsCompanyLists()
        Using boxes As New Dialogs
            Dim tree = OpenEntity(NewEntity())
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
    Public Sub TestApiChecksTheShopKey()
        Using boxes As New Dialogs
            Dim tree = OpenEntity(NewEntity())
            Click(tree.btnAPITest)
            Assert.Equal("API Connection Successful", boxes.All)
            Assert.True(tree.lnkMapPayments.Enabled)

            tree.txtShopKey.Text = "NOT-A-SHOP"
            Dim refused = Assert.Throws(Of Reflection.TargetInvocationException)(Sub() Click(tree.btnAPITest))
            Assert.Contains("Test Connection Failed: Invalid shop key", refused.InnerException.Message)
            tree.Close()
        End Using
    End Sub

    <Fact>
    Public Sub UpdateSavesTheEntity()
        Using boxes As New Dialogs
            Dim tree = OpenEntity(NewEntity())
            tree.cmbSalesRecCustomer.SelectedValue = "71"
            Click(tree.btnEntityAddUpdate)
            tree.Close()
            Assert.Empty(boxes.Texts)
        End Using
        Assert.Equal("71", SavedEntity.QBReceiptCustomerItemID)
        Assert.Equal(ShopKey, SavedEntity.ShopKey)
    End Sub

    <Fact>
    Public Sub AddNamesWhatIsMissing()
        Using boxes As New Dialogs
            Dim tree = OpenEntity(NewEntity())
            Click(tree.btnEntityClear)
            tree.txtEntityName.Text = "santa rosa"
            Click(tree.btnEntityAddUpdate)
            tree.Close()
            For Each problem In {"Shop Key is required.", "QuickBooks File selection is required.", "Entity Name is already used.",
                                 "QBO Invoice Customer selection is required.", "QBO Discount Item selection is required.",
                                 "QBO Tips Item selection is required.", "QBO Bill A/P Account selection is required."}
                Assert.Contains(problem, boxes.All)
            Next
        End Using
        Assert.Single(New AppSettings(Settings.CommonDataFolder).BlazeEntitySettings)
    End Sub
End Class
