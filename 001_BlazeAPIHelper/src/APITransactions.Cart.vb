' A mutable record of one cart's state: identifiers, timestamps, monetary amounts, tax objects,
' line items, and promotion and refund data. It has no methods, so amounts such as subTotal, tax
' and total are stored as given and are never recomputed from items or from each other.
Imports BlazeAPIHelper.BlazeAPI.APITransactions

Partial Public Class BlazeAPI

    Partial Public Class APITransactions

        ''' <summary>
        ''' Every member is a public read-write auto-property, and nothing here validates values or
        ''' keeps related fields consistent.
        ''' </summary>
        Public Class Cart

            Public Property id As String
            ''' <summary>
            ''' Timestamps are plain Long values, and this code sets no unit or epoch for them.
            ''' </summary>
            Public Property created As Long
            Public Property modified As Long
            Public Property deleted As Boolean
            Public Property updated As Boolean
            Public Property companyId As String
            ''' <summary>
            ''' Nullable Single lets Nothing mean "not set" as distinct from zero. VB lifted
            ''' arithmetic carries Nothing through, so subTotal + tax is Nothing whenever tax is
            ''' Nothing.
            ''' </summary>
            Public Property discount As Single?
            Public Property discountType As String
            Public Property promoCode As String
            Public Property consumerType As String
            Public Property cashReceived As Single?
            ''' <summary>
            ''' Unlike the nullable amounts around it, changeDue is a plain Single and defaults to 0
            ''' rather than Nothing.
            ''' </summary>
            Public Property changeDue As Single
            Public Property paymentOption As String
            Public Property subTotal As Single?
            Public Property totalDiscount As Single?
            Public Property calcCartDiscount As Single?
            Public Property subTotalDiscount As Single?
            Public Property total As Single?
            Public Property taxTable As Taxtable
            Public Property tax As Single?
            Public Property taxResult As Taxresult
            Public Property totalCalcTax As Single?
            Public Property totalPreCalcTax As Single?
            Public Property refundAmount As Single?
            Public Property enableDeliveryFee As Boolean
            Public Property deliveryFee As Single?
            Public Property deliveryDiscount As Single?
            Public Property deliveryDiscountType As String
            ''' <summary>
            ''' Typed as Object, so any value can be stored, and readers must check its runtime type
            ''' before using it.
            ''' </summary>
            Public Property deliveryPromotionId As Object
            Public Property afterTaxDiscount As Single?
            Public Property appliedAfterTaxDiscount As Single?
            Public Property roundAmt As Single?
            Public Property pointSpent As Single?
            ''' <summary>
            ''' Lists start as Nothing because no constructor creates them, so check for Nothing
            ''' before iterating or adding.
            ''' </summary>
            Public Property items As List(Of Item)
            Public Property promotionReqs As List(Of Promotionreq1)
            Public Property promotionReqLogs As List(Of Promotionreqlog)
            Public Property splitPayment As Object
            Public Property blazePayRequest As Blazepayrequest
            Public Property paymentType As String
            Public Property totalExciseTax As Single?
            Public Property totalALExciseTax As Single?
            Public Property balanceDue As Single?
            Public Property creditCardFee As Single?
            Public Property lastCreditCardFee As Single?
            Public Property enableCreditCardFee As Boolean
            Public Property refundOption As String
            Public Property refundOrderItemRequests As List(Of Refundorderitemrequest)
            Public Property requestRefundAmt As Single?
            Public Property finalRefundAmt As Single?
            Public Property adjustmentAmount As Single?
            ''' <summary>
            ''' Elements are untyped Object, so each one needs a type check or cast when read.
            ''' </summary>
            Public Property adjustmentInfoList As List(Of Object)
            Public Property taxRoundOffType As String
            Public Property tipAmount As Single?
            Public Property nonCannabisTaxTable As Noncannabistaxtable
            Public Property cartDiscountNotes As String
            Public Property afterTaxDiscountNotes As String
            Public Property cardFeesLogs As List(Of Object)
            Public Property currentAmount As Single?
            Public Property totalFees As Single?
            Public Property storageLocation As String

        End Class

    End Class

End Class
