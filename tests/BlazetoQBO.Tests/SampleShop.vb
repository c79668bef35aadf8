Imports System.IO
Imports System.Net
Imports Newtonsoft.Json.Linq
Imports Blaze_to_QBO.AppClassHelper

''' <summary>
''' The sample shop: the Blaze partner API stand-in serving its data, and an entity set up the way
''' the settings dialog leaves it, with every mapping to the sample QuickBooks Online company.
''' </summary>
Friend Module SampleShop

    Friend Const ShopKey As String = "GL-SANTAROSA-7Q2K"
    Friend ReadOnly FirstDay As New Date(2026, 12, 1)
    Friend ReadOnly SecondDay As New Date(2026, 12, 2)

    ''' <summary>The stand-in's data folder: a copy of the sample's, which a test may add shops to.</summary>
    Friend ReadOnly BlazeData As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath, "BlazetoQBO.Tests", Guid.NewGuid.ToString("N"))).FullName

    Private ReadOnly Server As New Lazy(Of HttpListener)(
        Function()
            Dim probe As New Sockets.TcpListener(IPAddress.Loopback, 0)
            probe.Start()
            Dim port = CType(probe.LocalEndpoint, IPEndPoint).Port
            probe.Stop()
            Environment.SetEnvironmentVariable("BLAZE_API_URL", "http://127.0.0.1:" & port & "/api/v1/partner/")
            For Each shop In Directory.GetFiles(Path.Combine(Path.GetDirectoryName(GetType(SampleShop).Assembly.Location), "BlazeData"))
                File.Copy(shop, Path.Combine(BlazeData, Path.GetFileName(shop)))
            Next
            Return BlazePartnerServer.BlazePartnerServer.Start(port, BlazeData)
        End Function)

    Friend Sub StartBlaze()
        Dim started = Server.Value
    End Sub

    ''' <summary>Serves a copy of the sample shop, changed by change, under another shop key.</summary>
    Friend Function ShopWith(key As String, change As Action(Of JObject)) As String
        StartBlaze()
        Dim shop = JObject.Parse(File.ReadAllText(Path.Combine(BlazeData, ShopKey & ".json")))
        change(shop)
        File.WriteAllText(Path.Combine(BlazeData, key & ".json"), shop.ToString)
        Return key
    End Function

    Friend Function NewEntity() As BlazeEntity
        Return New BlazeEntity With {
            .Id = Guid.NewGuid, .EntityName = "Santa Rosa", .ShopKey = ShopKey, .ShopKeyValid = True, .QBORealmID = SampleRealm,
            .QBClassID = "50", .QBDepartmentID = "60", .QBReceiptCustomerItemID = "70",
            .QBDiscountItemID = "20", .QBCardFeesItemID = "21", .QBDeliveryFeesItemID = "22", .QbDeliveryDiscountItemID = "23",
            .QbTipsItemID = "24", .QbAdjItemID = "25", .QBTotalSalesOffsetItemID = "26", .QBReturnItemID = "27", .QbRoundUpItemID = "28",
            .ShowDiscount = False, .ShowReturn = False, .ShowRoundUp = True, .SeparateTax = False, .ExciseInCOGS = False,
            .BreakoutAdultMedical = False, .ReceiptLastProcessed = FirstDay.AddDays(-1), .BillLastProcessed = FirstDay.AddDays(-1),
            .QBBillAPAccountID = "7", .QBBillExciseCOGSAccountID = "8", .QbBillFeesAccountID = "9", .BillDate = "Create Date", .AlwaysUsePONo = True,
            .ProductXref = New List(Of ProductXref) From {
                New ProductXref With {.BlazeValue = "Flower", .QBItemListID = "40", .QBCostOfGoodsSoldListID = "5"},
                New ProductXref With {.BlazeValue = "Edibles", .QBItemListID = "41", .QBCostOfGoodsSoldListID = "6"}},
            .InvAssetProductXref = New List(Of InvAssetProductXref) From {
                New InvAssetProductXref With {.BlazeValue = "Flower", .QbInventoryAssetListID = "3"},
                New InvAssetProductXref With {.BlazeValue = "Edibles", .QbInventoryAssetListID = "4"}},
            .PaymentItemXref = New List(Of PaymentXref) From {
                New PaymentXref With {.BlazeValue = "Cash", .QBPaymentMethodListID = "80", .QBDepositAccountListID = "2", .QBPaymentOffsetListID = "35", .QBRefundItemListID = "36"},
                New PaymentXref With {.BlazeValue = "Credit Card", .QBPaymentMethodListID = "81", .QBDepositAccountListID = "2", .QBPaymentOffsetListID = "35", .QBRefundItemListID = "36"},
                New PaymentXref With {.BlazeValue = "Debit Card", .QBPaymentMethodListID = "82", .QBDepositAccountListID = "2", .QBPaymentOffsetListID = "35", .QBRefundItemListID = "36"}},
            .TaxItemXref = {"City", "County", "State", "Federal", "AL Excise", "NAL Excise"}.Select(
                Function(tax, i) New BlazeXref With {.BlazeValue = tax, .QBListID = (29 + i).ToString, .Include = True}).ToList}
    End Function

    ''' <summary>Saves the entity and the sample company's connection as the program's settings.</summary>
    Friend Sub SaveSetup(ParamArray entities As BlazeEntity())
        Dim setup As New AppSettings
        setup.QBFileInfoList.Add(New QBFileInfo With {.Id = Guid.NewGuid, .QBCompanyname = "Green Leaf Dispensary", .QBPathOrRealm = SampleRealm,
                                                     .QBVersion = "QBO", .AuthTicket = "ticket", .RefreshToken = "refresh"})
        setup.BlazeEntitySettings.AddRange(entities)
        setup.Save(Path.Combine(Settings.CommonDataFolder, Blaze_to_QBO.My.MyProject.Application.Info.ProductName & ".XML"))
        AppMethodHelper.appSettings = New AppSettings(Settings.CommonDataFolder)
    End Sub

    ''' <summary>The Blaze stand-in, the sample company and the entity saved as the program's setup.</summary>
    Friend Sub SetUpShop(ParamArray entities As BlazeEntity())
        StartBlaze()
        UseSampleCompany()
        SaveSetup(entities)
    End Sub

    ''' <summary>The main window with the shop set up, after a start behind the licence check.</summary>
    Friend Function OpenMain(ParamArray entities As BlazeEntity()) As Main
        SetUpShop(entities)
        Return ResetMain()
    End Function

    ''' <summary>
    ''' Clicks Receipts or Bills, up to the cutoff date, or for the single date when one is given;
    ''' returns the messages shown.
    ''' </summary>
    Friend Function Run(main As Main, button As Button, Optional cutoff As Date? = Nothing, Optional singleDate As Date? = Nothing,
                        Optional answer As DialogResult = DialogResult.OK) As String
        Using boxes As New Dialogs(answer)
            If cutoff.HasValue Then
                main.cbCutoffDate.Checked = True
                main.dtpCutoffDate.Value = cutoff.Value
            End If
            If singleDate.HasValue Then
                main.cbSingleDate.Checked = True
                main.dtReceipts.Value = singleDate.Value
                main.dtBills.Value = singleDate.Value
            End If
            Click(button)
            Return boxes.All
        End Using
    End Function

    Friend Function SavedEntity() As BlazeEntity
        Return New AppSettings(Settings.CommonDataFolder).BlazeEntitySettings.Single
    End Function
End Module
