' Describes the shape of a transaction record so that Newtonsoft.Json can map each JSON key onto
' the property of the same name. Value holds the transaction's own fields, and Note holds a note
' attached to it. Value links to Note through its note property, so a nested JSON object under
' that key is built as a Note. Neither class has any behaviour; they only carry data between the
' serializer and the calling code.
Imports Newtonsoft.Json
Partial Public Class BlazeAPI
    Partial Public Class APITransactions
        Partial Public Class Value
            ''' <summary>
            ''' A property typed As Object accepts any JSON value. When Newtonsoft.Json fills it, a
            ''' nested object or array arrives as a JToken rather than a typed class, and a JSON
            ''' null leaves Nothing.
            ''' </summary>
            Public Property overrideInventoryId As Object
            ''' <summary>
            ''' Plain Long, Boolean and Integer properties cannot hold null. A missing key leaves 0
            ''' or False, while an explicit JSON null makes Newtonsoft.Json raise a conversion error
            ''' unless its settings ignore nulls.
            ''' </summary>
            Public Property checkinTime As Long
            Public Property startTime As Long
            ''' <summary>
            ''' Nullable(Of Long) lets this time be absent or null, so callers must check HasValue
            ''' before reading Value. For example, an endTime of null stays Nothing instead of
            ''' becoming 0.
            ''' </summary>
            Public Property endTime As System.Nullable(Of Long)
            Public Property active As Boolean
            Public Property queueType As String
            Public Property status As String
            ''' <summary>
            ''' Filled from a nested JSON object shaped like the Note class declared below; it is
            ''' Nothing when the key is missing or null.
            ''' </summary>
            Public Property note As Note
            Public Property memo As String
            Public Property deleteNote As Object
            Public Property cart As Cart
            Public Property processedTime As Long
            Public Property paid As Boolean
            Public Property paidTime As Object
            Public Property completedTime As Long
            Public Property dispatchCreatedTime As Object
            ''' <summary>
            ''' Each element of the JSON array under this key is converted to Single, so a numeric
            ''' array such as [1.5, 2] becomes a two-item list.
            ''' </summary>
            Public Property loc As List(Of Single)
            Public Property transType As String
            Public Property assignedEmployeeId As String
            Public Property timeZone As String
            Public Property deliveryAddress As Deliveryaddress
            Public Property locked As Boolean
            Public Property hypurPin As Object
            Public Property hypurCheckinISN As Object
            Public Property entityISN As Object
            Public Property fulfillmentStep As String
            Public Property checkoutType As String
            Public Property startRouteDate As System.Nullable(Of Long)
            Public Property routing As Boolean
            ''' <summary>
            ''' Untyped lists keep each element as a raw value or JToken, so code that reads a route
            ''' location must convert the items itself.
            ''' </summary>
            Public Property startRouteLocation As List(Of Object)
            Public Property endRouteDate As System.Nullable(Of Long)
            Public Property endRouteLocation As List(Of Object)
            Public Property pointsEarned As System.Nullable(Of Single)
            Public Property memberSignature As Object
            Public Property transferShopId As Object
            Public Property transferRequest As Object
            Public Property consumerCartId As String
            Public Property source As String
            Public Property eta As Integer
            Public Property trackingStatus As String
            Public Property mileageCalculated As Boolean
            Public Property mileage As System.Nullable(Of Single)
            Public Property paymentCardPayments As List(Of Object)
            ''' <summary>
            ''' Unlike paymentCardPayments above, this list is typed, so each item is built as a
            ''' Payment object. An absent key leaves the list Nothing rather than empty.
            ''' </summary>
            Public Property payments As List(Of Payment)
            Public Property previousBalance As System.Nullable(Of Single)
            Public Property balance As System.Nullable(Of Single)
            Public Property paymentReceived As System.Nullable(Of Single)
            Public Property paidAmount As System.Nullable(Of Single)
            Public Property blazeTip As System.Nullable(Of Single)
            Public Property blazeFee As System.Nullable(Of Single)
            Public Property blazeTotalCharged As System.Nullable(Of Single)
            Public Property blazeCashBack As System.Nullable(Of Single)
            ''' <summary>
            ''' member, seller, sellerTerminal and assignedEmployee are left untyped, so any nested
            ''' details arrive as JToken trees that callers must navigate by key.
            ''' </summary>
            Public Property member As Object
            Public Property seller As Object
            Public Property sellerTerminal As Object
            Public Property assignedEmployee As Object
            Public Property preparedBy As String
            Public Property preparedDate As Object
            Public Property packedBy As String
            Public Property packedDate As System.Nullable(Of Long)
            Public Property pickUpDate As System.Nullable(Of Long)
            Public Property onFleetTaskId As Object
            Public Property onFleetError As Object
            Public Property createOnfleetTask As Boolean
            Public Property onfleetTwoWaySuccess As Boolean
            ''' <summary>
            ''' state is a plain Integer, so a missing key reads as 0 and cannot be told apart from
            ''' an explicit 0 in the JSON.
            ''' </summary>
            Public Property state As Integer
            Public Property shortId As Object
            Public Property onFleetTaskStatus As Object
            Public Property onFleetTeamId As Object
            Public Property qbSalesReceiptRef As Object
            Public Property qbRefundReceipt As Object
            Public Property qbJournalEntryRef As Object
            Public Property transactionRefundStatus As String
            Public Property assigned As Boolean
            Public Property tookanTaskId As Object
            Public Property orderTags As List(Of String)
            Public Property mtracTxnId As Object
            Public Property refundVersion As Object
            Public Property deliveryDate As System.Nullable(Of Long)
            Public Property completeAfter As System.Nullable(Of Long)
            Public Property addressUpdate As Boolean
            Public Property paymentEditedBy As Object
            Public Property paymentEditedTime As System.Nullable(Of Long)
            Public Property dejavooTerminalConfig As Object
            Public Property identifications As List(Of Object)
            Public Property assets As List(Of Object)
            Public Property metrcDeliveryId As Object
            Public Property metrcDeliverySubmitTime As System.Nullable(Of Long)
            Public Property metrcSubmissionDeleteTime As System.Nullable(Of Long)
            Public Property metrcSubmissionCompleteTime As System.Nullable(Of Long)
            Public Property metrcDeliverySubmitStatus As String
            Public Property deliveryTraceMessage As Object
            Public Property waivedStatus As Boolean
            Public Property waivedDate As System.Nullable(Of Long)
            Public Property message As Object
            ''' <summary>
            ''' Unlike the nullable dates around it, voidDate is a plain Long, so a transaction
            ''' whose JSON lacks this key reads 0 here.
            ''' </summary>
            Public Property voidDate As Long
            Public Property voidedByEmployeeId As Object
            Public Property sessionId As Object
            Public Property queueBlazePayId As Object
            Public Property enableBlazePayTips As Boolean
            Public Property preparingFulfillment As Boolean
            Public Property fulfillingFulfillment As Boolean
            Public Property payingWithPaymentCard As Boolean
            Public Property createTookanTask As Boolean
            ''' <summary>
            ''' Each entry of the JSON string array is kept as a String, in the order it was
            ''' received.
            ''' </summary>
            Public Property refundPaymentOptions As List(Of String)
        End Class

        ''' <summary>
        ''' Note is not declared Partial, so these are all of its members. The serializer creates it
        ''' for Value.note, and it is referenced as BlazeAPI.APITransactions.Note.
        ''' </summary>
        Public Class Note
            Public Property id As String
            ''' <summary>
            ''' created and modified are non-nullable, so a null in either key fails deserialization
            ''' in the same way as the plain values in Value.
            ''' </summary>
            Public Property created As Long
            Public Property modified As Long
            Public Property deleted As Boolean
            Public Property updated As Boolean
            ''' <summary>
            ''' writerId and writerName are untyped, so a string from the JSON is kept as whatever
            ''' the serializer produces for it, and null stays Nothing.
            ''' </summary>
            Public Property writerId As Object
            Public Property writerName As Object
            Public Property message As String
            Public Property enableOnFleet As Boolean
        End Class
    End Class
End Class
