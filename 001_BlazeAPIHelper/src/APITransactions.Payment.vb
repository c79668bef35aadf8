' Declares plain classes that Newtonsoft.Json fills when payment-related API data is deserialized.
' Property names mirror the JSON keys, so a renamed property silently stops receiving its value.
' Payment nests a Cardfeeslog and a Terminal, so one payment document maps onto a small object
' graph. The classes hold no logic and share no state.
Imports Newtonsoft.Json

Partial Public Class BlazeAPI

    Partial Public Class APITransactions

#Region "JSON Reader Pickers"
        Partial Public Class Promotionreqlog
            ''' <summary>
            ''' Typed as Object so any JSON shape is accepted: Newtonsoft stores a primitive as its
            ''' CLR value and an object or array as a JToken, so readers must check the runtime
            ''' type.
            ''' </summary>
            Public Property rewardId As Object
            Public Property finalizedDiscountId As Object
            Public Property assigned As Boolean
            ''' <summary>
            ''' Nullable so a missing or null amount stays Nothing instead of reading as zero, while
            ''' the Boolean fields default to False when their key is absent.
            ''' </summary>
            Public Property amount As Single?
            Public Property stackable As Boolean
            Public Property promotionType As String
        End Class

        Public Class Refundorderitemrequest
            Public Property orderItemId As String
            Public Property quantity As Single?
            Public Property refundAmt As Single?
            ''' <summary>
            ''' Kept as a Long rather than a DateTime, so the JSON integer is stored exactly as
            ''' sent.
            ''' </summary>
            Public Property created As Long
            Public Property createdById As String
            Public Property refundAs As String
            Public Property refundType As String
            Public Property note As String
            Public Property withInventory As Boolean
            Public Property createdUser As String

        End Class

        Public Class Deliveryaddress
            Public Property id As String
            Public Property created As Long
            Public Property modified As Long
            Public Property deleted As Boolean
            Public Property updated As Boolean
            Public Property companyId As String
            Public Property address As String
            Public Property city As String
            Public Property state As String
            Public Property zipCode As String
            Public Property addressLine2 As String
            Public Property country As String
            ''' <summary>
            ''' Because latitude and longitude are Object, a numeric coordinate arrives as a boxed
            ''' number and a quoted one as a String, so convert them before doing arithmetic.
            ''' </summary>
            Public Property latitude As Object
            Public Property longitude As Object
        End Class

        Public Class Payment
            Public Property id As String
            Public Property created As Long
            Public Property modified As Long
            Public Property deleted As Boolean
            Public Property updated As Boolean
            Public Property companyId As String
            Public Property shopId As String
            Public Property dirty As Boolean
            Public Property transactionId As String
            Public Property transNo As String
            Public Property paymentOption As String
            Public Property amount As Single?
            ''' <summary>
            ''' The only Single in Payment that is not nullable: a missing key leaves 0, and a JSON
            ''' null makes Newtonsoft raise an error instead of storing Nothing.
            ''' </summary>
            Public Property changeDue As Single
            Public Property paymentReceived As Single?
            Public Property calculatedAmount As Single?
            Public Property cashBack As Single?
            Public Property tips As Single?
            Public Property transactionFee As Single?
            Public Property total As Single?
            Public Property cardFee As Single?
            ''' <summary>
            ''' Deserialized recursively into a Cardfeeslog and left as Nothing when the key is
            ''' missing or null.
            ''' </summary>
            Public Property cardFeesLog As BlazeAPI.APITransactions.Cardfeeslog
            Public Property requestId As Object
            Public Property split As Boolean
            Public Property manual As Boolean
            Public Property voidT As Boolean
            Public Property terminal As BlazeAPI.APITransactions.Terminal
            Public Property posTerminal As Object
            Public Property refID As Object
            Public Property batchNum As Integer
            Public Property invNum As Integer
            Public Property processor As Integer
        End Class

        Public Class Cardfeeslog
            Public Property id As Object
            Public Property created As Long
            Public Property modified As Long
            Public Property deleted As Boolean
            Public Property updated As Boolean
            Public Property companyId As Object
            Public Property shopId As Object
            Public Property dirty As Boolean
            Public Property feeType As String
            Public Property enabled As Boolean
            ''' <summary>
            ''' Nullable, like subTotalThreshold and feeAmount, so an unset value can be told apart
            ''' from zero.
            ''' </summary>
            Public Property fee As Single?
            Public Property subTotalThreshold As Single?
            Public Property type As String
            Public Property feeAmount As Single?
        End Class
#End Region

    End Class
End Class
