' Models a shop's tax-rate table as plain property classes shaped for Json.NET (Newtonsoft.Json),
' nested inside BlazeAPI.APITransactions. Taxtable1 holds the table's own flags and one child
' object for each of four levels: city, county, state and federal. The city, county and state
' classes carry identical properties, while the federal class stops after territory. There are no
' methods or shared state, only data holders.
Imports Newtonsoft.Json

Partial Public Class BlazeAPI
    Partial Public Class APITransactions

#Region "Shop Tax Rates:"
        ''' <summary>
        ''' No JsonProperty attributes are used, so Json.NET binds each property to the JSON key
        ''' spelled the same way; renaming a property would leave it at its default without any
        ''' error.
        ''' </summary>
        Public Class Taxtable1
            Public Property id As String
            ''' <summary>
            ''' Declared as Long rather than Integer, so numbers beyond the Integer range
            ''' deserialize without overflow.
            ''' </summary>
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
            ''' <summary>
            ''' Held as text rather than a number, so the value is kept exactly as received.
            ''' </summary>
            Public Property taxOrder As String
            Public Property consumerType As String
            ''' <summary>
            ''' Each level is a separate object reference that stays Nothing when its key is missing
            ''' or null, so callers must check it before reading a rate.
            ''' </summary>
            Public Property cityTax As Citytax2
            Public Property countyTax As Countytax2
            Public Property stateTax As Statetax2
            Public Property federalTax As Federaltax2
        End Class
        Public Class Citytax2
            Public Property id As String
            Public Property created As Long
            Public Property modified As Long
            Public Property deleted As Boolean
            Public Property updated As Boolean
            Public Property companyId As String
            Public Property shopId As String
            Public Property dirty As Boolean
            ''' <summary>
            ''' Nullable so that a missing or null rate stays Nothing instead of becoming 0, which
            ''' could be mistaken for a real zero rate.
            ''' </summary>
            Public Property taxRate As Single?
            Public Property compound As Boolean
            Public Property active As Boolean
            Public Property territory As String
            Public Property activeExciseTax As Boolean
            Public Property taxOrder As String
            Public Property displayName As String
        End Class
        Public Class Countytax2
            Public Property id As String
            Public Property created As Long
            Public Property modified As Long
            Public Property deleted As Boolean
            Public Property updated As Boolean
            Public Property companyId As String
            Public Property shopId As String
            Public Property dirty As Boolean
            Public Property taxRate As Single?
            Public Property compound As Boolean
            Public Property active As Boolean
            Public Property territory As String
            Public Property activeExciseTax As Boolean
            Public Property taxOrder As String
            Public Property displayName As String
        End Class
        Public Class Statetax2
            Public Property id As String
            Public Property created As Long
            Public Property modified As Long
            Public Property deleted As Boolean
            Public Property updated As Boolean
            Public Property companyId As String
            Public Property shopId As String
            Public Property dirty As Boolean
            Public Property taxRate As Single?
            Public Property compound As Boolean
            Public Property active As Boolean
            Public Property territory As String
            Public Property activeExciseTax As Boolean
            Public Property taxOrder As String
            Public Property displayName As String
        End Class
        Partial Public Class Federaltax2
            ''' <summary>
            ''' Unlike the other three levels, this class has no activeExciseTax, taxOrder or
            ''' displayName, so Json.NET's default handling ignores those keys for the federal
            ''' level.
            ''' </summary>
            Public Property id As String
            Public Property created As Long
            Public Property modified As Long
            Public Property deleted As Boolean
            Public Property updated As Boolean
            Public Property companyId As String
            Public Property shopId As String
            Public Property dirty As Boolean
            Public Property taxRate As Single?
            Public Property compound As Boolean
            Public Property active As Boolean
            Public Property territory As String
        End Class


#End Region


    End Class
End Class
