' Plain data shapes nested under BlazeAPI.APIPurchaseOrders: extra product fields, plus category,
' photo, potency amount and producer address records. They hold no logic, only auto-implemented
' properties. Some link to each other: Product holds a Produceraddress and Category holds a Photo.
' Filling one object therefore also means creating and assigning those nested instances, which
' otherwise stay Nothing.
Partial Public Class BlazeAPI
    Partial Class APIPurchaseOrders

        Partial Class Product
            ''' <summary>
            ''' Nullable Single lets Nothing mean "no value", kept apart from a real 0. reOrderLevel
            ''' and wmThreshold below work the same way.
            ''' </summary>
            Public Property customWeight As System.Nullable(Of Single)
            Public Property automaticReOrder As Boolean
            Public Property reOrderLevel As System.Nullable(Of Single)
            Public Property customGramType As String
            Public Property pricingTemplateId As String
            Public Property productType As String
            ''' <summary>
            ''' The list starts as Nothing until assigned, and its elements are untyped Object.
            ''' Reading an item needs a type check or cast first.
            ''' </summary>
            Public Property bundleItems As System.Collections.Generic.List(Of Object)
            ''' <summary>
            ''' Object-typed members such as this one, toleranceId, producerMfg, producerLicense and
            ''' salesPrice accept any value shape or Nothing. Callers must test the runtime type
            ''' before using them.
            ''' </summary>
            Public Property externalId As Object
            Public Property complianceId As String
            Public Property toleranceId As Object
            Public Property producerMfg As Object
            Public Property producerLicense As Object
            ''' <summary>
            ''' Defaults to Nothing, so code reading address fields through a Product must check
            ''' this reference first.
            ''' </summary>
            Public Property producerAddress As Produceraddress
            Public Property sellable As Boolean
            Public Property wmThreshold As System.Nullable(Of Single)
            Public Property salesPrice As Object
            ''' <summary>
            ''' Long values default to 0 when never set. Zero is therefore indistinguishable from
            ''' "never synced" unless the sender fills it.
            ''' </summary>
            Public Property lastWMSyncTime As Long
            Public Property lastLeaflySyncTime As Long
            Public Property lastLeaflySyncStatus As Boolean
            Public Property overrideMetrcCategoryId As String
            Public Property wmOnlineSellable As Boolean
            Public Property secondaryVendors As System.Collections.Generic.List(Of Object)
            Public Property potency As Boolean
            Public Property syncToThirdPartyMenus As Boolean
            Public Property companyLinkId As String

        End Class

        ''' <summary>
        ''' Category's photo links it to the Photo class below.
        ''' </summary>
        Class Category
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
            ''' Nothing unless a Photo instance is assigned, so check it before reading its URL
            ''' properties.
            ''' </summary>
            Public Property photo As Photo
            Public Property unitType As String
            Public Property active As Boolean
            Public Property priority As Integer
            ''' <summary>
            ''' Nullable, so an absent threshold stays Nothing rather than becoming 0.
            ''' </summary>
            Public Property lowThreshold As System.Nullable(Of Single)
            Public Property cannabisType As String
            Public Property complianceId As String
            Public Property wmCategory As String
            Public Property externalId As Object
        End Class

        Class Photo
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
        ''' Each potency figure is an independent nullable Single. Any subset may be Nothing.
        ''' </summary>
        Class Potencyamount
            Public Property thc As System.Nullable(Of Single)
            Public Property cbd As System.Nullable(Of Single)
            Public Property cbn As System.Nullable(Of Single)
            Public Property thca As System.Nullable(Of Single)
            Public Property cbda As System.Nullable(Of Single)
        End Class

        Class Produceraddress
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
            ''' Coordinates are typed Object, so they may hold a number, a string or Nothing.
            ''' Convert them explicitly before doing arithmetic.
            ''' </summary>
            Public Property latitude As Object
            Public Property longitude As Object
        End Class

    End Class
End Class
