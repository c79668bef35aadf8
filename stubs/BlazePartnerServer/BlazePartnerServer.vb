' Stand-in for the Blaze partner API: a small HTTP server on 127.0.0.1 that serves, from one JSON
' data file per shop key (BlazeData\<shop key>.json), the GET endpoints that BlazeAPIHelper calls:
' store/inventory/categories, transactions, products/{id} and purchaseorders/list.
' Usage: BlazePartnerServer [port] [data folder]
Imports System.IO
Imports System.Net
Imports System.Text
Imports Newtonsoft.Json.Linq

Public Module BlazePartnerServer

    Sub Main(args As String())
        Dim port = If(args.Length > 0, CInt(args(0)), 5080)
        Start(port, If(args.Length > 1, args(1), Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "BlazeData")))
        Console.WriteLine("Blaze partner API stand-in at http://127.0.0.1:" & port & "/api/v1/partner/")
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub

    ''' <summary>Starts serving in the background and returns the listener.</summary>
    Public Function Start(port As Integer, dataFolder As String) As HttpListener
        Dim listener As New HttpListener
        listener.Prefixes.Add("http://127.0.0.1:" & port & "/api/v1/partner/")
        listener.Start()
        Dim serve As New Threading.Thread(Sub()
                                              While listener.IsListening
                                                  Dim context = listener.GetContext()
                                                  Try
                                                      Answer(context, dataFolder)
                                                  Catch ex As Exception
                                                      Reply(context, 500, ex.Message)
                                                  End Try
                                              End While
                                          End Sub) With {.IsBackground = True}
        serve.Start()
        Return listener
    End Function

    Private Sub Answer(context As HttpListenerContext, dataFolder As String)
        Dim query = context.Request.QueryString
        Dim route = context.Request.Url.AbsolutePath.Substring("/api/v1/partner/".Length).TrimEnd("/"c)
        Dim shopFile = Path.Combine(dataFolder, query("Authorization") & ".json")
        ' Only the presence of partner_key is checked here, so any non-empty value passes, unlike
        ' the real Blaze partner API, which accepts only a registered partner key.
        If String.IsNullOrEmpty(query("partner_key")) Then
            Reply(context, 401, "partner_key is required")
        ElseIf String.IsNullOrEmpty(query("Authorization")) OrElse Not File.Exists(shopFile) Then
            Reply(context, 400, "Invalid shop key")
        Else
            Dim shop = JObject.Parse(File.ReadAllText(shopFile))
            Select Case True
                Case route = "store/inventory/categories"
                    Dim categories = shop("categories").Where(Function(c) query("includeDeleted") = "true" OrElse Not c.Value(Of Boolean)("deleted"))
                    Reply(context, 200, Page(categories, "0", "1000").ToString)
                Case route = "transactions"
                    Reply(context, 200, Page(OnDays(shop("transactions"), "processedTime", query), query("skip"), query("limit")).ToString)
                Case route = "purchaseorders/list"
                    Reply(context, 200, Page(OnDays(shop("purchaseOrders"), "created", query), query("skip"), query("limit")).ToString)
                Case route.StartsWith("products/")
                    Dim product = shop("products").FirstOrDefault(Function(p) p.Value(Of String)("id") = route.Substring("products/".Length))
                    If product Is Nothing Then
                        Reply(context, 404, "Product not found")
                    Else
                        Reply(context, 200, product.ToString)
                    End If
                Case Else
                    Reply(context, 404, "Unknown endpoint " & route)
            End Select
        End If
    End Sub

    ''' <summary>The records whose millisecond timestamp falls, in local time, from startDate to endDate.</summary>
    Private Function OnDays(records As JToken, timeField As String, query As Specialized.NameValueCollection) As IEnumerable(Of JToken)
        Dim first = Date.Parse(query("startDate")).Date
        Dim last = Date.Parse(query("endDate")).Date
        Return records.Where(Function(r)
                                 Dim day = New DateTime(1970, 1, 1, 0, 0, 0, DateTimeKind.Utc).AddMilliseconds(r.Value(Of Long)(timeField)).ToLocalTime.Date
                                 Return day >= first AndAlso day <= last
                             End Function)
    End Function

    Private Function Page(records As IEnumerable(Of JToken), skip As String, limit As String) As JObject
        Dim all = records.ToList
        Dim skipCount = If(String.IsNullOrEmpty(skip), 0, CInt(skip))
        Dim limitCount = If(String.IsNullOrEmpty(limit), 100, CInt(limit))
        Return New JObject From {{"values", New JArray(all.Skip(skipCount).Take(limitCount))}, {"skip", skipCount}, {"limit", limitCount}, {"total", all.Count}}
    End Function

    Private Sub Reply(context As HttpListenerContext, status As Integer, body As String)
        Dim bytes = Encoding.UTF8.GetBytes(body)
        context.Response.StatusCode = status
        context.Response.ContentType = If(status = 200, "application/json", "text/plain")
        context.Response.OutputStream.Write(bytes, 0, bytes.Length)
        context.Response.Close()
    End Sub
End Module
