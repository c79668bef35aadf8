' Holds one product record nested in purchase-order data as a plain property bag with no logic of
' its own; a JSON serializer such as Newtonsoft.Json fills it by matching each key to the property
' of the same name.
Imports Newtonsoft.Json
Imports System
Imports System.Collections.Generic

Partial Public Class BlazeAPI

    Partial Public Class APIPurchaseOrders


        Partial Public Class Product
            ''' <summary>
            ''' The property names keep the lower-camel spelling of the JSON keys, so renaming one
            ''' changes which key it binds to.
            ''' </summary>
            Public Property id As String
            Public Property created As Long
            Public Property modified As Long
            ''' <summary>
            ''' Non-nullable Boolean flags default to False when their key is absent, but
            ''' Newtonsoft.Json raises an error if the key is present with a null value.
            ''' </summary>
            Public Property deleted As Boolean
            Public Property updated As Boolean
            Public Property companyId As String
            Public Property shopId As String
            Public Property dirty As Boolean
            ''' <summary>
            ''' Properties typed Object take any JSON shape, and Newtonsoft.Json stores such values
            ''' as JToken objects (JObject, JArray or JValue), or Nothing for null.
            ''' </summary>
            Public Property importId As Object
            Public Property importSrc As Object
            Public Property categoryId As String
            Public Property sku As String
            Public Property vendorId As String
            Public Property productSaleType As String
            Public Property name As String
            Public Property description As String
            Public Property flowerType As String
            ''' <summary>
            ''' Nullable Single values stay Nothing when the key is missing or null, so callers must
            ''' check HasValue before arithmetic.
            ''' </summary>
            Public Property unitPrice As Single?
            Public Property weightPerUnit As String
            Public Property unitValue As Single?
            Public Property cbn As Single?
            Public Property cbd As Single?
            Public Property cbda As Single?
            Public Property thca As Single?
            Public Property active As Boolean
            Public Property genetics As Object
            ''' <summary>
            ''' Lists stay Nothing rather than empty when their key is absent, so code that iterates
            ''' them needs a null check first.
            ''' </summary>
            Public Property medicalConditions As List(Of Object)
            Public Property priceRanges As List(Of Object)
            Public Property priceBreaks As List(Of Pricebreak)
            Public Property assets As List(Of Asset)
            Public Property quantities As List(Of Quantity)
            Public Property instock As Boolean
            Public Property brandId As String
            Public Property category As Category
            Public Property notes As List(Of Object)
            Public Property enableMixMatch As Boolean
            Public Property enableWeedmap As Boolean
            Public Property showInWidget As Boolean
            Public Property taxType As String
            Public Property taxOrder As String
            Public Property customTaxInfo As Object
            Public Property discountable As Boolean
            Public Property discountEnabled As Boolean
            Public Property vendor As Object
            Public Property brand As Object
            Public Property lowThreshold As Single?
            Public Property lowInventoryNotification As Boolean
            Public Property medicinal As Boolean
            Public Property byGram As Boolean
            Public Property byPrepackage As Boolean
            Public Property enableExciseTax As Boolean
            Public Property priceIncludesExcise As Boolean
            Public Property priceIncludesALExcise As Boolean
            Public Property cannabisType As String
            Public Property potencyAmount As Potencyamount
            Public Property taxTables As List(Of Taxtable)
            Public Property tags As List(Of String)
            Public Property qbItemRef As Object
        End Class

    End Class
End Class
