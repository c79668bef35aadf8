' Wraps a partner REST API over HTTP GET. Each public call builds a query string that carries the
' partner key and authorization key. GetWebResponse joins the base address with an endpoint path
' and sends the request, and GetResponseString reads the body and closes the response.
' TestConnection checks only the status of a request to the categories endpoint, while
' GetTransactions fetches one page for a single date and deserializes its JSON. Failures at each
' layer are wrapped in a new Exception with a prefixed message.
Imports System.IO
Imports System.Net
Imports Newtonsoft.Json

Partial Public Class BlazeAPI
    ''' <summary>
    ''' The base address is read once, when the class is first used, from the BLAZE_API_URL
    ''' environment variable, with the fixed address used when that variable is unset.
    ''' </summary>
    Private Shared ReadOnly _baseURL As String = If(Environment.GetEnvironmentVariable("BLAZE_API_URL"), "https://api.partners.blaze.me/api/v1/partner/")
    Private Const _tableURL As String = "torlanixAPIStack/TORLANIXData/v1/"
    Shared _getProductEndpoint As String = "products"
    Shared _getTransactionEndpoint As String = "transactions"
    Shared _getProductCategoriesEndpoint As String = "store/inventory/categories"
    Shared _getPurchaseOrderEndpoint As String = "purchaseorders/list"

    Public Shared Function TestConnection(ByVal PartnerKey As String, ByVal authKey As String) As Boolean
        Dim bResult As Boolean = False
        Dim Params As String = "?partner_key=" & PartnerKey & "&Authorization=" & authKey
        Try
            Dim wr As WebResponse = GetWebResponse(_getProductCategoriesEndpoint, PartnerKey, authKey, Params)
            ' A status description of "OK" in any letter case means success; because
            ' GetWebResponse throws on error statuses, a False result needs a non-error status
            ' with some other description.
            If CType(wr, HttpWebResponse).StatusDescription.ToUpper = "OK" Then
                bResult = True
            End If
            wr.Close()
        Catch ex As Exception
            ' Every failure is rethrown with its source and stack trace appended to the message.
            Throw New Exception("Test Connection Failed: " & ex.Message & " " & ex.Source & " " & vbLf & vbLf & ex.StackTrace)
        End Try
        Return bResult
    End Function

    ''' <summary>
    ''' The caller owns the returned response and must close it; GetResponseString does this.
    ''' </summary>
    Private Shared Function GetWebResponse(ByVal apiEndpoint As String, PartnerID As String, authKey As String, ByVal Params As String) As WebResponse
        Dim wr As WebResponse = Nothing
        Dim sList As String = ""

        Dim strURL As String = BuildEndpointURL(apiEndpoint)
        Try

            Dim wReq As WebRequest = WebRequest.Create(strURL & Params)

            wReq.Method = "GET"
            wr = wReq.GetResponse
            Return wr
        Catch wex As WebException
            If wex.Status = WebExceptionStatus.ProtocolError Then
                ' A protocol error, a 400 Bad Request among them, carries the server's reply
                ' body, which becomes the new exception's message; for other failures that
                ' message is empty.
                Using reader As New StreamReader(wex.Response.GetResponseStream())
                    sList = reader.ReadToEnd
                End Using
                wex.Response.Close()
            End If
            ' An exception thrown inside this Catch is not caught by the sibling Catch below, so
            ' the server's body reaches the caller without the "GetResponse()" prefix.
            Throw New Exception(sList)
        Catch ex As Exception
            Throw New Exception("GetResponse() Exception: " & ex.Message)
        End Try
        Return wr
    End Function
    Private Shared Function BuildEndpointURL(ByVal apiEndpoint As String) As String
        ' The default base ends in "/", so Path.Combine appends the endpoint directly, giving base
        ' plus "products", for example.
        Return Path.Combine(_baseURL, apiEndpoint)
    End Function
    ''' <summary>
    ''' The reader and the response are both closed whether or not reading succeeds, so a response
    ''' passed here cannot be read again.
    ''' </summary>
    Private Shared Function GetResponseString(ByRef response As WebResponse) As String
        Dim sList As String = ""
        Dim reader As StreamReader = Nothing

        Try
            Dim responseStream As Stream = response.GetResponseStream()
            reader = New StreamReader(responseStream)
            sList = reader.ReadToEnd()
        Catch ex As Exception
            Throw New Exception("GetResponseString() Exception: " & ex.Message)
        Finally
            'remember to do proper cleanups, of course!
            If reader IsNot Nothing Then reader.Close()
            If response IsNot Nothing Then response.Close()
        End Try
        Return sList
    End Function

    Partial Public Class APITransactions
        ''' <summary>
        ''' Start and end date are both NextProcessDate, so one day is queried; skip and limit page
        ''' through it, so skip "100" with the default limit asks for the second hundred. An empty
        ''' body returns Nothing.
        ''' </summary>
        Public Shared Function GetTransactions(ByVal PartnerKey As String, ByVal authKey As String, ByVal NextProcessDate As String, ByVal skip As String, Optional ByVal limit As String = "100") As Transaction
            Dim updated As Boolean = False
            Dim dynamicResult As String = ""
            Dim result As Transaction = Nothing
            Dim Params As String = "?partner_key=" & PartnerKey & _
                                    "&Authorization=" & authKey & _
                                    "&startDate=" & NextProcessDate & _
                                    "&endDate=" & NextProcessDate & _
                                    "&limit=" & limit & _
                                    "&skip=" & skip
            Try
                Dim wr As WebResponse = BlazeAPI.GetWebResponse(_getTransactionEndpoint, PartnerKey, authKey, Params)
                ' GetWebResponse throws for an error status, a 400 among them, so only the
                ' server's answer reaches these checks.
                If wr IsNot Nothing AndAlso CType(wr, HttpWebResponse).StatusDescription.ToUpper = "OK" Then
                    updated = True
                End If
                If wr Is Nothing = False Then
                    ' GetResponseString closes wr, so it must not be used after this call.
                    dynamicResult = BlazeAPI.GetResponseString(wr)
                End If
                If String.IsNullOrEmpty(dynamicResult) = False Then
                    result = JsonConvert.DeserializeObject(Of Transaction)(dynamicResult)
                End If
                Return result
            Catch ex As Exception
                Throw New Exception("GetTransactions() Exception: " & ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Newtonsoft matches these property names to the JSON keys, ignoring case.
        ''' </summary>
        Public Class Transaction
            Public Property values As List(Of Value)
            Public Property skip As Integer
            Public Property limit As Integer
            Public Property total As Integer
        End Class
    End Class
End Class
