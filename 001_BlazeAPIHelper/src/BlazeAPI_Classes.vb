' Defines JSON-shaped data classes nested in BlazeAPI for purchase order tax records and activity
' log entries, and retrieves the shop's product categories. GetProductCategories builds a query
' string and passes it with the endpoint to BlazeAPI.GetWebResponse. It reads the body through
' GetResponseString and deserializes it with Newtonsoft into a ProductCategory page. That page
' holds a list of Value items plus the skip, limit and total paging numbers. The tax and activity
' log classes carry no logic and serve only as targets or sources for JSON conversion.
Imports System.Web
Imports System.Drawing
Imports System.ComponentModel
Imports System.Net
Imports Newtonsoft

Partial Public Class BlazeAPI

    '	Purchase Orders - taxes and activity log

    Partial Public Class APIPurchaseOrders

#Region "Tax Info"

        Partial Public Class Citytax
            ''' <summary>
            ''' Citytax is declared Partial, so further members can come from other partial
            ''' declarations of the same class; the members declared here are only displayName.
            ''' </summary>
            Public Property displayName() As String
        End Class

        Public Class Countytax
            Public Property id() As String
            ''' <summary>
            ''' created and modified are Long because the sample timestamps, such as 1470794962695,
            ''' are 13-digit values far beyond the Integer range of about 2.1 billion.
            ''' </summary>
            Public Property created() As Long
            Public Property modified() As Long
            Public Property deleted() As Boolean
            Public Property updated() As Boolean
            Public Property companyId() As String
            Public Property shopId() As String
            Public Property dirty() As Boolean
            ''' <summary>
            ''' taxRate is a nullable Single, so a JSON null maps to Nothing instead of failing
            ''' deserialization, and callers must handle a missing rate.
            ''' </summary>
            Public Property taxRate() As System.Nullable(Of Single)
            Public Property compound() As Boolean
            Public Property active() As Boolean
            Public Property territory() As String
            Public Property activeExciseTax() As Boolean
            ''' <summary>
            ''' taxOrder is kept as a String, so whatever text the server sends is stored without
            ''' being converted or checked.
            ''' </summary>
            Public Property taxOrder() As String
            Public Property displayName() As String
        End Class

        Public Class Statetax
            Public Property id() As String
            Public Property created() As Long
            Public Property modified() As Long
            Public Property deleted() As Boolean
            Public Property updated() As Boolean
            Public Property companyId() As String
            Public Property shopId() As String
            Public Property dirty() As Boolean
            Public Property taxRate() As System.Nullable(Of Single)
            Public Property compound() As Boolean
            Public Property active() As Boolean
            Public Property territory() As String
            Public Property activeExciseTax() As Boolean
            Public Property taxOrder() As String
            Public Property displayName() As String
        End Class

        Public Class Federaltax
            Public Property id() As String
            Public Property created() As Long
            Public Property modified() As Long
            Public Property deleted() As Boolean
            Public Property updated() As Boolean
            Public Property companyId() As String
            Public Property shopId() As String
            Public Property dirty() As Boolean
            Public Property taxRate() As System.Nullable(Of Single)
            Public Property compound() As Boolean
            Public Property active() As Boolean
            Public Property territory() As String
            Public Property activeExciseTax() As Boolean
            Public Property taxOrder() As String
            Public Property displayName() As String
        End Class

#End Region

#Region "POST Activity Log"
        ''' <summary>
        ''' Creates a Purchase Order Activity Log Entry - Classes and Methods
        ''' </summary>
        ''' <remarks></remarks>
#Region "Classes"
#Region " Objects "
        '{
        ' "id": "MCNG9IECjoyCkbP-EYBHsw6G",
        ' "created": 1470794962695,
        ' "modified": 1470794962695,
        ' "deleted": false,
        ' "updated": true,
        ' "companyId": "McJxn1vHhdzR-mgbUTGioT2O",
        ' "shopId": "4I1R51Rd-nSMA3l2CW9tF6-h",
        ' "dirty": false,
        ' "purchaseOrderId": "-b6PTCnL8vyWMvTd83-kH39Q",
        ' "employeeId": "MCNG9IECjoyCkbP-EYBHsw6G",
        ' "log": "Purchase order created.",
        ' "activityType": "CREATED"}

        Public Class Poactivitylog
            ''' <summary>
            ''' The property names match the JSON keys in the sample above, which lets Newtonsoft
            ''' fill each property by name.
            ''' </summary>
            Public Property id() As String
            Public Property created() As Long
            Public Property modified() As Long
            Public Property deleted() As Boolean
            Public Property updated() As Boolean
            Public Property companyId() As String
            Public Property shopId() As String
            Public Property dirty() As Boolean
            Public Property purchaseOrderId() As String
            Public Property employeeId() As String
            ''' <summary>
            ''' log holds readable text such as "Purchase order created.", while activityType holds
            ''' a code such as "CREATED". Both are plain strings, so no set of allowed values is
            ''' enforced.
            ''' </summary>
            Public Property log() As String
            Public Property activityType() As String
        End Class

#End Region

#End Region

#End Region

    End Class

    '   Product Categories
    Partial Public Class APIProductCategories

#Region "GET Product Categories"

        '******************************************************************************
        '   Classes and Methods for GET /api/v1/productcategories
        '******************************************************************************

        Public Shared Function GetProductCategories(PartnerKey As String, authKey As String) As ProductCategory
            ' responseString starts empty, so a Nothing response leaves it empty, the deserialize
            ' step is skipped, and the function returns Nothing.
            Dim responseString As String = ""
            Dim result As ProductCategory = Nothing
            ' includeDeleted=true asks for deleted categories as well, so callers need to check
            ' each Value's deleted flag. The partner key and authorization go both into this query
            ' and as separate arguments to GetWebResponse.
            Dim query As String = "?partner_key=" & PartnerKey & "&Authorization=" & authKey & "&includeDeleted=true"
            Try
                Dim response As WebResponse = BlazeAPI.GetWebResponse(BlazeAPI._getProductCategoriesEndpoint, PartnerKey, authKey, query)
                If response IsNot Nothing Then responseString = BlazeAPI.GetResponseString(response)
                ' An empty body gives Nothing rather than an empty ProductCategory, so callers
                ' must check for Nothing before reading values.
                If Not String.IsNullOrEmpty(responseString) Then result = Newtonsoft.Json.JsonConvert.DeserializeObject(Of ProductCategory)(responseString)
                Return result
            Catch ex As Exception
                ' Any failure in the request, the read or the JSON parsing is rethrown with the
                ' method name as a prefix. The new exception carries only the original message
                ' text and does not attach the original as an inner exception.
                Throw New Exception("GetProductCategories() Exception: " & ex.Message)
            End Try
        End Function

#Region "Classes"


#Region "Object: Product Category Object"

        'GET /api/v1/productcategories
        '{"values": 
        '   [{
        '   "id": "gfTrXngONXDOjLaNdEX3CyQG",
        '   "created": 1464658175841,
        '   "modified": 1464658994824,
        '   "deleted": false,
        '   "updated": true,
        '   "companyId": "4PcyZODrfvbvqf0jxKIIGgAf",
        '   "shopId": "3rkxLgGq1HuX1rG0onUmqqjs",
        '   "dirty": false,
        '   "name": "Flower",
        '   "cannabis": true,
        '   "photo": {
        '       "id": "-o0qnhQ7dW0O1aQo7u0xfs7p"
        '   },
        '   "unitType": "GRAMS",
        '   "active": true,
        '   "priority": 1,
        '   "lowThreshold": null,
        '   "cannabisType": "FLOWER",
        '   "complianceId": null,
        '   "wmCategory": "Flower",
        '   "externalId": null
        '   }
        '   ],
        '   "skip": 0,
        '   "limit": 1000,
        '   "total": 13}

        Public Class ProductCategory
            ''' <summary>
            ''' values holds one page of results. In the sample, skip 0, limit 1000 and total 13
            ''' mean all 13 categories fit in that single page. This function sends no skip or
            ''' limit, so it receives whatever page the server returns by default.
            ''' </summary>
            Public Property values() As List(Of Value)
            Public Property skip() As Integer
            Public Property limit() As Integer
            Public Property total() As Integer

        End Class

        Partial Public Class Value

            ''' <summary>
            ''' Value is declared Partial; the members declared here map only id, the two timestamps
            ''' and the deleted flag from each category object.
            ''' </summary>
            Public Property id As String

            Public Property created As Long

            Public Property modified As Long

            ''' <summary>
            ''' deleted matters to callers because the request includes deleted categories, so
            ''' removed entries appear in values alongside active ones.
            ''' </summary>
            Public Property deleted As Boolean

        End Class

#End Region


#End Region
#End Region

    End Class

End Class
