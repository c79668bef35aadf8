' Models one purchase order as the nested Value class, a plain holder of public auto-properties
' with no methods, so there is no shared logic or call order. Identifiers are strings, fields such
' as created and dueDate are Long, amounts are nullable Single, and many fields are left as
' Object.
Partial Public Class BlazeAPI

    Partial Public Class APIPurchaseOrders

        Partial Public Class Value
            Public Property id As String
            ''' <summary>
            ''' Stored as a raw Long rather than a Date, so it reads 0 if never set.
            ''' </summary>
            Public Property created As Long
            Public Property modified As Long
            ''' <summary>
            ''' Booleans default to False, so an unset flag looks the same as an explicit False.
            ''' </summary>
            Public Property deleted As Boolean
            Public Property updated As Boolean
            Public Property companyId As String
            Public Property shopId As String
            Public Property dirty As Boolean
            Public Property poNumber As String
            ''' <summary>
            ''' Object-typed fields accept any value or Nothing, so callers must test the runtime
            ''' type before casting.
            ''' </summary>
            Public Property parentPOId As Object
            Public Property parentPONumber As Object
            Public Property approvedDate As Object
            Public Property approvedBy As Object
            Public Property approvedSignature As Object
            Public Property poPaymentTerms As String
            Public Property purchaseOrderStatus As String
            Public Property poPaymentOptions As String
            ''' <summary>
            ''' Has no initializer, so it is Nothing until a list is assigned.
            ''' </summary>
            Public Property companyAssetList As List(Of Object)
            Public Property poProductRequestList As Object
            Public Property vendorId As String
            Public Property receivedDate As Object
            Public Property deliveredBy As Object
            Public Property receivedByEmployeeId As Object
            Public Property createdByEmployeeId As String
            Public Property completedByEmployeeId As Object
            Public Property poType As String
            Public Property completedDate As Object
            Public Property notes As String
            Public Property declineReason As Object
            Public Property declineDate As Object
            ''' <summary>
            ''' Nothing means no value, which is distinct from 0. Single keeps about seven
            ''' significant digits, so amounts above 99999.99 lose cent precision.
            ''' </summary>
            Public Property totalCost As Single?
            Public Property amountPaid As Object
            Public Property submitForApprovalDate As Object
            Public Property archive As Boolean
            Public Property archiveDate As Object
            Public Property customTermDate As Long
            Public Property managerReceiveSignature As Object
            Public Property reference As String
            Public Property qbPurchaseOrderRef As Object
            Public Property grandTotal As Single?
            Public Property totalTax As Single?
            Public Property totalPreCalcTax As Single?
            Public Property totalCalcTax As Single?
            ''' <summary>
            ''' Typed as Taxresult rather than Object, so its members are known at compile time.
            ''' </summary>
            Public Property taxResult As Taxresult
            Public Property transactionType As String
            Public Property customerType As String
            Public Property deliveryAddress As Object
            Public Property deliveryTime As Object
            Public Property deliveryDate As Long
            Public Property termsAndCondition As Object
            Public Property deliveryCharge As Single?
            Public Property enableDeliveryCharge As Boolean
            ''' <summary>
            ''' Nothing here keeps this asset in step with the separate poQrCodeUrl string.
            ''' </summary>
            Public Property poQrCodeAsset As Poqrcodeasset
            Public Property poQrCodeUrl As String
            Public Property flowerSourceType As String
            Public Property shipmentBillId As Object
            ''' <summary>
            ''' discount, fees and totalDiscount are independent, and no code here derives them from
            ''' each other or from grandTotal.
            ''' </summary>
            Public Property discount As Single?
            Public Property fees As Single?
            Public Property purchaseOrderDate As Long
            Public Property dueDate As Long
            Public Property licenseId As String
            Public Property manualClose As Boolean
            Public Property totalDiscount As Single?
        End Class
    End Class
End Class
