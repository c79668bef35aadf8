' Holds one transaction line item as plain settable properties with no logic of its own, and nests
' the tax table, tax result, quantity log, promotion requirement and line-id map types of the
' enclosing transactions class.
Partial Public Class BlazeAPI
    Partial Public Class APITransactions

        ''' <summary>
        ''' Each member is an auto-property with a public setter, so instances are filled and read
        ''' field by field, and nothing keeps related values such as quantity, unitPrice and
        ''' finalPrice consistent.
        ''' </summary>
        Public Class Item
            Public Property id As String
            Public Property created As Long
            Public Property modified As Long
            Public Property deleted As Boolean
            Public Property updated As Boolean
            Public Property companyId As String
            ''' <summary>
            ''' Typed as Object, so it accepts any value including Nothing, and callers must test or
            ''' cast its runtime type before use.
            ''' </summary>
            Public Property parentId As Object
            Public Property orderItemId As String
            ''' <summary>
            ''' Nullable Single, so an unset quantity stays Nothing instead of becoming 0, and VB
            ''' arithmetic on it yields Nothing while it is Nothing.
            ''' </summary>
            Public Property quantity As Single?
            ''' <summary>
            ''' A plain Integer, so it reads 0 when never set, unlike the nullable quantities around
            ''' it.
            ''' </summary>
            Public Property availableDiscountQty As Integer
            Public Property unitQty As Integer
            Public Property useUnitQty As Boolean
            Public Property weightKey As String
            Public Property origQuantity As Single?
            Public Property discountedQty As Single?
            Public Property remarks As Object
            Public Property productId As String
            Public Property cost As Single?
            Public Property unitPrice As Single?
            Public Property discount As Single?
            Public Property discountType As String
            Public Property calcDiscount As Single?
            Public Property finalPrice As Single?
            Public Property calcTax As Single?
            Public Property taxOrder As String
            Public Property taxInfo As Object
            Public Property taxType As String
            Public Property exciseTax As Single?
            ''' <summary>
            ''' Stays Nothing until assigned, so readers must check for Nothing before reaching its
            ''' members.
            ''' </summary>
            Public Property taxTable As APITransactions.Taxtable1
            Public Property taxResult As APITransactions.Taxresult1
            Public Property calcPreTax As Single?
            Public Property status As String
            ''' <summary>
            ''' Has no initializer, so the list is Nothing rather than empty until a caller creates
            ''' it.
            ''' </summary>
            Public Property quantityLogs As List(Of APITransactions.Quantitylog)
            Public Property mixMatched As Boolean
            Public Property ignoreMixMatch As Boolean
            Public Property promotionReqs As List(Of APITransactions.Promotionreq)
            Public Property prepackageItemId As Object
            Public Property batchId As String
            Public Property prepackageId As Object
            Public Property prepackage As Object
            Public Property prepackageProductItem As Object
            ''' <summary>
            ''' Unlike the other quantities, this is non-nullable and reads 0 when unset, so it
            ''' cannot show absence.
            ''' </summary>
            Public Property preparedQty As Single
            Public Property fulfilled As Boolean
            Public Property totalRefundAmount As Single?
            Public Property totalRefundQty As Single?
            Public Property exchangeAmount As Object
            Public Property exchangeQty As Object
            Public Property overridePrice As Single?
            Public Property cogs As Single?
            Public Property origOrderItemId As Object
            Public Property txnLineID As Object
            Public Property txnLineIDMap As APITransactions.Txnlineidmap
            Public Property product As Object
            Public Property batchSku As String
            Public Property perUnitRefundAmt As Single?
            Public Property inventoryId As Object
            Public Property finalized As Boolean
            Public Property finalizedProductId As Object
            Public Property calcCultivationTax As Single?
            Public Property discountNotes As String
            Public Property externalId As Object
            Public Property discountEnabled As Boolean
        End Class

    End Class
End Class
