' Defines Newtonsoft-deserialized shapes for county, state and federal product tax records, and
' fetches one page of purchase orders from the Blaze API. GetPurchaseOrders builds a query string
' and passes it, with the endpoint and keys, to GetWebResponse. It then reads the body with
' GetResponseString and deserializes it into the PurchaseOrder page envelope. Callers move through
' results by changing skip between calls. Any failure along this path comes back as one rewrapped
' exception.
Imports System.Net
Imports System.Security.Cryptography
Imports Newtonsoft.Json

Partial Public Class BlazeAPI


    Partial Public Class APIProduct


        Partial Public Class Product_Countytax
            ''' <summary>
            ''' Unlike the state and federal shapes, this one has no id, created, modified, deleted
            ''' or updated properties, so Newtonsoft ignores those JSON keys when filling it.
            ''' </summary>
            Public Property companyId As String
            Public Property shopId As String
            Public Property dirty As Boolean
            Public Property taxRate As Decimal
            Public Property compound As Boolean
            Public Property active As Boolean
            Public Property territory As String
            Public Property activeExciseTax As Boolean
            Public Property taxOrder As String
            Public Property displayName As String

        End Class
        ''' <summary>
        ''' Property names must match the JSON keys for Newtonsoft to fill them.
        ''' </summary>
        Public Class Product_Statetax
            Public Property id As String
            Public Property created As Long
            Public Property modified As Long
            Public Property deleted As Boolean
            Public Property updated As Boolean
            Public Property companyId As String
            Public Property shopId As String
            Public Property dirty As Boolean
            ''' <summary>
            ''' Decimal keeps the tax rate exact instead of rounding it to binary floating point.
            ''' </summary>
            Public Property taxRate As Decimal
            Public Property compound As Boolean
            Public Property active As Boolean
            Public Property territory As String
            Public Property activeExciseTax As Boolean
            Public Property taxOrder As String
            Public Property displayName As String


        End Class
        ''' <summary>
        ''' Has the same members as Product_Statetax, but it is a separate type, so a value of one
        ''' cannot be assigned to the other.
        ''' </summary>
        Public Class Product_Federaltax
            Public Property id As String
            Public Property created As Long
            Public Property modified As Long
            Public Property deleted As Boolean
            Public Property updated As Boolean
            Public Property companyId As String
            Public Property shopId As String
            Public Property dirty As Boolean
            Public Property taxRate As Decimal
            Public Property compound As Boolean
            Public Property active As Boolean
            Public Property territory As String
            Public Property activeExciseTax As Boolean
            Public Property taxOrder As String
            Public Property displayName As String


        End Class
    End Class

    Partial Public Class APIPurchaseOrders


        ''' <summary>
        ''' NextProcessDate is sent as both startDate and endDate, so the query covers a single
        ''' date. skip and limit go into the URL as given: skip "200" with the default limit "100"
        ''' asks for records 201 to 300.
        ''' </summary>
        Public Shared Function GetPurchaseOrders(PartnerKey As String, authKey As String, NextProcessDate As String, skip As String, Optional limit As String = "100") As APIPurchaseOrders.PurchaseOrder
            Dim responseOK As Boolean = False
            Dim responseText As String = ""
            Dim result As PurchaseOrder = Nothing
            ' The partner and authorization keys travel in this query string and are also handed
            ' to GetWebResponse separately.
            Dim Params As String = "?partner_key=" & PartnerKey & "&Authorization=" & authKey & "&startDate=" & NextProcessDate & "&endDate=" & NextProcessDate & "&limit=" & limit & "&skip=" & skip

            Try
                Dim response As WebResponse = GetWebResponse(BlazeAPI._getPurchaseOrderEndpoint, PartnerKey, authKey, Params)  'get the response....

                If CType(response, HttpWebResponse).StatusDescription.ToUpper() = "OK" Then
                    responseOK = True
                End If

                If (response IsNot Nothing) Then
                    responseText = GetResponseString(response)  'get the text from the response
                End If

                ' An empty body leaves result as Nothing, so callers must check for Nothing before
                ' reading values.
                If Not String.IsNullOrEmpty(responseText) Then
                    result = Newtonsoft.Json.JsonConvert.DeserializeObject(Of PurchaseOrder)(responseText)  'save it
                End If

                Return result


            Catch ex As Exception
                ' Only the message is carried into the new exception, prefixed with the method
                ' name; the original exception type is not kept.
                Throw New Exception("GetPurchaseOrders() Exception: " & ex.Message)
            End Try
        End Function

        Public Class PurchaseOrder
            ''' <summary>
            ''' Holds one page of records, with skip, limit and total beside it as the paging counts
            ''' the service returns.
            ''' </summary>
            Public Property values As List(Of Value)
            Public Property skip As Integer
            Public Property limit As Integer
            Public Property total As Integer
            Public Property beforeDate As Long
            Public Property afterDate As Long

        End Class
    End Class
End Class
