' Nests a Value class of auto-implemented properties holding one transaction's identifiers,
' timestamps, flags and trace fields, with no logic of its own.
Partial Public Class BlazeAPI
    Partial Public Class APITransactions

        Partial Public Class Value
            Property id As String
            Property created As Long
            Property modified As Long
            Property deleted As Boolean
            Property updated As Boolean
            Property companyId As String
            Property shopId As String
            Property dirty As Boolean
            ''' <summary>
            ''' This and the next two properties are nullable, so each can hold no value instead of
            ''' defaulting to zero.
            ''' </summary>
            Property metrcId As Integer?
            Property metrcSaleTime As Date?
            Property traceSubmitTime As Long?
            Property traceSubmitStatus As String
            Property traceMessage As String
            Property transNo As String
            ''' <summary>
            ''' Typed Object, unlike the other String ids, so it accepts any value or Nothing.
            ''' </summary>
            Property parentTransactionId As Object
            Property priority As Integer
            Property createdById As String
            Property sellerId As String
            Property memberId As String
            Property terminalId As String
            Property sellerTerminalId As String

        End Class

    End Class

End Class
