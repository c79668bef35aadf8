' Declares plain property classes nested in BlazeAPI.APITransactions that hold tax results,
' cultivation tax totals, quantity logs and promotion requests. They carry no logic. Taxresult1
' holds a Cultivationtaxresult1 and a Taxmappinginfo1 by reference, so a caller fills or reads
' those nested values through the parent. When deserializing, the imported Newtonsoft.Json matches
' these property names to JSON keys case-insensitively by default.
Imports BlazeAPIHelper.BlazeAPI.Enums
Imports BlazeAPIHelper.BlazeAPI.Errors
Imports BlazeAPIHelper.BlazeAPI.Primitive
Imports Newtonsoft.Json

Partial Public Class BlazeAPI
    Partial Class APITransactions

        Partial Class Federaltax2
            Public Property activeExciseTax As Boolean
            Public Property taxOrder As String
            Public Property displayName As String
        End Class

        Class Taxresult1
            Public Property id As String
            Public Property created As Long
            Public Property modified As Long
            Public Property deleted As Boolean
            Public Property updated As Boolean
            ''' <summary>
            ''' Most totals are Single? so an absent or null value stays Nothing rather than zero.
            ''' Under Json.NET, a JSON null aimed at the plain Single totals below fails instead.
            ''' </summary>
            Public Property totalPreCalcTax As Single?
            Public Property totalPostCalcTax As Single?
            Public Property totalCityTax As Single?
            Public Property totalCountyTax As Single?
            Public Property totalStateTax As Single?
            Public Property totalFedTax As Single?
            Public Property totalCityPreTax As Single?
            Public Property totalCountyPreTax As Single?
            Public Property totalStatePreTax As Single?
            Public Property totalFedPreTax As Single?
            Public Property totalExciseTax As Single
            Public Property totalNALPreExciseTax As Single
            Public Property totalALExciseTax As Single?
            Public Property totalALPostExciseTax As Single
            Public Property cultivationTaxResult As Cultivationtaxresult1
            Public Property taxMappingInfo As Taxmappinginfo1
        End Class
        Class Cultivationtaxresult1
            Public Property totalFlowerTax As Single?
            Public Property totalLeafTax As Single?
            Public Property totalFlowerOz As Single?
            Public Property totalLeafOz As Single?
            Public Property totalCultivationTax As Single?
            Public Property leafTaxOz As Single?
            Public Property flowerTaxOz As Single?
            Public Property totalPlantTax As Single?
            Public Property plantTaxOz As Single?
            Public Property totalPlantOz As Single?
        End Class

        ''' <summary>
        ''' Has no properties, so Json.NET by default ignores every field of the JSON object mapped
        ''' to it. The parent only learns whether the value was present or null.
        ''' </summary>
        Class Taxmappinginfo1

        End Class

        ''' <summary>
        ''' Also empty, so any object deserialized into it keeps none of its contents.
        ''' </summary>
        Class Txnlineidmap

        End Class

        Class Quantitylog
            Public Property id As String
            Public Property inventoryId As String
            Public Property quantity As Single?
            ''' <summary>
            ''' Typed Object, so Json.NET stores whatever arrives: a primitive, a JToken or Nothing.
            ''' Readers must check the runtime type before using it.
            ''' </summary>
            Public Property prepackageItemId As Object
            Public Property batchId As String
            Public Property packageLabel As Object
        End Class

        ''' <summary>
        ''' Same fields as Promotionreq1 except that id and companyId are Object here, so they
        ''' accept any JSON value rather than only strings.
        ''' </summary>
        Class Promotionreq
            ''' <summary>
            ''' Properties without an access modifier are Public by default in Visual Basic, so
            ''' these are as visible as those in Promotionreq1.
            ''' </summary>
            Property id As Object
            Property created As Long
            Property modified As Long
            Property deleted As Boolean
            Property updated As Boolean
            Property companyId As Object
            Property promotionId As String
            Property rewardId As Object
            Property finalizedDiscountId As Object
            Property assigned As Boolean
        End Class

        Class Promotionreq1
            Public Property id As String
            Public Property created As Long
            Public Property modified As Long
            Public Property deleted As Boolean
            Public Property updated As Boolean
            Public Property companyId As String
            Public Property promotionId As String
            Public Property rewardId As Object
            Public Property finalizedDiscountId As Object
            Public Property assigned As Boolean
        End Class
        Partial Class Promotionreqlog
            Public Property id As String
            Public Property created As Long
            Public Property modified As Long
            Public Property deleted As Boolean
            Public Property updated As Boolean
            Public Property companyId As String
            Public Property promotionId As String
        End Class
    End Class

End Class
