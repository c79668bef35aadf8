' Plain property containers for tax entries, nested in APITransactions inside BlazeAPI, with no
' methods, validation or shared state, so no call order applies. Countytax1, Statetax1 and
' Federaltax1 declare the same fifteen properties with the same types, while Citytax1 adds only
' the two shown here.
Partial Public Class BlazeAPI
    Partial Public Class APITransactions
        Partial Public Class Citytax1

            ''' <summary>
            ''' taxOrder is text, so comparing two values orders them as strings, where "10" sorts
            ''' before "9".
            ''' </summary>
            Public Property taxOrder As String

            Public Property displayName As String

        End Class

        ''' <summary>
        ''' The three tax classes share no base type, so a property change must be repeated in each
        ''' class.
        ''' </summary>
        Public Class Countytax1
            Public Property id As String

            Public Property created As Long

            Public Property modified As Long

            Public Property deleted As Boolean

            Public Property updated As Boolean

            Public Property companyId As String

            Public Property shopId As String

            Public Property dirty As Boolean

            ''' <summary>
            ''' taxRate is nullable, so Nothing (no rate) stays distinct from 0, and callers must
            ''' check HasValue before doing arithmetic with it.
            ''' </summary>
            Public Property taxRate As Single?

            ''' <summary>
            ''' Boolean flags such as compound default to False when never set.
            ''' </summary>
            Public Property compound As Boolean

            Public Property active As Boolean

            Public Property territory As String

            Public Property activeExciseTax As Boolean

            Public Property taxOrder As String

            Public Property displayName As String
        End Class

        Public Class Statetax1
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

        Public Class Federaltax1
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

    End Class
End Class
