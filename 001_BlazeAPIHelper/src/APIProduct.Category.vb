' Nested data-only classes for product records: product settings, categories, photos, cannabinoid
' amounts and a producer address. None has methods, constructors or shared state, so they need no
' order of calls. A Product links to its producer address through producerAddress, and a Category
' links to its image record through photo. The nested types are reached by qualified names such as
' BlazeAPI.APIProduct.Category.
Partial Public Class BlazeAPI
    Partial Public Class APIProduct
        Partial Public Class Product
            ''' <summary>
            ''' Decimal keeps weights, levels and thresholds as exact base-10 values, so a value
            ''' such as 0.1 is stored without binary rounding error.
            ''' </summary>
            Public Property customWeight As Decimal
            Public Property automaticReOrder As Boolean
            Public Property reOrderLevel As Decimal
            Public Property customGramType As String
            Public Property pricingTemplateId As String
            Public Property productType As String
            ''' <summary>
            ''' A list property defaults to Nothing, not an empty list, so callers must check for
            ''' Nothing before iterating or adding.
            ''' </summary>
            Public Property bundleItems As List(Of Object)
            ''' <summary>
            ''' Properties typed as Object accept any value with no compile-time checking, so code
            ''' reading them must test the runtime type first.
            ''' </summary>
            Public Property externalId As Object
            Public Property complianceId As String
            Public Property toleranceId As Object
            Public Property producerMfg As Object
            Public Property producerLicense As Object
            ''' <summary>
            ''' Holds a reference to a Produceraddress record and is Nothing until one is assigned.
            ''' </summary>
            Public Property producerAddress As Produceraddress
            Public Property sellable As Boolean
            Public Property wmThreshold As Decimal
            Public Property salesPrice As Object
            ''' <summary>
            ''' Long sync times default to 0, so an unset time reads the same as a stored 0.
            ''' </summary>
            Public Property lastWMSyncTime As Long
            Public Property lastLeaflySyncTime As Long
            Public Property lastLeaflySyncStatus As Boolean
            Public Property overrideMetrcCategoryId As Object
            Public Property wmOnlineSellable As Boolean
            Public Property secondaryVendors As List(Of Object)
            Public Property potency As Boolean
            Public Property syncToThirdPartyMenus As Boolean
            Public Property companyLinkId As String
        End Class
        Public Class Category
            Public Property id As String
            Public Property created As Long
            Public Property modified As Long
            Public Property deleted As Boolean
            Public Property updated As Boolean
            Public Property companyId As String
            Public Property shopId As String
            Public Property dirty As Boolean
            Public Property name As String
            Public Property cannabis As Boolean
            ''' <summary>
            ''' Nothing until assigned, so code must check it before reading URLs.
            ''' </summary>
            Public Property photo As Photo
            Public Property unitType As String
            Public Property active As Boolean
            Public Property priority As Integer
            ''' <summary>
            ''' The only Nullable field, so an absent threshold (Nothing) differs from 0; reading
            ''' .Value while HasValue is False throws InvalidOperationException.
            ''' </summary>
            Public Property lowThreshold As Nullable(Of Decimal)
            Public Property cannabisType As String
            Public Property complianceId As String
            Public Property wmCategory As Object
            Public Property externalId As Object
        End Class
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
        ''' <summary>
        ''' Unset amounts read as 0D, so a missing value cannot be told apart from a real zero.
        ''' </summary>
        Public Class Potencyamount
            Public Property thc As Decimal
            Public Property cbd As Decimal
            Public Property cbn As Decimal
            Public Property thca As Decimal
            Public Property cbda As Decimal
        End Class
        Public Class Produceraddress
            Public Property id As String
            Public Property created As Long
            Public Property modified As Long
            Public Property deleted As Boolean
            Public Property updated As Boolean
            Public Property companyId As String
            Public Property address As String
            Public Property city As String
            Public Property state As String
            Public Property zipCode As String
            Public Property addressLine2 As String
            Public Property country As String
            ''' <summary>
            ''' Coordinates are Object, so a number, a string or Nothing may be stored and must be
            ''' converted before use.
            ''' </summary>
            Public Property latitude As Object
            Public Property longitude As Object
        End Class
    End Class
End Class
