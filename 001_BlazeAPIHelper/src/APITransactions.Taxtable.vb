' Plain data classes describe a tax table and its four jurisdiction levels, with no logic of their
' own. Taxtable carries identity, owner and status fields and holds one object each for city,
' county, state and federal tax. Each of those objects carries a rate plus compounding and
' activity flags. Nothing here fills or validates the values, so callers set and read the public
' auto-properties directly.
Imports System.Security.Cryptography
Imports System.Security.Cryptography.X509Certificates
Imports System.Web
Imports BlazeAPIHelper.BlazeAPI.APITransactions
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Web.Script.Serialization
Partial Public Class BlazeAPI
    Partial Public Class APITransactions
        Public Class Taxtable
            Property id As String
            Property created As Long
            Property modified As Long
            Property deleted As Boolean
            Property updated As Boolean
            Property companyId As String
            Property shopId As String
            Property dirty As Boolean
            Property name As String
            Property active As Boolean
            Property taxType As String
            Property taxOrder As String
            Property consumerType As String
            ''' <summary>
            ''' Each level property can be Nothing, so callers must check it before reading its
            ''' rate. The four levels use distinct types with no shared base or interface, so code
            ''' that walks them has to handle each type separately.
            ''' </summary>
            Property cityTax As Citytax
            Property countyTax As Countytax
            Property stateTax As Statetax
            Property federalTax As Federaltax
        End Class

        ''' <summary>
        ''' Citytax, Countytax and Statetax have identical members but are unrelated types, so an
        ''' instance of one cannot be assigned to a property typed as another.
        ''' </summary>
        Public Class Citytax
            Property id As String
            Property created As Long
            Property modified As Long
            Property deleted As Boolean
            Property updated As Boolean
            Property companyId As String
            Property shopId As String
            Property dirty As Boolean
            ''' <summary>
            ''' The rate is nullable, so a missing rate stays Nothing instead of becoming 0. That
            ''' keeps a rate of zero distinguishable from no rate at all.
            ''' </summary>
            Property taxRate As Single?
            ''' <summary>
            ''' The compound flag is only stored here; nothing in these classes uses it in any
            ''' calculation.
            ''' </summary>
            Property compound As Boolean
            Property active As Boolean
            Property territory As String
            Property activeExciseTax As Boolean
            Property taxOrder As String
            Property displayName As String
        End Class
        Public Class Countytax
            Property id As String
            Property created As Long
            Property modified As Long
            Property deleted As Boolean
            Property updated As Boolean
            Property companyId As String
            Property shopId As String
            Property dirty As Boolean
            Property taxRate As Single?
            Property compound As Boolean
            Property active As Boolean
            Property territory As String
            Property activeExciseTax As Boolean
            Property taxOrder As String
            Property displayName As String
        End Class
        Public Class Statetax
            Property id As String
            Property created As Long
            Property modified As Long
            Property deleted As Boolean
            Property updated As Boolean

            Property companyId As String
            Property shopId As String
            Property dirty As Boolean
            Property taxRate As Single?
            Property compound As Boolean
            Property active As Boolean
            Property territory As String
            Property activeExciseTax As Boolean
            Property taxOrder As String
            Property displayName As String
        End Class
        Partial Public Class Federaltax
            Property id As String
            Property created As Long
            Property modified As Long
            Property deleted As Boolean
            Property updated As Boolean

            Property companyId As String
            Property shopId As String
            Property dirty As Boolean
            Property taxRate As Single?
            Property compound As Boolean
            Property active As Boolean
            Property territory As String
            Property activeExciseTax As Boolean
        End Class


    End Class
End Class
