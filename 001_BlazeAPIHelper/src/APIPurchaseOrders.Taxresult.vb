' Declares plain data classes, nested in BlazeAPI.APIPurchaseOrders, that mirror the JSON shape of
' purchase order data so a serializer such as Newtonsoft.Json can fill them by property name.
' Value is declared Partial, so these members merge with any other Partial Value declaration in
' the class. Taxresult holds one Cultivationtaxresult and one Taxmappinginfo, and Poqrcodeasset
' stands alone. None of the classes hold logic or shared state.
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Partial Public Class BlazeAPI
    Partial Class APIPurchaseOrders

        Partial Class Value
            ''' <summary>
            ''' Members typed as Object or List(Of Object) accept any JSON shape. With
            ''' Newtonsoft.Json such values arrive as JToken instances, so callers must cast or
            ''' inspect them before use.
            ''' </summary>
            Property adjustmentInfoList As List(Of Object)
            Property purchaseOrderPreviousStatus As Object
            Property assignedShipments As List(Of Object)
            Property inventoryId As Object
            Property vendor As Vendor
            Property approvedByMember As Object
            Property poProductRequestResultList As List(Of Poproductrequestresultlist)
            Property poActivityLog As List(Of Poactivitylog)
            Property companyLogo As String
        End Class

        Class Taxresult
            Property id As String
            Property created As Long
            Property modified As Long
            Property deleted As Boolean
            Property updated As Boolean
            ''' <summary>
            ''' Each total is Nullable(Of Single), so a missing or null JSON value stays Nothing
            ''' instead of becoming 0, and callers can tell absent from zero. Single keeps only
            ''' about seven significant digits.
            ''' </summary>
            Property totalPreCalcTax As Nullable(Of Single)
            Property totalPostCalcTax As Nullable(Of Single)
            Property totalCityTax As Nullable(Of Single)
            Property totalCountyTax As Nullable(Of Single)
            Property totalStateTax As Nullable(Of Single)
            Property totalFedTax As Nullable(Of Single)
            Property totalCityPreTax As Nullable(Of Single)
            Property totalCountyPreTax As Nullable(Of Single)
            Property totalStatePreTax As Nullable(Of Single)
            Property totalFedPreTax As Nullable(Of Single)
            Property totalExciseTax As Nullable(Of Single)
            Property totalNALPreExciseTax As Nullable(Of Single)
            Property totalALExciseTax As Nullable(Of Single)
            Property totalALPostExciseTax As Nullable(Of Single)
            Property cultivationTaxResult As Cultivationtaxresult
            Property taxMappingInfo As Taxmappinginfo
        End Class

        Class Cultivationtaxresult
            ''' <summary>
            ''' Uses the same nullable pattern as Taxresult, so each cultivation figure can be
            ''' Nothing independently of the others.
            ''' </summary>
            Property totalFlowerTax As Nullable(Of Single)
            Property totalLeafTax As Nullable(Of Single)
            Property totalFlowerOz As Nullable(Of Single)
            Property totalLeafOz As Nullable(Of Single)
            Property totalCultivationTax As Nullable(Of Single)
            Property leafTaxOz As Nullable(Of Single)
            Property flowerTaxOz As Nullable(Of Single)
            Property totalPlantTax As Nullable(Of Single)
            Property plantTaxOz As Nullable(Of Single)
            Property totalPlantOz As Nullable(Of Single)
        End Class

        ''' <summary>
        ''' With no properties, any fields under taxMappingInfo are dropped on mapping, and only
        ''' whether the object was present is kept.
        ''' </summary>
        Class Taxmappinginfo
        End Class

        Class Poqrcodeasset
            Property id As String
            Property created As Long
            Property modified As Long
            Property deleted As Boolean
            Property updated As Boolean
            Property companyId As String
            Property name As String
            Property key As String
            Property type As String
            Property publicURL As String
            Property active As Boolean
            Property priority As Integer
            Property secured As Boolean
            ''' <summary>
            ''' Unlike publicURL, these size variants are typed as Object, so a null or non-string
            ''' value maps without error.
            ''' </summary>
            Property thumbURL As Object
            Property mediumURL As Object
            Property largeURL As Object
            Property largeX2URL As Object
            Property origURL As Object
            Property assetType As String
        End Class

    End Class
End Class
