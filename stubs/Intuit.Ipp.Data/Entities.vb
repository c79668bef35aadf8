' Stand-in for Intuit.Ipp.Data, the entity types of the QuickBooks Online SDK (not served here).
' Only the types and members that the program uses, as plain public properties so that combos
' can bind them by name. Active is what the program's queries filter on.

Public Interface IEntity
End Interface

''' <summary>
''' The SDK's IntuitEntity also has SyncToken, MetaData and other members; this stub keeps only Id
''' and domain.
''' </summary>
Public MustInherit Class IntuitEntity
    Implements IEntity
    Public Property Id As String
    Public Property domain As String
End Class

''' <summary>
''' The SDK's AccountTypeEnum has many more account types, such as Income, AccountsReceivable,
''' CreditCard and Equity.
''' </summary>
Public Enum AccountTypeEnum
    Bank
    AccountsPayable
    CostofGoodsSold
    Expense
    OtherCurrentAsset
    OtherCurrentLiability
End Enum

''' <summary>
''' The SDK's ItemTypeEnum also has Inventory, Group and other kinds.
''' </summary>
Public Enum ItemTypeEnum
    Service
    NonInventory
End Enum

''' <summary>
''' The SDK's enum also has detail types such as TaxLineDetail, DiscountLineDetail and
''' SubTotalLineDetail.
''' </summary>
Public Enum LineDetailTypeEnum
    AccountBasedExpenseLineDetail
    DescriptionOnly
    ItemBasedExpenseLineDetail
    JournalEntryLineDetail
    PaymentLineDetail
    SalesItemLineDetail
End Enum

Public Enum PostingTypeEnum
    Credit
    Debit
End Enum

Public Enum TxnTypeEnum
    Invoice
End Enum

''' <summary>
''' The SDK's PaymentTypeEnum also has Check, CreditCard and Other.
''' </summary>
Public Enum PaymentTypeEnum
    Cash
End Enum

Public Class Account
    Inherits IntuitEntity
    Public Property FullyQualifiedName As String
    Public Property AccountType As AccountTypeEnum
    Public Property Active As Boolean
End Class

Public Class Item
    Inherits IntuitEntity
    Public Property FullyQualifiedName As String
    Public Property Type As ItemTypeEnum
    Public Property Active As Boolean
End Class

Public Class [Class]
    Inherits IntuitEntity
    Public Property FullyQualifiedName As String
    Public Property Active As Boolean
End Class

Public Class Department
    Inherits IntuitEntity
    Public Property FullyQualifiedName As String
    Public Property Active As Boolean
End Class

Public Class PaymentMethod
    Inherits IntuitEntity
    Public Property Name As String
    Public Property Active As Boolean
End Class

Public Class CompanyInfo
    Inherits IntuitEntity
    Public Property CompanyName As String
End Class

Public Class CompanyAccountingPrefs
    Public Property ClassTrackingPerTxn As Boolean
    Public Property ClassTrackingPerTxnSpecified As Boolean
    Public Property ClassTrackingPerTxnLine As Boolean
    Public Property ClassTrackingPerTxnLineSpecified As Boolean
    Public Property TrackDepartments As Boolean
    Public Property TrackDepartmentsSpecified As Boolean
    Public Property DepartmentTerminology As String
    Public Property BookCloseDate As Date
    Public Property BookCloseDateSpecified As Boolean
End Class

Public Class Preferences
    Inherits IntuitEntity
    Public Property AccountingInfoPrefs As CompanyAccountingPrefs
End Class

Public Class TelephoneNumber
    Public Property FreeFormNumber As String
End Class

Public Class EmailAddress
    Public Property Address As String
End Class

Public Class PhysicalAddress
    Public Property Line1 As String
    Public Property Line2 As String
    Public Property Line3 As String
    Public Property Line4 As String
    Public Property Line5 As String
End Class

Public Class NameBase
    Inherits IntuitEntity
    Public Property DisplayName As String
    Public Property FullyQualifiedName As String
    Public Property Active As Boolean
    Public Property ActiveSpecified As Boolean
    Public Property PrimaryPhone As TelephoneNumber
    Public Property PrimaryEmailAddr As EmailAddress
End Class

Public Class Customer
    Inherits NameBase
End Class

Public Class Vendor
    Inherits NameBase
    Public Property ContactName As String
    Public Property BillAddr As PhysicalAddress
End Class

Public Class ReferenceType
    Public Property Value As String
    Public Property name As String
End Class

Public Class LinkedTxn
    Public Property TxnId As String
    Public Property TxnType As String
End Class

Public Class Line
    Public Property LineNum As String
    Public Property Description As String
    Public Property Amount As Decimal
    Public Property AmountSpecified As Boolean
    Public Property DetailType As LineDetailTypeEnum
    Public Property DetailTypeSpecified As Boolean
    Public Property AnyIntuitObject As Object
    Public Property LinkedTxn As LinkedTxn()
End Class

Public MustInherit Class ItemLineDetail
    Public Property ItemRef As ReferenceType
    Public Property ClassRef As ReferenceType
End Class

Public Class SalesItemLineDetail
    Inherits ItemLineDetail
End Class

Public Class DescriptionLineDetail
End Class

Public Class PaymentLineDetail
End Class

Public Class JournalEntryLineDetail
    Public Property PostingType As PostingTypeEnum
    Public Property PostingTypeSpecified As Boolean
    Public Property AccountRef As ReferenceType
    Public Property ClassRef As ReferenceType
    Public Property DepartmentRef As ReferenceType
End Class

Public MustInherit Class Transaction
    Inherits IntuitEntity
    Public Property TxnDate As Date
    Public Property TxnDateSpecified As Boolean
    Public Property DocNumber As String
    Public Property PrivateNote As String
    Public Property DepartmentRef As ReferenceType
    Public Property Line As Line()
End Class

''' <summary>
''' The SDK's SalesTransaction pairs TotalAmt with a TotalAmtSpecified flag, which this stub does
''' not have.
''' </summary>
Public MustInherit Class SalesTransaction
    Inherits Transaction
    Public Property CustomerRef As ReferenceType
    Public Property ClassRef As ReferenceType
    Public Property TotalAmt As Decimal
End Class

Public Class Invoice
    Inherits SalesTransaction
End Class

Public Class CreditMemo
    Inherits SalesTransaction
End Class

Public Class Payment
    Inherits Transaction
    Public Property CustomerRef As ReferenceType
    Public Property DepositToAccountRef As ReferenceType
    Public Property PaymentMethodRef As ReferenceType
    Public Property PaymentType As PaymentTypeEnum
    Public Property TotalAmt As Decimal
    Public Property TotalAmtSpecified As Boolean
End Class

Public Class JournalEntry
    Inherits Transaction
End Class

Public Class AccountBasedExpenseLineDetail
    Public Property AccountRef As ReferenceType
    Public Property ClassRef As ReferenceType
End Class

Public Class Bill
    Inherits Transaction
    Public Property VendorRef As ReferenceType
    Public Property APAccountRef As ReferenceType
    Public Property TotalAmt As Decimal
End Class
