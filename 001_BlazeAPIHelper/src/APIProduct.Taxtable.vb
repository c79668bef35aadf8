' Plain data classes nested in BlazeAPI.APIProduct describe a product's price breaks, media assets
' and tax table. They hold only auto-properties, with no logic or attributes, so any serializer
' that fills them matches fields by the property names exactly as spelled here. Product_Taxtable
' ties the tax classes together by holding one object per tax level. Product_Citytax and
' Product_Countytax repeat the same id, created, modified and flag fields.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Xml.Serialization
Imports Newtonsoft
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Partial Public Class BlazeAPI
    Partial Public Class APIProduct

        ''' <summary>
        ''' price is a nullable Single, so it can be Nothing when unset, while assignedPrice is a
        ''' plain Single that reads as 0 until assigned. quantity is Decimal, so comparisons against
        ''' it keep exact decimal values.
        ''' </summary>
        Public Class Pricebreak
            Public Property id As String
            Public Property created As Long
            Public Property modified As Long
            Public Property deleted As Boolean
            Public Property updated As Boolean
            Public Property companyId As String
            Public Property priceBreakType As String
            Public Property name As String
            ''' <summary>
            ''' displayName here and salePrice below are typed Object, so they accept any value, and
            ''' callers must check the runtime type before using them.
            ''' </summary>
            Public Property displayName As Object
            Public Property price As Single?
            Public Property quantity As Decimal
            Public Property active As Boolean
            Public Property priority As Integer
            Public Property salePrice As Object
            Public Property assignedPrice As Single
        End Class


        ''' <summary>
        ''' Each URL property is an independent string with no fallback logic, so a missing size
        ''' variant stays Nothing rather than defaulting to origURL.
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
        ''' The four tax-level properties are object references that stay Nothing until set, so code
        ''' reading a rate must check each level first.
        ''' </summary>
        Public Class Product_Taxtable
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
            ''' <summary>
            ''' taxOrder is a String here and in Product_Citytax, so ordering by it compares text;
            ''' for example, "10" sorts before "9".
            ''' </summary>
            Public Property taxOrder As String
            Public Property consumerType As String
            Public Property cityTax As Product_Citytax
            Public Property countyTax As Product_Countytax
            Public Property stateTax As Product_Statetax
            Public Property federalTax As Product_Federaltax
        End Class

        Public Class Product_Citytax
            Public Property id As String
            Public Property created As Long
            Public Property modified As Long
            Public Property deleted As Boolean
            Public Property updated As Boolean
            Public Property companyId As String
            Public Property shopId As String
            Public Property dirty As Boolean
            ''' <summary>
            ''' Decimal holds a rate such as 0.1 exactly, avoiding binary floating-point rounding in
            ''' tax arithmetic.
            ''' </summary>
            Public Property taxRate As Decimal
            Public Property compound As Boolean
            Public Property active As Boolean
            Public Property territory As String
            Public Property activeExciseTax As Boolean
            Public Property taxOrder As String
            Public Property displayName As String
        End Class

        Partial Public Class Product_Countytax
            ''' <summary>
            ''' Product_Countytax is declared Partial, so these members combine with any other
            ''' declaration of the same class in the assembly.
            ''' </summary>
            Public Property id As String
            Public Property created As Long
            Public Property modified As Long
            Public Property deleted As Boolean
            Public Property updated As Boolean
        End Class
    End Class
End Class
