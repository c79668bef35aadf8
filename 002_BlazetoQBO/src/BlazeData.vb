''' <summary>
''' Holds the settings and run state shared across a run, as plain properties that only store and
''' return values. The "Global" region keeps a file name filter, lists of archives, directories and
''' validation errors, and a last-process timestamp. Four further regions (orders, returns, purchase
''' orders and taxes) repeat one shape: two workbook strings, header and last row numbers for each
''' section, and pairs of a String and an Integer whose name adds Idx. Callers assign the properties
''' and other code reads them back later. Nothing here enforces an order of calls, ties a string to
''' its Idx partner, or validates any value.
''' </summary>
Public Class BlazeData

#Region "Global properties"
    ''' <summary>
    ''' Starts as Nothing until a caller assigns it, so reading FileNameFilter before any assignment
    ''' gives Nothing rather than an empty string.
    ''' </summary>
    Private _fileNameFilter As String
    ''' <summary>
    ''' The getter and setter pass the value straight through with no trimming, pattern check or
    ''' null check. Any filter syntax is interpreted only by whoever consumes it.
    ''' </summary>
    Public Property FileNameFilter() As String
        Get
            Return _fileNameFilter
        End Get
        Set(value As String)
            _fileNameFilter = value
        End Set
    End Property

    ''' <summary>
    ''' This class never creates the list, so ArchiveList is Nothing until a list is assigned.
    ''' Calling Add on it before then raises a NullReferenceException.
    ''' </summary>
    Private _archiveList As List(Of String)
    ''' <summary>
    ''' The getter returns the stored list reference itself. Items added through one reader are seen
    ''' by every other reader of ArchiveList, and assigning a new list replaces it for all later
    ''' reads.
    ''' </summary>
    Public Property ArchiveList() As List(Of String)
        Get
            Return _archiveList
        End Get
        Set(value As List(Of String))
            _archiveList = value
        End Set
    End Property

    ''' <summary>
    ''' Same lifecycle as _archiveList: Nothing until assigned, then shared by reference.
    ''' </summary>
    Private _dirList As List(Of String)
    ''' <summary>
    ''' Passes the list object through unchanged. The class neither copies nor deduplicates entries,
    ''' so a directory added twice appears twice.
    ''' </summary>
    Public Property DirList() As List(Of String)
        Get
            Return _dirList
        End Get
        Set(value As List(Of String))
            _dirList = value
        End Set
    End Property

    ''' <summary>
    ''' Nothing until a caller assigns a list. Code that appends errors must assign an instance
    ''' first or the first Add fails.
    ''' </summary>
    Private _validationErrors As List(Of String)
    ''' <summary>
    ''' Because the list is returned by reference, errors added in one step and read in another come
    ''' from the same growing list. Emptying it means calling Clear on it or assigning a fresh list.
    ''' </summary>
    Public Property ValidationErrors() As List(Of String)
        Get
            Return _validationErrors
        End Get
        Set(value As List(Of String))
            _validationErrors = value
        End Set
    End Property

    ''' <summary>
    ''' Declared as Date while the property uses DateTime; in Visual Basic these name the same
    ''' System.DateTime type, so no conversion happens between field and property. If never set, it
    ''' holds DateTime.MinValue.
    ''' </summary>
    Private _lastProcessDate As Date
    ''' <summary>
    ''' Stores and returns the value as given, including its time of day and Kind. Nothing here
    ''' converts time zones or drops the time part.
    ''' </summary>
    Public Property LastProcessDate() As DateTime
        Get
            Return _lastProcessDate
        End Get
        Set(value As DateTime)
            _lastProcessDate = value
        End Set
    End Property

#End Region


#Region "Orders properties"
    ''' <summary>
    ''' Nothing until assigned. Like every workbook string in this class, it is text only and is
    ''' never opened or checked here.
    ''' </summary>
    Private _ordersBaseWorkbook As String
    ''' <summary>
    ''' A pure pass-through: no check that the path exists or names a readable file.
    ''' </summary>
    Public Property OrdersBaseWorkbook() As String
        Get
            Return _ordersBaseWorkbook
        End Get
        Set(value As String)
            _ordersBaseWorkbook = value
        End Set
    End Property

    ''' <summary>
    ''' Kept apart from _ordersBaseWorkbook. The two may hold different or identical text, and the
    ''' class never compares them.
    ''' </summary>
    Private _ordersDBWorkbook As String
    Public Property OrdersDBWorkbook() As String
        Get
            Return _ordersDBWorkbook
        End Get
        Set(value As String)
            _ordersDBWorkbook = value
        End Set
    End Property

    ''' <summary>
    ''' An Integer that defaults to 0 when never set, so a reader cannot tell an unassigned header
    ''' row from one assigned 0.
    ''' </summary>
    Private _ordersDataHeaderRow As Integer
    ''' <summary>
    ''' No range check: zero or negative row numbers are stored exactly as given.
    ''' </summary>
    Public Property OrdersDataHeaderRow() As Integer
        Get
            Return _ordersDataHeaderRow
        End Get
        Set(value As Integer)
            _ordersDataHeaderRow = value
        End Set
    End Property

    ''' <summary>
    ''' Shares a name prefix with the header row but is not linked to it, and nothing makes it
    ''' greater than or equal to OrdersDataHeaderRow. A caller counting rows between them with
    ''' header 3 and last 10 gets 10 - 3 = 7.
    ''' </summary>
    Private _ordersDataLastRow As Integer
    ''' <summary>
    ''' The setter accepts any Integer, including values below OrdersDataHeaderRow.
    ''' </summary>
    Public Property OrdersDataLastRow() As Integer
        Get
            Return _ordersDataLastRow
        End Get
        Set(value As Integer)
            _ordersDataLastRow = value
        End Set
    End Property

    ''' <summary>
    ''' The String half of a pair whose Integer half is _ordersDataTxnDateIdx. Each half is set on
    ''' its own.
    ''' </summary>
    Private _ordersDataTxnDate As String
    ''' <summary>
    ''' No trimming or case folding is applied, so the text read back is exactly the text assigned.
    ''' </summary>
    Public Property OrdersDataTxnDate() As String
        Get
            Return _ordersDataTxnDate
        End Get
        Set(value As String)
            _ordersDataTxnDate = value
        End Set
    End Property

    ''' <summary>
    ''' Defaults to 0 if never set. Changing OrdersDataTxnDate leaves this index as it was until it
    ''' is assigned too.
    ''' </summary>
    Private _ordersDataTxnDateIdx As Integer
    ''' <summary>
    ''' Stores any Integer, negative ones included. Any bounds check belongs to the code that uses
    ''' it.
    ''' </summary>
    Public Property OrdersDataTxnDateIdx() As Integer
        Get
            Return _ordersDataTxnDateIdx
        End Get
        Set(value As Integer)
            _ordersDataTxnDateIdx = value
        End Set
    End Property

    ''' <summary>
    ''' Follows the same String-then-Idx pattern as the transaction date pair. Every String in this
    ''' region is declared directly above its Integer partner.
    ''' </summary>
    Private _ordersDataStatus As String
    Public Property OrdersDataStatus() As String
        Get
            Return _ordersDataStatus
        End Get
        Set(value As String)
            _ordersDataStatus = value
        End Set
    End Property

    ''' <summary>
    ''' If two Idx properties are given the same number, both values are kept. No uniqueness check
    ''' runs across the pairs.
    ''' </summary>
    Private _ordersDataStatusIdx As Integer
    Public Property OrdersDataStatusIdx() As Integer
        Get
            Return _ordersDataStatusIdx
        End Get
        Set(value As Integer)
            _ordersDataStatusIdx = value
        End Set
    End Property

    ''' <summary>
    ''' The subtotal text is stored as a String like every non-Idx member here, not as a number.
    ''' </summary>
    Private _ordersDataSubtotal As String
    Public Property OrdersDataSubtotal() As String
        Get
            Return _ordersDataSubtotal
        End Get
        Set(value As String)
            _ordersDataSubtotal = value
        End Set
    End Property

    ''' <summary>
    ''' Unset, this reads 0, the same as every other Idx property that has not been assigned.
    ''' </summary>
    Private _ordersDataSubtotalIdx As Integer
    Public Property OrdersDataSubtotalIdx() As Integer
        Get
            Return _ordersDataSubtotalIdx
        End Get
        Set(value As Integer)
            _ordersDataSubtotalIdx = value
        End Set
    End Property

    ''' <summary>
    ''' The credits pair is independent of the adjustments and discount pairs. Setting one leaves
    ''' the others unchanged.
    ''' </summary>
    Private _ordersDataCredits As String
    Public Property OrdersDataCredits() As String
        Get
            Return _ordersDataCredits
        End Get
        Set(value As String)
            _ordersDataCredits = value
        End Set
    End Property

    Private _ordersDataCreditsIdx As Integer
    Public Property OrdersDataCreditsIdx() As Integer
        Get
            Return _ordersDataCreditsIdx
        End Get
        Set(value As Integer)
            _ordersDataCreditsIdx = value
        End Set
    End Property

    ''' <summary>
    ''' Adjustments get their own pair, separate from credits and from both discount pairs.
    ''' </summary>
    Private _ordersDataAdjustments As String
    Public Property OrdersDataAdjustments() As String
        Get
            Return _ordersDataAdjustments
        End Get
        Set(value As String)
            _ordersDataAdjustments = value
        End Set
    End Property

    Private _ordersDataAdjustmentsIdx As Integer
    Public Property OrdersDataAdjustmentsIdx() As Integer
        Get
            Return _ordersDataAdjustmentsIdx
        End Get
        Set(value As Integer)
            _ordersDataAdjustmentsIdx = value
        End Set
    End Property

    ''' <summary>
    ''' Order-level discounts have their own pair, distinct from OrdersDataLineDiscounts below.
    ''' Assigning one never touches the other.
    ''' </summary>
    Private _ordersDataOrderDiscounts As String
    Public Property OrdersDataOrderDiscounts() As String
        Get
            Return _ordersDataOrderDiscounts
        End Get
        Set(value As String)
            _ordersDataOrderDiscounts = value
        End Set
    End Property

    Private _ordersDataOrderDiscountsIdx As Integer
    Public Property OrdersDataOrderDiscountsIdx() As Integer
        Get
            Return _ordersDataOrderDiscountsIdx
        End Get
        Set(value As Integer)
            _ordersDataOrderDiscountsIdx = value
        End Set
    End Property

    ''' <summary>
    ''' This is the plural OrdersDataLineDiscounts in the orders data section, different from the
    ''' singular OrdersLineItemsLineDiscount in the line-items section. Edits must target the
    ''' intended one.
    ''' </summary>
    Private _ordersDataLineDiscounts As String
    Public Property OrdersDataLineDiscounts() As String
        Get
            Return _ordersDataLineDiscounts
        End Get
        Set(value As String)
            _ordersDataLineDiscounts = value
        End Set
    End Property

    Private _ordersDataLineDiscountsIdx As Integer
    Public Property OrdersDataLineDiscountsIdx() As Integer
        Get
            Return _ordersDataLineDiscountsIdx
        End Get
        Set(value As Integer)
            _ordersDataLineDiscountsIdx = value
        End Set
    End Property

    ''' <summary>
    ''' The loyalty pair in the orders group. The returns group keeps a separate loyalty pair that
    ''' is not linked to this one.
    ''' </summary>
    Private _ordersDataLoyalty As String
    Public Property OrdersDataLoyalty() As String
        Get
            Return _ordersDataLoyalty
        End Get
        Set(value As String)
            _ordersDataLoyalty = value
        End Set
    End Property

    Private _ordersDataLoyaltyIdx As Integer
    Public Property OrdersDataLoyaltyIdx() As Integer
        Get
            Return _ordersDataLoyaltyIdx
        End Get
        Set(value As Integer)
            _ordersDataLoyaltyIdx = value
        End Set
    End Property

    ''' <summary>
    ''' The fees pair exists only in the orders data section. No other group declares a fees
    ''' property.
    ''' </summary>
    Private _ordersDataFees As String
    Public Property OrdersDataFees() As String
        Get
            Return _ordersDataFees
        End Get
        Set(value As String)
            _ordersDataFees = value
        End Set
    End Property

    Private _ordersDataFeesIdx As Integer
    Public Property OrdersDataFeesIdx() As Integer
        Get
            Return _ordersDataFeesIdx
        End Get
        Set(value As Integer)
            _ordersDataFeesIdx = value
        End Set
    End Property

    ''' <summary>
    ''' Total tax text and its index follow the same rules: default Nothing and 0, with no link
    ''' between them.
    ''' </summary>
    Private _ordersDataTotalTax As String
    Public Property OrdersDataTotalTax() As String
        Get
            Return _ordersDataTotalTax
        End Get
        Set(value As String)
            _ordersDataTotalTax = value
        End Set
    End Property

    Private _ordersDataTotalTaxIdx As Integer
    Public Property OrdersDataTotalTaxIdx() As Integer
        Get
            Return _ordersDataTotalTaxIdx
        End Get
        Set(value As Integer)
            _ordersDataTotalTaxIdx = value
        End Set
    End Property

    ''' <summary>
    ''' The orders group calls this GrandTotal, while the returns group uses FinalTotal. Code
    ''' handling both must use each name as it stands.
    ''' </summary>
    Private _ordersDataGrandTotal As String
    Public Property OrdersDataGrandTotal() As String
        Get
            Return _ordersDataGrandTotal
        End Get
        Set(value As String)
            _ordersDataGrandTotal = value
        End Set
    End Property

    Private _ordersDataGrandTotalIdx As Integer
    Public Property OrdersDataGrandTotalIdx() As Integer
        Get
            Return _ordersDataGrandTotalIdx
        End Get
        Set(value As Integer)
            _ordersDataGrandTotalIdx = value
        End Set
    End Property

    ''' <summary>
    ''' The payment type pair for orders, separate from the returns payment type pair.
    ''' </summary>
    Private _ordersDataPaymentType As String
    Public Property OrdersDataPaymentType() As String
        Get
            Return _ordersDataPaymentType
        End Get
        Set(value As String)
            _ordersDataPaymentType = value
        End Set
    End Property

    Private _ordersDataPaymentTypeIdx As Integer
    Public Property OrdersDataPaymentTypeIdx() As Integer
        Get
            Return _ordersDataPaymentTypeIdx
        End Get
        Set(value As Integer)
            _ordersDataPaymentTypeIdx = value
        End Set
    End Property

    ''' <summary>
    ''' The order-level COGS pair, distinct from OrdersLineItemsLineCOGS in the line-items section.
    ''' </summary>
    Private _ordersDataOrderCOGS As String
    Public Property OrdersDataOrderCOGS() As String
        Get
            Return _ordersDataOrderCOGS
        End Get
        Set(value As String)
            _ordersDataOrderCOGS = value
        End Set
    End Property

    Private _ordersDataOrderCOGSIdx As Integer
    Public Property OrdersDataOrderCOGSIdx() As Integer
        Get
            Return _ordersDataOrderCOGSIdx
        End Get
        Set(value As Integer)
            _ordersDataOrderCOGSIdx = value
        End Set
    End Property

    ''' <summary>
    ''' A second header/last-row pair in the orders region, independent of OrdersDataHeaderRow and
    ''' OrdersDataLastRow. Both pairs default to 0.
    ''' </summary>
    Private _ordersLineItemsHeaderRow As Integer
    Public Property OrdersLineItemsHeaderRow() As Integer
        Get
            Return _ordersLineItemsHeaderRow
        End Get
        Set(value As Integer)
            _ordersLineItemsHeaderRow = value
        End Set
    End Property

    ''' <summary>
    ''' Not tied to OrdersLineItemsHeaderRow. Any ordering between the two values is left to the
    ''' caller.
    ''' </summary>
    Private _ordersLineItemsLastRow As Integer
    Public Property OrdersLineItemsLastRow() As Integer
        Get
            Return _ordersLineItemsLastRow
        End Get
        Set(value As Integer)
            _ordersLineItemsLastRow = value
        End Set
    End Property

    ''' <summary>
    ''' Only the line-items section of the orders region stores an order ID pair; the orders data
    ''' section has none.
    ''' </summary>
    Private _ordersLineItemsOrderID As String
    Public Property OrdersLineItemsOrderID() As String
        Get
            Return _ordersLineItemsOrderID
        End Get
        Set(value As String)
            _ordersLineItemsOrderID = value
        End Set
    End Property

    Private _ordersLineItemsOrderIDIdx As Integer
    Public Property OrdersLineItemsOrderIDIdx() As Integer
        Get
            Return _ordersLineItemsOrderIDIdx
        End Get
        Set(value As Integer)
            _ordersLineItemsOrderIDIdx = value
        End Set
    End Property

    ''' <summary>
    ''' A transaction date pair is stored for both the data and line-items sections. Assigning one
    ''' does not update the other.
    ''' </summary>
    Private _ordersLineItemsTxnDate As String
    Public Property OrdersLineItemsTxnDate() As String
        Get
            Return _ordersLineItemsTxnDate
        End Get
        Set(value As String)
            _ordersLineItemsTxnDate = value
        End Set
    End Property

    Private _ordersLineItemsTxnDateIdx As Integer
    Public Property OrdersLineItemsTxnDateIdx() As Integer
        Get
            Return _ordersLineItemsTxnDateIdx
        End Get
        Set(value As Integer)
            _ordersLineItemsTxnDateIdx = value
        End Set
    End Property

    ''' <summary>
    ''' The status pair repeats here for line items, separate from OrdersDataStatus and its index.
    ''' </summary>
    Private _ordersLineItemsStatus As String
    Public Property OrdersLineItemsStatus() As String
        Get
            Return _ordersLineItemsStatus
        End Get
        Set(value As String)
            _ordersLineItemsStatus = value
        End Set
    End Property

    Private _ordersLineItemsStatusIdx As Integer
    Public Property OrdersLineItemsStatusIdx() As Integer
        Get
            Return _ordersLineItemsStatusIdx
        End Get
        Set(value As Integer)
            _ordersLineItemsStatusIdx = value
        End Set
    End Property

    ''' <summary>
    ''' Product type appears only in the line-items sections of the orders and returns groups. The
    ''' purchase orders group uses ItemType instead.
    ''' </summary>
    Private _ordersLineItemsProductType As String
    Public Property OrdersLineItemsProductType() As String
        Get
            Return _ordersLineItemsProductType
        End Get
        Set(value As String)
            _ordersLineItemsProductType = value
        End Set
    End Property

    Private _ordersLineItemsProductTypeIdx As Integer
    Public Property OrdersLineItemsProductTypeIdx() As Integer
        Get
            Return _ordersLineItemsProductTypeIdx
        End Get
        Set(value As Integer)
            _ordersLineItemsProductTypeIdx = value
        End Set
    End Property

    ''' <summary>
    ''' The line sales pair has no counterpart in the orders data section.
    ''' </summary>
    Private _ordersLineItemsLineSales As String
    Public Property OrdersLineItemsLineSales() As String
        Get
            Return _ordersLineItemsLineSales
        End Get
        Set(value As String)
            _ordersLineItemsLineSales = value
        End Set
    End Property

    Private _ordersLineItemsLineSalesIdx As Integer
    Public Property OrdersLineItemsLineSalesIdx() As Integer
        Get
            Return _ordersLineItemsLineSalesIdx
        End Get
        Set(value As Integer)
            _ordersLineItemsLineSalesIdx = value
        End Set
    End Property

    ''' <summary>
    ''' The singular line discount for line items, not to be confused with OrdersDataLineDiscounts.
    ''' </summary>
    Private _ordersLineItemsLineDiscount As String
    Public Property OrdersLineItemsLineDiscount() As String
        Get
            Return _ordersLineItemsLineDiscount
        End Get
        Set(value As String)
            _ordersLineItemsLineDiscount = value
        End Set
    End Property

    Private _ordersLineItemsLineDiscountIdx As Integer
    Public Property OrdersLineItemsLineDiscountIdx() As Integer
        Get
            Return _ordersLineItemsLineDiscountIdx
        End Get
        Set(value As Integer)
            _ordersLineItemsLineDiscountIdx = value
        End Set
    End Property

    ''' <summary>
    ''' The line-level COGS pair, kept separate from the order-level OrdersDataOrderCOGS.
    ''' </summary>
    Private _ordersLineItemsLineCOGS As String
    Public Property OrdersLineItemsLineCOGS() As String
        Get
            Return _ordersLineItemsLineCOGS
        End Get
        Set(value As String)
            _ordersLineItemsLineCOGS = value
        End Set
    End Property

    Private _ordersLineItemsLineCOGSIdx As Integer
    Public Property OrdersLineItemsLineCOGSIdx() As Integer
        Get
            Return _ordersLineItemsLineCOGSIdx
        End Get
        Set(value As Integer)
            _ordersLineItemsLineCOGSIdx = value
        End Set
    End Property
#End Region


#Region "Returns properties"

    ''' <summary>
    ''' Same shape as the orders workbook strings, with its own separate storage.
    ''' </summary>
    Private _returnsBaseWorkbook As String
    Public Property ReturnsBaseWorkbook() As String
        Get
            Return _returnsBaseWorkbook
        End Get
        Set(value As String)
            _returnsBaseWorkbook = value
        End Set
    End Property

    ''' <summary>
    ''' Independent of ReturnsBaseWorkbook. Neither value is checked against the other.
    ''' </summary>
    Private _returnsDBWorkbook As String
    Public Property ReturnsDBWorkbook() As String
        Get
            Return _returnsDBWorkbook
        End Get
        Set(value As String)
            _returnsDBWorkbook = value
        End Set
    End Property

    ''' <summary>
    ''' Names in this region repeat the word: ReturnsReturns for the first section and
    ''' ReturnsLineItems for the second. Callers must use those exact property names.
    ''' </summary>
    Private _returnsReturnsHeaderRow As Integer
    Public Property ReturnsReturnsHeaderRow() As Integer
        Get
            Return _returnsReturnsHeaderRow
        End Get
        Set(value As Integer)
            _returnsReturnsHeaderRow = value
        End Set
    End Property

    ''' <summary>
    ''' Defaults to 0 and has no link to ReturnsReturnsHeaderRow.
    ''' </summary>
    Private _returnsReturnsLastRow As Integer
    Public Property ReturnsReturnsLastRow() As Integer
        Get
            Return _returnsReturnsLastRow
        End Get
        Set(value As Integer)
            _returnsReturnsLastRow = value
        End Set
    End Property

    ''' <summary>
    ''' The return ID pair for the first section. ReturnsLineItemsReturnID below is a separate pair
    ''' with its own index.
    ''' </summary>
    Private _returnsReturnsReturnID As String
    Public Property ReturnsReturnsReturnID() As String
        Get
            Return _returnsReturnsReturnID
        End Get
        Set(value As String)
            _returnsReturnsReturnID = value
        End Set
    End Property

    Private _returnsReturnsReturnIDIdx As Integer
    Public Property ReturnsReturnsReturnIDIdx() As Integer
        Get
            Return _returnsReturnsReturnIDIdx
        End Get
        Set(value As Integer)
            _returnsReturnsReturnIDIdx = value
        End Set
    End Property

    ''' <summary>
    ''' The transaction date pair for returns, unrelated to the orders or purchase orders date
    ''' pairs.
    ''' </summary>
    Private _returnsReturnsTxnDate As String
    Public Property ReturnsReturnsTxnDate() As String
        Get
            Return _returnsReturnsTxnDate
        End Get
        Set(value As String)
            _returnsReturnsTxnDate = value
        End Set
    End Property

    Private _returnsReturnsTxnDateIdx As Integer
    Public Property ReturnsReturnsTxnDateIdx() As Integer
        Get
            Return _returnsReturnsTxnDateIdx
        End Get
        Set(value As Integer)
            _returnsReturnsTxnDateIdx = value
        End Set
    End Property

    ''' <summary>
    ''' Returns subtotal text and index, stored exactly as assigned.
    ''' </summary>
    Private _returnsReturnsSubtotal As String
    Public Property ReturnsReturnsSubtotal() As String
        Get
            Return _returnsReturnsSubtotal
        End Get
        Set(value As String)
            _returnsReturnsSubtotal = value
        End Set
    End Property

    Private _returnsReturnsSubtotalIdx As Integer
    Public Property ReturnsReturnsSubtotalIdx() As Integer
        Get
            Return _returnsReturnsSubtotalIdx
        End Get
        Set(value As Integer)
            _returnsReturnsSubtotalIdx = value
        End Set
    End Property

    ''' <summary>
    ''' Returns credits are kept apart from OrdersDataCredits, even though the names match after the
    ''' prefix.
    ''' </summary>
    Private _returnsReturnsCredits As String
    Public Property ReturnsReturnsCredits() As String
        Get
            Return _returnsReturnsCredits
        End Get
        Set(value As String)
            _returnsReturnsCredits = value
        End Set
    End Property

    Private _returnsReturnsCreditsIdx As Integer
    Public Property ReturnsReturnsCreditsIdx() As Integer
        Get
            Return _returnsReturnsCreditsIdx
        End Get
        Set(value As Integer)
            _returnsReturnsCreditsIdx = value
        End Set
    End Property

    ''' <summary>
    ''' The adjustments pair for returns, independent of the credits and discounts pairs beside it.
    ''' </summary>
    Private _returnsReturnsAdjustments As String
    Public Property ReturnsReturnsAdjustments() As String
        Get
            Return _returnsReturnsAdjustments
        End Get
        Set(value As String)
            _returnsReturnsAdjustments = value
        End Set
    End Property

    Private _returnsReturnsAdjustmentsIdx As Integer
    Public Property ReturnsReturnsAdjustmentsIdx() As Integer
        Get
            Return _returnsReturnsAdjustmentsIdx
        End Get
        Set(value As Integer)
            _returnsReturnsAdjustmentsIdx = value
        End Set
    End Property

    ''' <summary>
    ''' Returns keep a single Discounts pair, where the orders group splits order and line discounts
    ''' into two.
    ''' </summary>
    Private _returnsReturnsDiscounts As String
    Public Property ReturnsReturnsDiscounts() As String
        Get
            Return _returnsReturnsDiscounts
        End Get
        Set(value As String)
            _returnsReturnsDiscounts = value
        End Set
    End Property

    Private _returnsReturnsDiscountsIdx As Integer
    Public Property ReturnsReturnsDiscountsIdx() As Integer
        Get
            Return _returnsReturnsDiscountsIdx
        End Get
        Set(value As Integer)
            _returnsReturnsDiscountsIdx = value
        End Set
    End Property

    ''' <summary>
    ''' Returns loyalty has its own storage and does not mirror OrdersDataLoyalty.
    ''' </summary>
    Private _returnsReturnsLoyalty As String
    Public Property ReturnsReturnsLoyalty() As String
        Get
            Return _returnsReturnsLoyalty
        End Get
        Set(value As String)
            _returnsReturnsLoyalty = value
        End Set
    End Property

    Private _returnsReturnsLoyaltyIdx As Integer
    Public Property ReturnsReturnsLoyaltyIdx() As Integer
        Get
            Return _returnsReturnsLoyaltyIdx
        End Get
        Set(value As Integer)
            _returnsReturnsLoyaltyIdx = value
        End Set
    End Property

    ''' <summary>
    ''' Named FinalTotal here, while the orders group uses GrandTotal for its matching position.
    ''' </summary>
    Private _returnsReturnsFinalTotal As String
    Public Property ReturnsReturnsFinalTotal() As String
        Get
            Return _returnsReturnsFinalTotal
        End Get
        Set(value As String)
            _returnsReturnsFinalTotal = value
        End Set
    End Property

    Private _returnsReturnsFinalTotalIdx As Integer
    Public Property ReturnsReturnsFinalTotalIdx() As Integer
        Get
            Return _returnsReturnsFinalTotalIdx
        End Get
        Set(value As Integer)
            _returnsReturnsFinalTotalIdx = value
        End Set
    End Property

    ''' <summary>
    ''' The payment type pair for returns. It sits alongside a separate refund type pair.
    ''' </summary>
    Private _returnsReturnsPaymentType As String
    Public Property ReturnsReturnsPaymentType() As String
        Get
            Return _returnsReturnsPaymentType
        End Get
        Set(value As String)
            _returnsReturnsPaymentType = value
        End Set
    End Property

    Private _returnsReturnsPaymentTypeIdx As Integer
    Public Property ReturnsReturnsPaymentTypeIdx() As Integer
        Get
            Return _returnsReturnsPaymentTypeIdx
        End Get
        Set(value As Integer)
            _returnsReturnsPaymentTypeIdx = value
        End Set
    End Property

    ''' <summary>
    ''' Refund type and payment type are distinct pairs. Setting either leaves the other as it was.
    ''' </summary>
    Private _returnsReturnsRefundType As String
    Public Property ReturnsReturnsRefundType() As String
        Get
            Return _returnsReturnsRefundType
        End Get
        Set(value As String)
            _returnsReturnsRefundType = value
        End Set
    End Property

    Private _returnsReturnsRefundTypeIdx As Integer
    Public Property ReturnsReturnsRefundTypeIdx() As Integer
        Get
            Return _returnsReturnsRefundTypeIdx
        End Get
        Set(value As Integer)
            _returnsReturnsRefundTypeIdx = value
        End Set
    End Property

    ''' <summary>
    ''' The order-level COGS pair for returns, separate from ReturnsLineItemsLineCOGS.
    ''' </summary>
    Private _returnsReturnsOrderCOGS As String
    Public Property ReturnsReturnsOrderCOGS() As String
        Get
            Return _returnsReturnsOrderCOGS
        End Get
        Set(value As String)
            _returnsReturnsOrderCOGS = value
        End Set
    End Property

    Private _returnsReturnsOrderCOGSIdx As Integer
    Public Property ReturnsReturnsOrderCOGSIdx() As Integer
        Get
            Return _returnsReturnsOrderCOGSIdx
        End Get
        Set(value As Integer)
            _returnsReturnsOrderCOGSIdx = value
        End Set
    End Property

    ''' <summary>
    ''' The returns line-items section has its own header and last row, both 0 until assigned.
    ''' </summary>
    Private _returnsLineItemsHeaderRow As Integer
    Public Property ReturnsLineItemsHeaderRow() As Integer
        Get
            Return _returnsLineItemsHeaderRow
        End Get
        Set(value As Integer)
            _returnsLineItemsHeaderRow = value
        End Set
    End Property

    ''' <summary>
    ''' No check ties this to ReturnsLineItemsHeaderRow or to the first section's last row.
    ''' </summary>
    Private _returnsLineItemsLastRow As Integer
    Public Property ReturnsLineItemsLastRow() As Integer
        Get
            Return _returnsLineItemsLastRow
        End Get
        Set(value As Integer)
            _returnsLineItemsLastRow = value
        End Set
    End Property

    ''' <summary>
    ''' The line-items return ID pair, independent of ReturnsReturnsReturnID.
    ''' </summary>
    Private _returnsLineItemsReturnID As String
    Public Property ReturnsLineItemsReturnID() As String
        Get
            Return _returnsLineItemsReturnID
        End Get
        Set(value As String)
            _returnsLineItemsReturnID = value
        End Set
    End Property

    Private _returnsLineItemsReturnIDIdx As Integer
    Public Property ReturnsLineItemsReturnIDIdx() As Integer
        Get
            Return _returnsLineItemsReturnIDIdx
        End Get
        Set(value As Integer)
            _returnsLineItemsReturnIDIdx = value
        End Set
    End Property

    ''' <summary>
    ''' A second transaction date pair for returns. It is set and read independently of
    ''' ReturnsReturnsTxnDate.
    ''' </summary>
    Private _returnsLineItemsTxnDate As String
    Public Property ReturnsLineItemsTxnDate() As String
        Get
            Return _returnsLineItemsTxnDate
        End Get
        Set(value As String)
            _returnsLineItemsTxnDate = value
        End Set
    End Property

    Private _returnsLineItemsTxnDateIdx As Integer
    Public Property ReturnsLineItemsTxnDateIdx() As Integer
        Get
            Return _returnsLineItemsTxnDateIdx
        End Get
        Set(value As Integer)
            _returnsLineItemsTxnDateIdx = value
        End Set
    End Property

    Private _returnsLineItemsProductType As String
    Public Property ReturnsLineItemsProductType() As String
        Get
            Return _returnsLineItemsProductType
        End Get
        Set(value As String)
            _returnsLineItemsProductType = value
        End Set
    End Property

    Private _returnsLineItemsProductTypeIdx As Integer
    Public Property ReturnsLineItemsProductTypeIdx() As Integer
        Get
            Return _returnsLineItemsProductTypeIdx
        End Get
        Set(value As Integer)
            _returnsLineItemsProductTypeIdx = value
        End Set
    End Property

    ''' <summary>
    ''' The return type pair appears only in the returns line-items section.
    ''' </summary>
    Private _returnsLineItemsReturnType As String
    Public Property ReturnsLineItemsReturnType() As String
        Get
            Return _returnsLineItemsReturnType
        End Get
        Set(value As String)
            _returnsLineItemsReturnType = value
        End Set
    End Property

    Private _returnsLineItemsReturnTypeIdx As Integer
    Public Property ReturnsLineItemsReturnTypeIdx() As Integer
        Get
            Return _returnsLineItemsReturnTypeIdx
        End Get
        Set(value As Integer)
            _returnsLineItemsReturnTypeIdx = value
        End Set
    End Property

    ''' <summary>
    ''' Despite the quantity name, this is a String like every non-Idx member. Only its Idx partner
    ''' is an Integer.
    ''' </summary>
    Private _returnsLineItemsLineQuantity As String
    Public Property ReturnsLineItemsLineQuantity() As String
        Get
            Return _returnsLineItemsLineQuantity
        End Get
        Set(value As String)
            _returnsLineItemsLineQuantity = value
        End Set
    End Property

    Private _returnsLineItemsLineQuantityIdx As Integer
    Public Property ReturnsLineItemsLineQuantityIdx() As Integer
        Get
            Return _returnsLineItemsLineQuantityIdx
        End Get
        Set(value As Integer)
            _returnsLineItemsLineQuantityIdx = value
        End Set
    End Property

    ''' <summary>
    ''' Returns unit price text, separate from PoLineItemsUnitPrice in the purchase orders group.
    ''' </summary>
    Private _returnsLineItemsUnitPrice As String
    Public Property ReturnsLineItemsUnitPrice() As String
        Get
            Return _returnsLineItemsUnitPrice
        End Get
        Set(value As String)
            _returnsLineItemsUnitPrice = value
        End Set
    End Property

    Private _returnsLineItemsUnitPriceIdx As Integer
    Public Property ReturnsLineItemsUnitPriceIdx() As Integer
        Get
            Return _returnsLineItemsUnitPriceIdx
        End Get
        Set(value As Integer)
            _returnsLineItemsUnitPriceIdx = value
        End Set
    End Property

    ''' <summary>
    ''' Line-level COGS for returns, distinct from the order-level ReturnsReturnsOrderCOGS.
    ''' </summary>
    Private _returnsLineItemsLineCOGS As String
    Public Property ReturnsLineItemsLineCOGS() As String
        Get
            Return _returnsLineItemsLineCOGS
        End Get
        Set(value As String)
            _returnsLineItemsLineCOGS = value
        End Set
    End Property

    Private _returnsLineItemsLineCOGSIdx As Integer
    Public Property ReturnsLineItemsLineCOGSIdx() As Integer
        Get
            Return _returnsLineItemsLineCOGSIdx
        End Get
        Set(value As Integer)
            _returnsLineItemsLineCOGSIdx = value
        End Set
    End Property

#End Region


#Region "Purchase orders properties"

    ''' <summary>
    ''' The purchase orders workbook string, following the same storage-only rules as the other
    ''' groups.
    ''' </summary>
    Private _poBaseWorkbook As String
    Public Property PoBaseWorkbook() As String
        Get
            Return _poBaseWorkbook
        End Get
        Set(value As String)
            _poBaseWorkbook = value
        End Set
    End Property

    ''' <summary>
    ''' Independent of PoBaseWorkbook. The class never compares the two.
    ''' </summary>
    Private _poDBWorkbook As String
    Public Property PoDBWorkbook() As String
        Get
            Return _poDBWorkbook
        End Get
        Set(value As String)
            _poDBWorkbook = value
        End Set
    End Property

    ''' <summary>
    ''' Purchase orders data header row. It defaults to 0 and is not range-checked.
    ''' </summary>
    Private _poDataHeaderRow As Integer
    Public Property PoDataHeaderRow() As Integer
        Get
            Return _poDataHeaderRow
        End Get
        Set(value As Integer)
            _poDataHeaderRow = value
        End Set
    End Property

    ''' <summary>
    ''' Not linked to PoDataHeaderRow; any ordering between them is up to the caller.
    ''' </summary>
    Private _poDataLastRow As Integer
    Public Property PoDataLastRow() As Integer
        Get
            Return _poDataLastRow
        End Get
        Set(value As Integer)
            _poDataLastRow = value
        End Set
    End Property

    ''' <summary>
    ''' The transaction date pair for the purchase orders data section.
    ''' </summary>
    Private _poDataTxnDate As String
    Public Property PoDataTxnDate() As String
        Get
            Return _poDataTxnDate
        End Get
        Set(value As String)
            _poDataTxnDate = value
        End Set
    End Property

    Private _poDataTxnDateIdx As Integer
    Public Property PoDataTxnDateIdx() As Integer
        Get
            Return _poDataTxnDateIdx
        End Get
        Set(value As Integer)
            _poDataTxnDateIdx = value
        End Set
    End Property

    ''' <summary>
    ''' A transaction ID pair is stored for both the data and line-items sections here. Each keeps
    ''' its own value and index.
    ''' </summary>
    Private _poDataTxnID As String
    Public Property PoDataTxnID() As String
        Get
            Return _poDataTxnID
        End Get
        Set(value As String)
            _poDataTxnID = value
        End Set
    End Property

    Private _poDataTxnIDIdx As Integer
    Public Property PoDataTxnIDIdx() As Integer
        Get
            Return _poDataTxnIDIdx
        End Get
        Set(value As Integer)
            _poDataTxnIDIdx = value
        End Set
    End Property

    ''' <summary>
    ''' The vendor pair exists only in the purchase orders data section. The line-items section has
    ''' none.
    ''' </summary>
    Private _poDataVendor As String
    Public Property PoDataVendor() As String
        Get
            Return _poDataVendor
        End Get
        Set(value As String)
            _poDataVendor = value
        End Set
    End Property

    Private _poDataVendorIdx As Integer
    Public Property PoDataVendorIdx() As Integer
        Get
            Return _poDataVendorIdx
        End Get
        Set(value As Integer)
            _poDataVendorIdx = value
        End Set
    End Property

    ''' <summary>
    ''' The purchase orders line-items section has its own header and last row, independent of the
    ''' data section's pair.
    ''' </summary>
    Private _poLineItemsHeaderRow As Integer
    Public Property PoLineItemsHeaderRow() As Integer
        Get
            Return _poLineItemsHeaderRow
        End Get
        Set(value As Integer)
            _poLineItemsHeaderRow = value
        End Set
    End Property

    Private _poLineItemsLastRow As Integer
    Public Property PoLineItemsLastRow() As Integer
        Get
            Return _poLineItemsLastRow
        End Get
        Set(value As Integer)
            _poLineItemsLastRow = value
        End Set
    End Property

    ''' <summary>
    ''' The line-items transaction ID, set separately from PoDataTxnID.
    ''' </summary>
    Private _poLineItemsTxnID As String
    Public Property PoLineItemsTxnID() As String
        Get
            Return _poLineItemsTxnID
        End Get
        Set(value As String)
            _poLineItemsTxnID = value
        End Set
    End Property

    Private _poLineItemsTxnIDIdx As Integer
    Public Property PoLineItemsTxnIDIdx() As Integer
        Get
            Return _poLineItemsTxnIDIdx
        End Get
        Set(value As Integer)
            _poLineItemsTxnIDIdx = value
        End Set
    End Property

    ''' <summary>
    ''' A line-items transaction date that is not synced with PoDataTxnDate.
    ''' </summary>
    Private _poLineItemsTxnDate As String
    Public Property PoLineItemsTxnDate() As String
        Get
            Return _poLineItemsTxnDate
        End Get
        Set(value As String)
            _poLineItemsTxnDate = value
        End Set
    End Property

    Private _poLineItemsTxnDateIdx As Integer
    Public Property PoLineItemsTxnDateIdx() As Integer
        Get
            Return _poLineItemsTxnDateIdx
        End Get
        Set(value As Integer)
            _poLineItemsTxnDateIdx = value
        End Set
    End Property

    ''' <summary>
    ''' This group uses ItemType where the orders and returns line items use ProductType. Code
    ''' reading across groups must use each name as it stands.
    ''' </summary>
    Private _poLineItemsItemType As String
    Public Property PoLineItemsItemType() As String
        Get
            Return _poLineItemsItemType
        End Get
        Set(value As String)
            _poLineItemsItemType = value
        End Set
    End Property

    Private _poLineItemsItemTypeIdx As Integer
    Public Property PoLineItemsItemTypeIdx() As Integer
        Get
            Return _poLineItemsItemTypeIdx
        End Get
        Set(value As Integer)
            _poLineItemsItemTypeIdx = value
        End Set
    End Property

    ''' <summary>
    ''' In the purchase orders group, the subtotal pair lives in the line-items section rather than
    ''' the data section.
    ''' </summary>
    Private _poLineItemsSubtotal As String
    Public Property PoLineItemsSubtotal() As String
        Get
            Return _poLineItemsSubtotal
        End Get
        Set(value As String)
            _poLineItemsSubtotal = value
        End Set
    End Property

    Private _poLineItemsSubtotalIdx As Integer
    Public Property PoLineItemsSubtotalIdx() As Integer
        Get
            Return _poLineItemsSubtotalIdx
        End Get
        Set(value As Integer)
            _poLineItemsSubtotalIdx = value
        End Set
    End Property

    ''' <summary>
    ''' Units and units received are two separate pairs. Setting one never changes the other.
    ''' </summary>
    Private _poLineItemsUnits As String
    Public Property PoLineItemsUnits() As String
        Get
            Return _poLineItemsUnits
        End Get
        Set(value As String)
            _poLineItemsUnits = value
        End Set
    End Property

    Private _poLineItemsUnitsIdx As Integer
    Public Property PoLineItemsUnitsIdx() As Integer
        Get
            Return _poLineItemsUnitsIdx
        End Get
        Set(value As Integer)
            _poLineItemsUnitsIdx = value
        End Set
    End Property

    ''' <summary>
    ''' Stored text only. Nothing compares units received with units.
    ''' </summary>
    Private _poLineItemsUnitsReceived As String
    Public Property PoLineItemsUnitsReceived() As String
        Get
            Return _poLineItemsUnitsReceived
        End Get
        Set(value As String)
            _poLineItemsUnitsReceived = value
        End Set
    End Property

    Private _poLineItemsUnitsReceivedIdx As Integer
    Public Property PoLineItemsUnitsReceivedIdx() As Integer
        Get
            Return _poLineItemsUnitsReceivedIdx
        End Get
        Set(value As Integer)
            _poLineItemsUnitsReceivedIdx = value
        End Set
    End Property

    ''' <summary>
    ''' The excise amount pair is distinct from PoLineItemsUnitExciseTax below. Each has its own
    ''' Idx.
    ''' </summary>
    Private _poLineItemsExciseAmount As String
    Public Property PoLineItemsExciseAmount() As String
        Get
            Return _poLineItemsExciseAmount
        End Get
        Set(value As String)
            _poLineItemsExciseAmount = value
        End Set
    End Property

    Private _poLineItemsExciseAmountIdx As Integer
    Public Property PoLineItemsExciseAmountIdx() As Integer
        Get
            Return _poLineItemsExciseAmountIdx
        End Get
        Set(value As Integer)
            _poLineItemsExciseAmountIdx = value
        End Set
    End Property

    ''' <summary>
    ''' Purchase order unit price, separate from the returns unit price pair.
    ''' </summary>
    Private _poLineItemsUnitPrice As String
    Public Property PoLineItemsUnitPrice() As String
        Get
            Return _poLineItemsUnitPrice
        End Get
        Set(value As String)
            _poLineItemsUnitPrice = value
        End Set
    End Property

    Private _poLineItemsUnitPriceIdx As Integer
    Public Property PoLineItemsUnitPriceIdx() As Integer
        Get
            Return _poLineItemsUnitPriceIdx
        End Get
        Set(value As Integer)
            _poLineItemsUnitPriceIdx = value
        End Set
    End Property

    ''' <summary>
    ''' The unit excise tax pair, the last member of the purchase orders group.
    ''' </summary>
    Private _poLineItemsUnitExciseTax As String
    Public Property PoLineItemsUnitExciseTax() As String
        Get
            Return _poLineItemsUnitExciseTax
        End Get
        Set(value As String)
            _poLineItemsUnitExciseTax = value
        End Set
    End Property

    Private _poLineItemsUnitExciseTaxIdx As Integer
    Public Property PoLineItemsUnitExciseTaxIdx() As Integer
        Get
            Return _poLineItemsUnitExciseTaxIdx
        End Get
        Set(value As Integer)
            _poLineItemsUnitExciseTaxIdx = value
        End Set
    End Property
#End Region


#Region "Taxes properties"

    ''' <summary>
    ''' The taxes workbook string, stored as text like the other groups' workbook strings.
    ''' </summary>
    Private _taxesBaseWorkbook As String
    Public Property TaxesBaseWorkbook() As String
        Get
            Return _taxesBaseWorkbook
        End Get
        Set(value As String)
            _taxesBaseWorkbook = value
        End Set
    End Property

    ''' <summary>
    ''' Independent of TaxesBaseWorkbook, with no comparison between the two.
    ''' </summary>
    Private _taxesDBWorkbook As String
    Public Property TaxesDBWorkbook() As String
        Get
            Return _taxesDBWorkbook
        End Get
        Set(value As String)
            _taxesDBWorkbook = value
        End Set
    End Property

    ''' <summary>
    ''' The taxes group has only this one header/last-row pair, for its description section.
    ''' </summary>
    Private _taxesDescriptionHeaderRow As Integer
    Public Property TaxesDescriptionHeaderRow() As Integer
        Get
            Return _taxesDescriptionHeaderRow
        End Get
        Set(value As Integer)
            _taxesDescriptionHeaderRow = value
        End Set
    End Property

    ''' <summary>
    ''' Defaults to 0 and is not tied to TaxesDescriptionHeaderRow.
    ''' </summary>
    Private _taxesDescriptionLastRow As Integer
    Public Property TaxesDescriptionLastRow() As Integer
        Get
            Return _taxesDescriptionLastRow
        End Get
        Set(value As Integer)
            _taxesDescriptionLastRow = value
        End Set
    End Property

    ''' <summary>
    ''' The description name pair, the only pair in the taxes group whose prefix matches its
    ''' header/last-row properties.
    ''' </summary>
    Private _taxesDescriptionName As String
    Public Property TaxesDescriptionName() As String
        Get
            Return _taxesDescriptionName
        End Get
        Set(value As String)
            _taxesDescriptionName = value
        End Set
    End Property

    Private _taxesDescriptionNameIdx As Integer
    Public Property TaxesDescriptionNameIdx() As Integer
        Get
            Return _taxesDescriptionNameIdx
        End Get
        Set(value As Integer)
            _taxesDescriptionNameIdx = value
        End Set
    End Property

    ''' <summary>
    ''' The rate and included pairs have no header or last-row property of their own. Only the
    ''' description section has one.
    ''' </summary>
    Private _taxesRateName As String
    Public Property TaxesRateName() As String
        Get
            Return _taxesRateName
        End Get
        Set(value As String)
            _taxesRateName = value
        End Set
    End Property

    Private _taxesRateNameIdx As Integer
    Public Property TaxesRateNameIdx() As Integer
        Get
            Return _taxesRateNameIdx
        End Get
        Set(value As Integer)
            _taxesRateNameIdx = value
        End Set
    End Property

    ''' <summary>
    ''' The included pair follows the same String-plus-Idx pattern, with no link between its two
    ''' halves.
    ''' </summary>
    Private _taxesIncludedName As String
    Public Property TaxesIncludedName() As String
        Get
            Return _taxesIncludedName
        End Get
        Set(value As String)
            _taxesIncludedName = value
        End Set
    End Property

    ''' <summary>
    ''' The last Idx property. Like every Idx property, it reads 0 until assigned and accepts any
    ''' Integer.
    ''' </summary>
    Private _taxesIncludedNameIdx As Integer
    Public Property TaxesIncludedNameIdx() As Integer
        Get
            Return _taxesIncludedNameIdx
        End Get
        Set(value As Integer)
            _taxesIncludedNameIdx = value
        End Set
    End Property
#End Region

End Class
