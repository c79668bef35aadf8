' Holds the program's saved configuration and the plain data records it passes around. AppSettings
' loads itself from an XML file named after the product in a shared folder and copies what it
' reads into the new instance; Save writes it back through XmlSerializer by way of a temporary
' file. The saved settings are a list of QBFileInfo entries and a list of BlazeEntity records,
' each carrying lists of BlazeXref, ProductXref, PaymentXref and InvAssetProductXref that are
' serialized with it. The other nested classes are not referenced by AppSettings and hold only
' properties.
Imports System
Imports System.Management
Imports System.Runtime.InteropServices
Imports System.Security.Principal
Imports System.Xml
Imports System.Xml.Serialization
Imports System.IO
Public Class AppClassHelper
    Public Class AppSettings

        ''' <summary>
        ''' Reports the settings as unusable when either list is Nothing or has no entries, so
        ''' having file entries but no Blaze entities still counts as empty.
        ''' </summary>
        Public Function isEmpty() As Boolean
            If ((_qbFileInfoList Is Nothing OrElse _qbFileInfoList.Count = 0) Or
                (_blazeEntitySettings Is Nothing OrElse BlazeEntitySettings.Count = 0)) Then
                Return True
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' Each public read/write property here is written to and read from the XML file by
        ''' XmlSerializer. The list initializers mean a fresh instance has empty lists rather than
        ''' Nothing.
        ''' </summary>
        Public Property QBFileInfoList As New List(Of QBFileInfo)
        Public Property TrxLogging As Boolean = False
        Public Property LogFileRetention As Integer = 0
        Public Property BlazeEntitySettings As New List(Of BlazeEntity)
        ''' <summary>
        ''' XmlSerializer needs a public parameterless constructor to build instances while
        ''' deserializing, and the loading constructor also uses it to create its default object.
        ''' </summary>
        Sub New()

        End Sub
        ''' <summary>
        ''' Loads settings from the product-named XML file and records that path in
        ''' strXMLAppSettingsFullFileName. If the file is missing, the default instance is copied,
        ''' so the lists end up empty. If Deserialize returns Nothing because the root element does
        ''' not match, the property initializers stay in effect. The lists are assigned by reference
        ''' from the loaded object.
        ''' </summary>
        Sub New(ByVal sharedFolder As String)
            ' Recommended way to initialize
            Dim savedSettings As New AppSettings
            strXMLAppSettingsFullFileName = BuildFullFilename(sharedFolder, My.Application.Info.ProductName & ".XML", "\")

            If File.Exists(strXMLAppSettingsFullFileName) Then
                savedSettings = Deserialize(Of AppSettings)(strXMLAppSettingsFullFileName)
            End If
            If savedSettings IsNot Nothing Then
                ' Copy the Read application
                QBFileInfoList = savedSettings.QBFileInfoList
                TrxLogging = savedSettings.TrxLogging
                LogFileRetention = savedSettings.LogFileRetention
                BlazeEntitySettings = savedSettings.BlazeEntitySettings
            End If
        End Sub
        ''' <summary>
        ''' The path is passed in rather than taken from strXMLAppSettingsFullFileName. Any failure
        ''' is rethrown as a plain Exception whose message appends the original message.
        ''' </summary>
        Sub Save(ByVal FullFileName As String)
            Try
                ' The settings are written beside the file first, so a failed write leaves the
                ' previous file in place.
                Serialize(Of AppSettings)(Me, FullFileName & ".new")
                ' File.Move fails if the target exists, so the old file is deleted first. The
                ' ".new" file then replaces it.
                If File.Exists(FullFileName) Then File.Delete(FullFileName)
                File.Move(FullFileName & ".new", FullFileName)
            Catch ex As Exception
                Throw New Exception("Error saving the updated Settings data: " & ex.Message)
            End Try

        End Sub
        ''' <summary>
        ''' Writes the object as indented XML. CloseOutput makes the writer close the file it opened
        ''' when it is disposed.
        ''' </summary>
        Private Sub Serialize(Of T)(ByVal obj As T, ByVal sConfigFilePath As String)
            ' Create an XMLSerializer object
            Dim xs As New XmlSerializer(GetType(T))
            Dim XmlSettings As New XmlWriterSettings
            XmlSettings.Indent = True
            XmlSettings.CloseOutput = True

            ' You could use a regular FileStream here as well.
            Using XmlWriter As XmlWriter = XmlWriter.Create(sConfigFilePath, XmlSettings)
                xs.Serialize(XmlWriter, obj) ' Write our object to file
                XmlWriter.Flush()
                XmlWriter.Close()
            End Using
        End Sub

        ''' <summary>
        ''' The parameter is a file path, not XML text. FileMode.Open throws if the file does not
        ''' exist, which is why the constructor checks for it first.
        ''' </summary>
        Private Function Deserialize(Of T)(ByVal xml As String) As T
            Dim serialiser As XmlSerializer = New XmlSerializer(GetType(T))
            ' The file is closed however the read ends, a malformed file included.
            Using srInput As FileStream = New FileStream(xml, FileMode.Open)
                Dim reader As New XmlTextReader(srInput)
                ' Setting the resolver to Nothing stops the reader from fetching external DTDs or
                ' entities referenced by the file.
                reader.XmlResolver = Nothing
                ' CanDeserialize only checks that the root element matches what the serializer
                ' expects for T. Malformed XML still throws here or in Deserialize, and the Using
                ' block closes the stream.
                If (serialiser.CanDeserialize(reader)) Then
                    Dim ans As Object = DirectCast(serialiser.Deserialize(reader), T)
                    reader.Close()
                    Return ans
                Else
                    reader.Close()
                    Return Nothing ' the XML document doesn't look right
                End If
            End Using
        End Function

        ''' <summary>
        ''' Always returns an object. When the id is Guid.Empty, matches no entry, or matches more
        ''' than one entry, the result is a new QBFileInfo whose Id is Nothing and whose strings are
        ''' empty. Callers can tell this case apart by checking Id.
        ''' </summary>
        Public Function GetQBFile(ByVal qbID As Guid) As QBFileInfo
            Dim fileForID As New QBFileInfo

            If qbID <> Guid.Empty Then
                ' Id is Guid?, so an entry with no Id compares as Nothing, and the Where clause
                ' treats that as no match.
                Dim records = From x In _qbFileInfoList
                              Where x.Id = qbID

                ' The query runs once for Count and again for Single. For example, two entries
                ' with the same Id give a Count of 2, so the default object is returned instead.
                If records.Count = 1 Then fileForID = records.Single
            End If
            Return fileForID
        End Function


    End Class
    ''' <summary>
    ''' An entry in AppSettings.QBFileInfoList, looked up by Id through GetQBFile. Active defaults
    ''' to True, so a new entry counts as active until it is changed.
    ''' </summary>
    Public Class QBFileInfo
        Public Property Id As Guid? = Nothing
        Public Property QBCompanyname As String = ""
        Public Property QBPathOrRealm As String = ""
        Public Property QBVersion As String = ""
        Public Property Active As Boolean = True

        Public Property ReportingUser As String = ""
        Public Property ReportingPassword As String = ""
        Public Property AuthTicket As String = ""
        Public Property RefreshToken As String = ""
    End Class
    Public Class BlazeEntity
        ''' <summary>
        ''' Reports the entity as empty when its Id was never set or is Guid.Empty. OrElse skips the
        ''' Guid comparison when Id is Nothing.
        ''' </summary>
        Public Function isEmpty() As Boolean
            If _id Is Nothing OrElse _id = Guid.Empty Then
                Return True
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' None of these properties has an initializer. The lists start as Nothing, the Boolean?
        ''' flags start as Nothing, which differs from False, and each Date starts at the Date
        ''' type's default value until it is set or loaded from XML.
        ''' </summary>
        Public Property Id As Guid?
        Public Property EntityName As String
        Public Property SpreadsheetFolder As String
        Public Property BlazeDSNName As String
        Public Property BlazeLocation As String
        Public Property QBFullFileName As String
        Public Property QBORealmID As String
        Public Property QBClassID As String 'Deprecated 
        Public Property QBDepartmentID As String
        Public Property ExciseInCOGS As Boolean?
        Public Property QBReceiptCustomerItemID As String 'updated item
        Public Property QBDepositToAccountID As String
        Public Property QBSubtotalItemID As String 'updated item
        Public Property QBCashPaymentItemID As String
        Public Property QBDebitPaymentItemID As String
        Public Property QBCashlessATMItemID As String
        Public Property QBCardFeesItemID As String
        Public Property QBDeliveryFeesItemID As String
        Public Property QBLoyaltyItemID As String
        Public Property QBCreditItemID As String
        Public Property QBAdjustmentItemID As String
        Public Property QBCashOffsetItemID As String
        Public Property QBDebitOffsetItemID As String
        Public Property ProductXref As List(Of ProductXref)
        Public Property PaymentItemXref As List(Of PaymentXref)

        Public Property TaxItemXref As List(Of BlazeXref)
        Public Property QBExciseALTaxItemID As String
        Public Property QBExciseNotALTaxItemID As String
        Public Property QBSalesTaxItemID As String
        Public Property QBCustomTaxItemID As String
        Public Property QBDynamicTaxItemID As String
        Public Property QBTotalSalesOffsetItemID As String
        Public Property ShowDiscount As Boolean?
        Public Property QBDiscountItemID As String
        Public Property ShowReturn As Boolean?
        Public Property DetailSalesCOGS As Boolean?
        Public Property QBReturnItemID As String
        Public Property ReceiptLastProcessed As Date
        Public Property QBBillAPAccountID As String
        ' 11/18/2022 - Provision to Change the BilComputeBillOffsetAmts Expense Account to something other than COGS
        Public Property QBBillExciseCOGSAccountID As String
        Public Property QBBillOverrideAccountID As String
        Public Property BillLastProcessed As Date
        Public Property BillCreditLastProcessed As Date
        Public Property QBDropClearingAccountID As String
        ' 12/06/2022 - Provision to Change the BilComputeBillOffsetAmts Expense Account to something other than COGS
        Public Property QbBillFeesAccountID As String

        Public Property CashDropXref As List(Of BlazeXref)
        Public Property DropLastProcessed As Date
        Public Property AllowAutomatedProcess As Boolean
        Public Property QBInvAdjustInvAssetAccountID As String
        Public Property QBInvAdjustCOGSAccountID As String
        Public Property InvAdjustLastProcessed As Date
        Public Property InvAdjustXref As List(Of BlazeXref)

        Public Property ShopKey As String
        Public Property ShopKeyValid As Boolean

        'Blaze Pay
        Public Property BreakoutAdultMedical As Boolean?
        Public Property GroupAdultMedicalBy As String
        Public Property GroupMedicalThirdPartyBy As String
        '6/07/2023 - Add Blaze POS Computed Amount for Roundup
        Public Property QbRoundUpItemID As String
        Public Property ShowRoundUp As Boolean?
        Public Property AdultUseSuffix As String
        Public Property MedUseSuffix As String
        Public Property ThirdpartyUseSuffix As String
        Public Property ExciseinSaleAmount As Boolean?
        Public Property SeparateTax As Boolean?
        Public Property QbAdjItemID As String
        Public Property InvAssetProductXref As List(Of InvAssetProductXref)
        Public Property QbTipsItemID As String
        Public Property QbDeliveryDiscountItemID As String
        Public Property AlwaysUsePONo As Boolean?
        Public Property BillDate As String

    End Class
    ''' <summary>
    ''' ColIdx defaults to -1 and Amount to 0 rather than Nothing, so a new entry starts with those
    ''' values even though both types are nullable.
    ''' </summary>
    Public Class BlazeXref
        Public Property BlazeValue As String = ""
        Public Property QBListID As String = ""
        Public Property ColIdx As Int32? = -1
        Public Property Amount As Decimal? = 0
        Public Property Include As Boolean = False
    End Class
    Public Class ProductXref
        Public Property BlazeValue As String = ""
        Public Property QBItemListID As String = ""
        Public Property QBInventoryAssetListID As String = ""
        Public Property QBCostOfGoodsSoldListID As String = ""
    End Class
    Public Class InvAssetProductXref

        Public Property BlazeValue As String = ""
        Public Property QbInventoryAssetListID As String = ""
    End Class
    Public Class PaymentXref
        Public Property BlazeValue As String = ""
        Public Property QBPaymentMethodListID As String = ""
        Public Property QBDepositAccountListID As String = ""
        Public Property QBPaymentOffsetListID As String = ""
        Public Property QBRefundItemListID As String = ""
        Public Property Amount As Decimal? = 0
        Public Property FeeAmount As Decimal? = 0
        Public Property CutoffTime As String = ""

    End Class

    Public Class ComboBoxItem
        Public Property ValueMember As String
        Public Property DisplayMember As String
    End Class
    ''' <summary>
    ''' HeaderRow and HeaderTextOccurrence both default to 1, and DataType holds one of the type
    ''' names listed beside it as text.
    ''' </summary>
    Public Class ExcelColumnMap
        Public Property Name As String = ""
        Public Property Workbook As String = ""
        Public Property Worksheet As String = ""
        Public Property HeaderText As String = ""
        Public Property HeaderExactMatch As Boolean?
        Public Property HeaderRow As Int32? = 1
        Public Property HeaderTextOccurrence As Int32? = 1
        Public Property DataType As String = "String" ''String, Double, DateTime, Int16, Int32, Int64, Guid
    End Class

    ''' <summary>
    ''' Every nullable numeric property starts at 0 and TxnDate starts at Nothing, so a record holds
    ''' zeros for any amount that is never assigned.
    ''' </summary>
    Public Class SalesDetail
        Public Property OrderId As Int32? = 0
        Public Property TxnDate As Date? = Nothing
        Public Property Status As String = ""
        Public Property ProductType As String = ""
        Public Property TxnSales As Decimal? = 0
        Public Property TxnReturns As Decimal? = 0
        Public Property TxnLineDiscount As Decimal? = 0
        Public Property TxnLineCOGS As Decimal? = 0
        Public Property TxnCost As Decimal? = 0
        Public Property TxnCostArmsLength As Decimal? = 0

    End Class

    ''' <summary>
    ''' PaymentList and TaxList are created empty with the record, so entries can be added without a
    ''' null check. The amount properties start at 0.
    ''' </summary>
    Public Class PaymentSummary
        Public Property TxnDate As Date? = Nothing
        Public Property Status As String = ""
        Public Property Subtotal As Decimal? = 0
        Public Property Credits As Decimal? = 0
        Public Property Adjustments As Decimal? = 0
        Public Property OrderDiscounts As Decimal? = 0
        Public Property LineDiscounts As Decimal? = 0
        Public Property Loyalty As Decimal? = 0
        Public Property PayTypeFees As Decimal? = 0
        Public Property TotalTaxes As Decimal? = 0
        Public Property AmtPaid As Decimal? = 0
        Public Property OrderCOGS As Decimal? = 0

        Public Property PaymentType As String = ""
        Public Property PaymentList As New List(Of PaymentXref)
        Public Property TaxList As New List(Of BlazeXref)
    End Class
    ''' <summary>
    ''' Cogs is a Double, unlike the Decimal amounts in the other records.
    ''' </summary>
    Public Class CogsSummary
        Public Property Cogs As Double
        Public Property AccountListId As String
        Public Property DebitorCredit As String
    End Class

    Public Class InvoiceItemTypeSummary
        Public Property CustType As String
        Public Property ItemType As String
        Public Property ItemTypeID As String
        Public Property ItemDescription As String
        Public Property Amount As Double

    End Class
End Class
