' Defines data shapes for terminals and their attached devices, and fetches a single product by
' its ID. GetProduct builds a relative path carrying the partner and authorization keys, passes it
' with an endpoint to GetWebResponse, reads the body through GetResponseString and turns the JSON
' into a Product with Json.NET. The terminal classes hold no logic, and a terminal reaches its
' devices through deviceDetails.
Imports System.Net
Imports Newtonsoft.Json

Partial Public Class BlazeAPI

#Region "APITransactions"

    Partial Public Class APITransactions

        ''' <summary>
        ''' Json.NET fills these properties by matching their names to the JSON keys, so renaming a
        ''' property stops that field from being read.
        ''' </summary>
        Public Class Terminal

            Public Property id As String
            Public Property created As Long
            Public Property modified As Long
            Public Property deleted As Boolean
            Public Property updated As Boolean
            Public Property companyId As String
            Public Property shopId As String
            Public Property dirty As Boolean
            Public Property active As Boolean
            Public Property deviceId As String
            Public Property name As String
            Public Property deviceModel As String
            Public Property deviceVersion As String
            Public Property deviceName As String
            Public Property appVersion As String
            Public Property deviceToken As String
            Public Property deviceType As String
            Public Property assignedInventoryId As String
            ''' <summary>
            ''' Fields typed As Object accept whatever JSON value arrives, whether a nested object
            ''' or null.
            ''' </summary>
            Public Property cvAccountId As Object
            Public Property currentEmployeeId As String
            Public Property terminalType As String
            Public Property posTerminal As Object
            Public Property creditCardReader As Object
            Public Property onPremEnabled As Boolean
            Public Property terminalLocation As List(Of Object)
            Public Property checkoutType As String
            Public Property deviceDetails As List(Of Devicedetail)

        End Class


        Public Class Devicedetail

            Public Property deviceId As String
            Public Property version As String
            Public Property deviceToken As Object
            Public Property appType As String
            Public Property deviceType As String
            Public Property deviceVersion As Object
            Public Property sdkVersion As Object
            Public Property deviceModel As String
            Public Property deviceName As String
            Public Property active As Boolean

        End Class

    End Class

#End Region

#Region "APIProducts"

    Partial Public Class APIProduct

        Public Shared Function GetProduct(ByVal PartnerKey As String, ByVal authKey As String, ByVal ProductID As String) As Product
            Dim result As String = ""

            Dim Item As Product = Nothing

            ' With ProductID "42", PartnerKey "p" and authKey "k" this gives
            ' "/42?partner_key=p&Authorization=k"; nothing is URL-encoded, so values are inserted
            ' exactly as given.
            Dim uri As String = "/" & ProductID & "?partner_key=" & PartnerKey & "&Authorization=" & authKey
            Try
                Dim response As WebResponse = GetWebResponse(_getProductEndpoint, PartnerKey, authKey, uri)
                If response IsNot Nothing Then
                    result = GetResponseString(response)
                End If

                ' If no response or an empty body comes back, Item stays Nothing, and callers
                ' receive Nothing rather than an exception.
                If Not String.IsNullOrEmpty(result) Then Item = JsonConvert.DeserializeObject(Of Product)(result)

                Return Item
            Catch ex As Exception
                ' Any failure, deserialization included, is rethrown as a plain Exception that
                ' carries only the original message behind a GetProduct prefix.
                Throw New Exception("GetProduct() Exception: " & ex.Message)
            End Try
        End Function

    End Class

#End Region

End Class
