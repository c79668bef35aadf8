' Data shapes for a product-category record and its photo, as they arrive from the API, plus flat
' row types for receipt totals, cost of goods, payments, taxes, refunds and bill lines. None of
' the types hold logic. The receipt and bill row types set their strings to empty and their
' numbers to zero, so fields that are never assigned read as blank or zero rather than Nothing.
' The date fields have no initialiser, so they start at the minimum Date value.
Imports Newtonsoft
Partial Public Class BlazeAPI
    Partial Class APIProductCategories
        Partial Class Value
            Public Property updated As Boolean

            Public Property companyId As String

            Public Property shopId As String

            Public Property dirty As Boolean

            Public Property name As String

            Public Property cannabis As Boolean

            ''' <summary>
            ''' Nested photo object, typed by the Photo class declared below.
            ''' </summary>
            Public Property photo As Photo

            Public Property unitType As String

            Public Property active As Boolean

            Public Property priority As Integer

            ''' <summary>
            ''' Nullable, so a missing or null threshold stays Nothing and can be told apart from a
            ''' real zero.
            ''' </summary>
            Public Property lowThreshold As Single?

            Public Property cannabisType As String

            Public Property complianceId As String

            Public Property wmCategory As String

            ''' <summary>
            ''' Holds elements of any type, because nothing here fixes what each entry contains.
            ''' </summary>
            Public Property externalId As List(Of Object)

            ''' <summary>
            ''' Nullable, so an absent count stays Nothing instead of reading as zero.
            ''' </summary>
            Public Property count As Integer?
        End Class

        ''' <summary>
        ''' Photo metadata, with several URL variants for the same image.
        ''' </summary>
        Public Class Photo
            Public Property id As String

            Public Property created As Long

            Public Property modified As Long

            Public Property deleted As Boolean

            Public Property updated As Boolean

            Public Property companyId As String

            Public Property name As String

            Public Property key As String

            Public Property type As String

            Public Property publicURL As String

            Public Property active As Boolean

            Public Property priority As Integer

            Public Property secured As Boolean

            Public Property thumbURL As String

            Public Property mediumURL As String

            Public Property largeURL As String

            Public Property largeX2URL As String

            Public Property origURL As String

            Public Property assetType As String
        End Class
    End Class
    ''' <summary>
    ''' Pairs a category id with its category name, and both start as empty strings.
    ''' </summary>
    Public Class BlazeCategory
        Public Property CategoryId As String = ""
        Public Property ProductCategory As String = ""

    End Class
    ''' <summary>
    ''' One receipt row with sale-level amounts and line-level amounts side by side. ProductCategory
    ''' and OriginalProductCategory are kept as separate fields, so a row keeps both values.
    ''' </summary>
    Public Class ReceiptData
        Public Property MetricSaleTime As Date
        Public Property ProductCategory As String = ""
        Public Property Total As Double = 0.0
        Public Property TotalDiscount As Double = 0.0
        Public Property RefundAmount As Double = 0.0
        Public Property Cogs As Double = 0.0
        Public Property Status As String = ""
        Public Property TransType As String = ""
        Public Property CartDiscount As Double = 0.0
        Public Property CartTotal As Double = 0.0
        Public Property SubTotal As Double = 0.0
        Public Property CalcCartDiscount As Double = 0.0
        Public Property LineDiscount As Double = 0.0
        Public Property LineExtendedPrice As Double = 0.0
        Public Property LineCartDiscount As Double = 0.0
        Public Property QbClass As String = ""
        Public Property CustomerType As String = ""
        Public Property CartChangeDue As Double = 0.0
        Public Property OriginalProductCategory As String = ""
    End Class
    ''' <summary>
    ''' Cost-of-goods row keyed by sale time and category, carrying both category fields just as
    ''' ReceiptData does.
    ''' </summary>
    Public Class ReceiptCOGSData
        Public Property MetricSaleTime As Date
        Public Property ProductCategory As String = ""
        Public Property OriginalProductCategory As String = ""
        Public Property Cogs As Double = 0.0
    End Class
    ''' <summary>
    ''' One payment row per sale time and payment option, holding the amounts and a mapped
    ''' QbPaymentOption name.
    ''' </summary>
    Public Class ReceiptPaymentData
        Public Property MetricSaleTime As Date
        Public Property PaymentOption As String = ""
        Public Property PaymentAmount As Double = 0.0
        Public Property PaymentReceived As Double = 0.0
        Public Property ChangeDue As Double = 0.0
        Public Property CashBack As Double = 0.0
        Public Property QbPaymentOption As String = ""
        ''' <summary>
        ''' Integer that defaults to 0 when not set.
        ''' </summary>
        Public Property DepositBreak As Integer = 0

    End Class
    ''' <summary>
    ''' Tax amount for one tax type at a given sale time.
    ''' </summary>
    Public Class ReceiptTaxData
        Public Property MetricSaleTime As Date
        Public Property TaxType As String = ""
        Public Property TaxAmount As Double = 0.0
    End Class
    Public Class ReceiptRefundData
        Public Property MetricSaleTime As Date
        Public Property RefundOption As String = ""
        Public Property RefundAmount As Double = 0.0
    End Class
    ''' <summary>
    ''' One bill line: an account list id, an amount, a line type and free-text description, all
    ''' starting blank or zero.
    ''' </summary>
    Public Class BillLineData
        Public Property AccountListID As String = ""
        Public Property Amount As Double = 0.0
        Public Property LineType As String = ""
        Public Property Description As String = ""
    End Class

End Class
