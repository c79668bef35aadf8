' Holds one product request line of a purchase order as returned by the API. Its properties are
' named after the JSON fields, and two nested classes stand in for the fields that carry map
' objects.
Imports System.Web
Imports Newtonsoft.Json

Partial Public Class BlazeAPI

#Region "API - Purchase-Orders"
    Partial Public Class APIPurchaseOrders

#Region "RESULT STRUCTURE: Poproductrequestresultlist"
        Public Class Poproductrequestresultlist
            Public Property id As String
            Public Property created As Long
            Public Property modified As Long
            Public Property deleted As Boolean
            Public Property updated As Boolean
            Public Property companyId As String
            Public Property shopId As String
            Public Property dirty As Boolean
            Public Property productId As String
            Public Property productName As String
            Public Property requestStatus As String
            ''' <summary>
            ''' Quantities and money values are nullable Singles, so a missing or null value stays
            ''' Nothing instead of zero; callers must check HasValue before doing arithmetic.
            ''' </summary>
            Public Property requestQuantity As Single?
            Public Property receivedQuantity As Single?
            ''' <summary>
            ''' Fields typed Object keep whatever shape the payload has, so readers must inspect or
            ''' cast them.
            ''' </summary>
            Public Property trackTraceSystem As Object
            Public Property trackingPackagesList As List(Of Object)
            Public Property notes As String
            Public Property unitPrice As Single?
            Public Property totalCost As Single?
            Public Property exciseTax As Single?
            Public Property totalExciseTax As Single?
            Public Property totalCultivationTax As Single?
            Public Property declineReason As Object
            ''' <summary>
            ''' The declared class has no members, so no keys inside this object are kept.
            ''' </summary>
            Public Property batchQuantityMap As Batchquantitymap
            Public Property receiveBatchStatus As String
            Public Property batchAddDetails As Object
            Public Property discount As Single?
            Public Property finalTotalCost As Single?
            Public Property txnLineID As Object
            Public Property txnLineIDMap As Txnlineidmap
            Public Property product As Product
            Public Property cannabis As Boolean
            Public Property bundleItems As Object
        End Class

        Public Class Batchquantitymap
        End Class

        ''' <summary>
        ''' Empty like Batchquantitymap, so the map's entries are not captured.
        ''' </summary>
        Public Class Txnlineidmap
        End Class
#End Region

    End Class
#End Region

End Class
