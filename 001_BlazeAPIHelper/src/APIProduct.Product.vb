' Holds one product record as public auto-properties with no logic of its own, so every value is
' whatever the code that fills the object assigned.
Imports Newtonsoft.Json
Imports System.Security.Cryptography

Partial Public Class BlazeAPI
    Partial Class APIProduct
        Partial Public Class Product
            ''' <summary>
            ''' The id and the foreign keys below are plain Strings, and nothing here checks them
            ''' for format or presence; an unset one is Nothing.
            ''' </summary>
            Public Property id As String
            Public Property created As Long
            Public Property modified As Long
            Public Property deleted As Boolean
            Public Property updated As Boolean
            Public Property companyId As String
            Public Property shopId As String
            Public Property dirty As Boolean
            ''' <summary>
            ''' These members and the others typed Object accept any value, so readers must test the
            ''' runtime type before casting.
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
            ''' unitPrice is a Single, which is binary floating point, while unitValue and the
            ''' potency figures are Decimal. For example, 0.1 is not held exactly as a Single.
            ''' </summary>
            Public Property unitPrice As Single
            ''' <summary>
            ''' The weight is a String, not a number, so it must be parsed before any arithmetic.
            ''' </summary>
            Public Property weightPerUnit As String
            Public Property unitValue As Decimal
            Public Property thc As Decimal
            Public Property cbn As Decimal
            Public Property cbd As Decimal
            Public Property cbda As Decimal
            Public Property thca As Decimal

            Public Property active As Boolean
            Public Property genetics As Object
            ''' <summary>
            ''' Each List property stays Nothing until it is assigned, so check it before iterating.
            ''' </summary>
            Public Property medicalConditions As List(Of Object)
            Public Property priceRanges As List(Of Object)
            Public Property priceBreaks As List(Of Pricebreak)
            Public Property assets As List(Of Asset)
            Public Property quantities As List(Of Object)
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
            ''' <summary>
            ''' This is the only nullable Decimal, so an unset threshold stays Nothing. The other
            ''' Decimal properties default to 0 and cannot show that no value was given.
            ''' </summary>
            Public Property lowThreshold As Decimal?
            Public Property lowInventoryNotification As Boolean
            Public Property medicinal As Boolean

            Public Property byGram As Boolean
            Public Property byPrepackage As Boolean
            Public Property enableExciseTax As Boolean
            Public Property priceIncludesExcise As Boolean
            Public Property priceIncludesALExcise As Boolean
            Public Property cannabisType As String
            Public Property potencyAmount As Potencyamount
            Public Property taxTables As List(Of Product_Taxtable)
            Public Property tags As List(Of Object)
            Public Property qbItemRef As Object


        End Class

    End Class

End Class
