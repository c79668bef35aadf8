' Holds plain classes, nested under APIPurchaseOrders, that describe price breaks, media assets,
' inventory quantities and tax tables. They have no methods or validation: every member is an
' auto-implemented public property, so callers read and assign values directly. Each of the five
' classes carries the same bookkeeping fields: id, created, modified, deleted, updated and
' companyId. Taxtable ties the tax classes together by holding one object for each of the city,
' county, state and federal levels.
Imports System.Net.Http
Imports BlazeAPIHelper.BlazeAPI.APIPurchaseOrders
Imports Newtonsoft.Json
Imports System.Web

Partial Public Class BlazeAPI

    Partial Public Class APIPurchaseOrders
        ''' <summary>
        ''' price and assignedPrice can hold Nothing, so a missing price stays distinct from 0.
        ''' displayName and salePrice are Object and accept any value, so callers must check the
        ''' runtime type before using them.
        ''' </summary>
        Public Class Pricebreak
            'Price_Breaks

            Public Property id As String
            Public Property created As Long
            Public Property modified As Long
            Public Property deleted As Boolean
            Public Property updated As Boolean
            Public Property companyId As String
            Public Property priceBreakType As String
            Public Property name As String
            Public Property displayName As Object
            Public Property price As Nullable(Of Single)
            ''' <summary>
            ''' quantity and priority are plain Integer, so a new instance holds 0 until they are
            ''' set.
            ''' </summary>
            Public Property quantity As Integer
            Public Property active As Boolean
            Public Property priority As Integer
            Public Property salePrice As Object
            Public Property assignedPrice As Nullable(Of Single)

        End Class

        ''' <summary>
        ''' All URL properties are plain strings with no format check, and any of them may be
        ''' Nothing.
        ''' </summary>
        Public Class Asset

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
        ''' Unlike Pricebreak.quantity, this quantity is Nullable(Of Single), so it can hold
        ''' fractional amounts such as 2.5 or be Nothing.
        ''' </summary>
        Public Class Quantity

            Public Property id As String
            Public Property created As Long
            Public Property modified As Long
            Public Property deleted As Boolean
            Public Property updated As Boolean
            Public Property companyId As String
            Public Property shopId As String
            Public Property dirty As Boolean
            Public Property inventoryId As String
            Public Property quantity As Nullable(Of Single)


        End Class

        ''' <summary>
        ''' A new Taxtable leaves cityTax through federalTax as Nothing, so code walking the levels
        ''' must check each one before reading its rate.
        ''' </summary>
        Public Class Taxtable

            Public Property id As String
            Public Property created As Long
            Public Property modified As Long
            Public Property deleted As Boolean
            Public Property updated As Boolean
            Public Property companyId As String
            Public Property shopId As String
            Public Property dirty As Boolean
            Public Property name As String
            Public Property active As Boolean
            Public Property taxType As String
            Public Property taxOrder As String
            Public Property consumerType As String
            Public Property cityTax As Citytax
            Public Property countyTax As Countytax
            Public Property stateTax As Statetax
            Public Property federalTax As Federaltax


        End Class

        Partial Public Class Citytax

            Public Property id As String
            Public Property created As Long
            Public Property modified As Long
            Public Property deleted As Boolean
            Public Property updated As Boolean
            Public Property companyId As String
            Public Property shopId As String
            Public Property dirty As Boolean
            ''' <summary>
            ''' Single keeps about seven significant digits, so a rate such as 0.0725 is stored as
            ''' the nearest binary value, not exactly. Nothing marks a missing rate rather than
            ''' zero.
            ''' </summary>
            Public Property taxRate As Nullable(Of Single)
            Public Property compound As Boolean
            Public Property active As Boolean
            Public Property territory As String
            Public Property activeExciseTax As Boolean
            Public Property taxOrder As String
        End Class


    End Class


End Class
