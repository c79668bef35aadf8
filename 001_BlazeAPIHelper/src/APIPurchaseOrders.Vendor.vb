' Defines the object shapes for vendor records under purchase orders in the Blaze API. Vendor is
' the root, with one Address, lists of Qbvendorref and Companylicens, and several lists of Object.
' The classes hold only auto-properties with no logic. Newtonsoft.Json binds each JSON key to the
' property of the same name, because no attributes rename them. Members typed Object accept any
' JSON value, from null to nested objects.
Imports Newtonsoft.Json

Partial Public Class BlazeAPI

#Region "Purchase Orders"
    Partial Public Class APIPurchaseOrders

        ''' <summary>
        ''' Long and Boolean members can't be null, so a missing or null key leaves 0 or False, and
        ''' a zero date can't be told from an absent one.
        ''' </summary>
        Public Class Vendor
            Public Property id As String
            Public Property created As Long
            Public Property modified As Long
            Public Property deleted As Boolean
            Public Property updated As Boolean
            Public Property companyId As String
            Public Property importId As Object
            Public Property active As Boolean
            Public Property name As String
            Public Property phone As String
            Public Property email As String
            Public Property fax As String
            Public Property address As Address
            Public Property description As String
            Public Property website As String
            Public Property firstName As String
            Public Property lastName As String
            Public Property notes As List(Of Object)
            Public Property licenseNumber As String
            Public Property assets As List(Of Object)
            Public Property backOrderEnabled As Boolean
            Public Property licenseExpirationDate As Long
            Public Property armsLengthType As String
            Public Property brands As List(Of String)
            ''' <summary>
            ''' Each list element wraps a single string, so a vendor may carry any number of these
            ''' references, including none.
            ''' </summary>
            Public Property qbVendorRef As List(Of Qbvendorref)
            Public Property companyType As Object
            Public Property additionalAddressList As List(Of Object)
            ''' <summary>
            ''' Credits is the only nullable number here, so a missing value stays Nothing rather
            ''' than becoming 0.
            ''' </summary>
            Public Property credits As Nullable(Of Single)
            Public Property mobileNumber As Object
            Public Property licenceType As Object
            Public Property relatedEntity As Boolean
            Public Property vendorType As String
            Public Property dbaName As Object
            Public Property companyLicenses As List(Of Companylicens)
            Public Property createdBy As String
            Public Property accountOwnerId As Object
            Public Property defaultPaymentTerm As String
            Public Property salesPerson As Object
            Public Property contactPerson As Object
            Public Property defaultContactId As Object
            Public Property externalId As Object
            Public Property toDefault As Boolean
            Public Property connectedShop As Object
            Public Property vendorKey As String
        End Class

        ''' <summary>
        ''' Shares the id, created, modified, deleted and updated members with Vendor and
        ''' Companylicens, so these fields read the same way in all three classes.
        ''' </summary>
        Public Class Address
            Public Property id As String
            Public Property created As Long
            Public Property modified As Long
            Public Property deleted As Boolean
            Public Property updated As Boolean
            Public Property companyId As Object
            Public Property address As String
            Public Property city As String
            Public Property state As String
            Public Property zipCode As String
            Public Property addressLine2 As String
            Public Property country As String
            Public Property latitude As Object
            Public Property longitude As Object
        End Class

        Public Class Qbvendorref
            ''' <summary>
            ''' The member name is an underscore followed by digits, and a key binds to it only
            ''' under that exact spelling.
            ''' </summary>
            Public Property _123146214555614 As String
        End Class

        Public Class Companylicens
            Public Property id As String
            Public Property created As Long
            Public Property modified As Long
            Public Property deleted As Boolean
            Public Property updated As Boolean
            Public Property companyType As String
            Public Property licenseType As Object
            Public Property licenseNumber As String
            ''' <summary>
            ''' A missing expiration date is read as 0, the same as in Vendor.licenseExpirationDate.
            ''' </summary>
            Public Property licenseExpirationDate As Long
            Public Property toDefault As Boolean
        End Class
    End Class
#End Region

End Class
