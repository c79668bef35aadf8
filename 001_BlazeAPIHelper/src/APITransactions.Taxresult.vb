' These classes hold the tax figures for a transaction inside BlazeAPI.APITransactions: totals for
' each tax level, a cultivation tax breakdown, a map of tax levels to names, payment add-ons, and
' a non-cannabis tax table with a tax entry for each level. They have no methods and only carry
' state. Taxresult holds a Cultivationtaxresult and a Taxmappinginfo, and Noncannabistaxtable
' points to one tax object for each level. Federaltax and Citytax1 are declared Partial, so other
' declarations of the same class can add members.
Imports System
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports System.Security.Cryptography
Imports Newtonsoft.Json
Imports System.Web.HttpUtility

Partial Public Class BlazeAPI

    Partial Public Class APITransactions

        Partial Public Class Federaltax
            'Transactions API Variables
            Public Property taxOrder As String
            Public Property displayName As String
        End Class

        ''' <summary>
        ''' All tax amounts are Single, so they are stored in single precision and can pick up small
        ''' rounding error when summed.
        ''' </summary>
        Public Class Taxresult
            Public Property id As String
            Public Property created As Long
            Public Property modified As Long
            Public Property deleted As Boolean
            Public Property updated As Boolean
            Public Property totalPreCalcTax As Single
            Public Property totalPostCalcTax As Single
            Public Property totalCityTax As Single
            Public Property totalCountyTax As Single
            Public Property totalStateTax As Single
            Public Property totalFedTax As Single
            Public Property totalCityPreTax As Single
            Public Property totalCountyPreTax As Single
            ''' <summary>
            ''' This is the only Nullable total in the class, so it stays Nothing when no value is
            ''' assigned, while the other totals default to 0. Check HasValue before reading Value.
            ''' </summary>
            Public Property totalStatePreTax As Nullable(Of Single)
            Public Property totalFedPreTax As Single
            Public Property totalExciseTax As Single
            Public Property totalNALPreExciseTax As Single
            Public Property totalALExciseTax As Single
            Public Property totalALPostExciseTax As Single
            ''' <summary>
            ''' Both nested objects are Nothing until they are assigned, so callers must check for
            ''' Nothing before reading their members.
            ''' </summary>
            Public Property cultivationTaxResult As Cultivationtaxresult
            Public Property taxMappingInfo As Taxmappinginfo
        End Class

        ''' <summary>
        ''' Every member is Nullable, so a figure that was never set stays Nothing instead of
        ''' reading as 0.
        ''' </summary>
        Public Class Cultivationtaxresult
            Public Property totalFlowerTax As Nullable(Of Single)
            Public Property totalLeafTax As Nullable(Of Single)
            Public Property totalFlowerOz As Nullable(Of Single)
            Public Property totalLeafOz As Nullable(Of Single)
            Public Property totalCultivationTax As Nullable(Of Single)
            Public Property leafTaxOz As Nullable(Of Single)
            Public Property flowerTaxOz As Nullable(Of Single)
            Public Property totalPlantTax As Nullable(Of Single)
            Public Property plantTaxOz As Nullable(Of Single)
            Public Property totalPlantOz As Nullable(Of Single)
        End Class

        ''' <summary>
        ''' Has one string for each level, matching the city, county, state and federal totals in
        ''' Taxresult.
        ''' </summary>
        Public Class Taxmappinginfo
            Public Property City As String
            Public Property County As String
            Public Property State As String
            Public Property Federal As String
        End Class

        ''' <summary>
        ''' All four amounts are Nullable, so an amount that was not supplied can be told apart from
        ''' an amount of 0.
        ''' </summary>
        Public Class Blazepayrequest
            Public Property tip As Nullable(Of Single)
            Public Property fee As Nullable(Of Single)
            Public Property cashBack As Nullable(Of Single)
            Public Property totalCharged As Nullable(Of Single)
        End Class

        Public Class Noncannabistaxtable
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
            ''' <summary>
            ''' taxType, taxOrder and consumerType are plain strings, and nothing here limits them
            ''' to a fixed set of values.
            ''' </summary>
            Public Property taxType As String
            Public Property taxOrder As String
            Public Property consumerType As String
            Public Property cityTax As Citytax1
            Public Property countyTax As Countytax1
            Public Property stateTax As Statetax1
            Public Property federalTax As Federaltax1
        End Class

        Partial Public Class Citytax1
            Public Property id As String
            Public Property created As Long
            Public Property modified As Long
            Public Property deleted As Boolean
            Public Property updated As Boolean
            Public Property companyId As String
            Public Property shopId As String
            Public Property dirty As Boolean
            ''' <summary>
            ''' taxRate may be Nothing. The Boolean flags compound, active and activeExciseTax
            ''' default to False when unset.
            ''' </summary>
            Public Property taxRate As Nullable(Of Single)
            Public Property compound As Boolean
            Public Property active As Boolean
            Public Property territory As String
            Public Property activeExciseTax As Boolean
        End Class
    End Class

End Class
