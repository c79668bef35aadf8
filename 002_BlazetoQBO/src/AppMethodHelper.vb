' Shared global state and helpers for the Blaze to QBO program. Module-level constants and fields
' hold the API and QBO connection objects, folder and dated log file paths, processing flags, and,
' for the Orders, Order Returns and Taxes workbooks, each worksheet's header texts paired with
' header row, last row and column index fields that start at -1. EstablishFoldersAndFiles sets
' logFolder and the log names, and DeleteOldLogs reads logFolder, so the former must run first.
' The remaining helpers are independent: a WMI lookup that rewrites mapped network drives as UNC
' paths, a reflection-based property comparison, and a Unix epoch converter.
Imports System.IO
Imports Intuit.Ipp.Data
Imports System.Reflection

Module AppMethodHelper
    Public Const PartnerKey As String = "YOUR_PARTNER_KEY"
    Public Const skipLimit As Integer = 100

    Public Const PRODID As String = "76"
    Public Const EXCELMAPID As String = "76"

    ''' <summary>
    ''' Default retention in days; inside DeleteOldLogs a parameter of the same name hides this
    ''' constant, so callers must pass a value explicitly.
    ''' </summary>
    Public Const LogFileRetention As Integer = 30

    Public isTestWebAPI As Boolean = False
    Public isQBOSandbox As Boolean = False
    Public demoLocation As String = ""
    Public releaseNotesURL As String = ""

    Public ActiveQBFileAndPath As String
    Public useCurrentOpenQBFile As Boolean = False

    ''' <summary>
    ''' Both connection objects are Nothing until assigned; nothing in this module creates them.
    ''' </summary>
    Public BlazeAPI As BlazeAPIHelper.BlazeAPI
    Public qboConnection As APIHelper.CheckinClass.QBOConnection

    Public qboEnvironment As String

    Public QBFileAndPath, QBORealmID, ActiveQBORealmID As String

    Public QBApp As String = "Blaze to QBO"
    Public qbCompName As String

    ''' <summary>
    ''' Only bill processing is on by default; the other transaction kinds start off.
    ''' </summary>
    Public processingBills As Boolean = True
    Public processingVendorCredits As Boolean = False
    Public processingCashDrop As Boolean = False
    Public processingInvAdjustment As Boolean = False

    Public baseFolder As String
    Public appFolder As String
    Public logFolder As String
    Public localAppFolder As String

    Public logFile As String
    Public paymentLogFile As String
    Public itemLogFile As String
    Public orderLogFile As String
    Public taxLogFile As String
    Public TransLogFile As String

    ''' <summary>
    ''' Built from CommonApplicationData and the company name, the same expression
    ''' EstablishFoldersAndFiles uses for the default baseFolder.
    ''' </summary>
    Public qbPathAndFileName As String = CommonMethod.BuildFullFilename(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), My.Application.Info.CompanyName, "\")

    Public appSharedUNCLocation As String
    Public strXMLAppSettingsFullFileName As String

    'globals for the group columns on Orders worksheet
    Public appSettings As AppClassHelper.AppSettings
    'Orders Workbook and Worksheets
    Public OrdersBaseWorkbook As String = "Orders - "
    Public OrdersDBWorkbook As String = "Orders"
    ''' <summary>
    ''' Each header text below pairs with an Idx field, and every row and index field starts at -1
    ''' until assigned.
    ''' </summary>
    Public OrdersDataHeaderRow As Integer = -1
    Public OrdersDataLastRow As Integer = -1

    Public OrdersDataTxnDate As String = "TxnDate"
    Public OrdersDataTxnDateIdx As Integer = -1
    Public OrdersDataStatus As String = "Status"
    Public OrdersDataStatusIdx As Integer = -1
    Public OrdersDataSubtotal As String = "Subtotal"
    Public OrdersDataSubtotalIdx As Integer = -1
    Public OrdersDataCredits As String = "Credits"
    Public OrdersDataCreditsIdx As Integer = -1
    Public OrdersDataAdjustments As String = "Adjustments"
    Public OrdersDataAdjustmentsIdx As Integer = -1
    Public OrdersDataOrderDiscounts As String = "OrderDiscounts"
    Public OrdersDataOrderDiscountsIdx As Integer = -1
    Public OrdersDataLineDiscounts As String = "LineDiscounts"
    Public OrdersDataLineDiscountsIdx As Integer = -1
    Public OrdersDataLoyalty As String = "Loyalty"
    Public OrdersDataLoyaltyIdx As Integer = -1
    Public OrdersDataFees As String = "Fees"
    Public OrdersDataFeesIdx As Integer = -1
    Public OrdersDataTotalTax As String = "TotalTax"
    Public OrdersDataTotalTaxIdx As Integer = -1
    Public OrdersDataGrandTotal As String = "GrandTotal"
    Public OrdersDataGrandTotalIdx As Integer = -1
    Public OrdersDataPaymentType As String = "PaymentType"
    Public OrdersDataPaymentTypeIdx As Integer = -1
    Public OrdersDataOrderCOGS As String = "OrderCOGS"
    Public OrdersDataOrderCOGSIdx As Integer = -1

    Public OrdersLineItemsHeaderRow As Integer = -1
    Public OrdersLineItemsLastRow As Integer = -1

    ''' <summary>
    ''' The line items sheet repeats some header texts of the data sheet but has its own index
    ''' fields, so a column index found on one sheet is never reused for the other.
    ''' </summary>
    Public OrdersLineItemsOrderID As String = "OrderID"
    Public OrdersLineItemsOrderIDIdx As Integer = -1
    Public OrdersLineItemsTxnDate As String = "TxnDate"
    Public OrdersLineItemsTxnDateIdx As Integer = -1
    Public OrdersLineItemsStatus As String = "Status"
    Public OrdersLineItemsStatusIdx As Integer = -1
    Public OrdersLineItemsProductType As String = "ProductType"
    Public OrdersLineItemsProductTypeIdx As Integer = -1
    Public OrdersLineItemsLineSales As String = "LineSales"
    Public OrdersLineItemsLineSalesIdx As Integer = -1
    Public OrdersLineItemsLineDiscount As String = "LineDiscount"
    Public OrdersLineItemsLineDiscountIdx As Integer = -1
    Public OrdersLineItemsLineCOGS As String = "LineCOGS"
    Public OrdersLineItemsLineCOGSIdx As Integer = -1

    'Returns Workbook and Worksheets
    Public ReturnsBaseWorkbook As String = "Order Returns - "
    Public ReturnsDBWorkbook As String = "Order Returns"
    Public ReturnsReturnsHeaderRow As Integer = -1
    Public ReturnsReturnsLastRow As Integer = -1
    Public ReturnsReturnsReturnID As String = "ReturnID"
    Public ReturnsReturnsReturnIDIdx As Integer = -1
    Public ReturnsReturnsTxnDate As String = "TxnDate"
    Public ReturnsReturnsTxnDateIdx As Integer = -1
    Public ReturnsReturnsSubtotal As String = "Subtotal"
    Public ReturnsReturnsSubtotalIdx As Integer = -1
    Public ReturnsReturnsCredits As String = "Credits"
    Public ReturnsReturnsCreditsIdx As Integer = -1
    Public ReturnsReturnsAdjustments As String = "Adjustments"
    Public ReturnsReturnsAdjustmentsIdx As Integer = -1
    Public ReturnsReturnsDiscounts As String = "Discounts"
    Public ReturnsReturnsDiscountsIdx As Integer = -1
    Public ReturnsReturnsLoyalty As String = "Loyalty"
    Public ReturnsReturnsLoyaltyIdx As Integer = -1
    Public ReturnsReturnsFinalTotal As String = "FinalTotal"
    Public ReturnsReturnsFinalTotalIdx As Integer = -1
    Public ReturnsReturnsPaymentType As String = "PaymentType"
    Public ReturnsReturnsPaymentTypeIdx As Integer = -1
    Public ReturnsReturnsOrderCOGS As String = "OrderCOGS"
    Public ReturnsReturnsOrderCOGSIdx As Integer = -1

    ''' <summary>
    ''' Returns line items keep separate row bounds from the returns sheet, as orders do.
    ''' </summary>
    Public ReturnsLineItemsHeaderRow As Integer = -1
    Public ReturnsLineItemsLastRow As Integer = -1

    Public ReturnsLineItemsReturnID As String = "ReturnID"
    Public ReturnsLineItemsReturnIDIdx As Integer = -1
    Public ReturnsLineItemsTxnDate As String = "TxnDate"
    Public ReturnsLineItemsTxnDateIdx As Integer = -1
    Public ReturnsLineItemsProductType As String = "ProductType"
    Public ReturnsLineItemsProductTypeIdx As Integer = -1
    Public ReturnsLineItemsReturnType As String = "ReturnType"
    Public ReturnsLineItemsReturnTypeIdx As Integer = -1
    Public ReturnsLineItemsLineQuantity As String = "LineQuantity"
    Public ReturnsLineItemsLineQuantityIdx As Integer = -1
    Public ReturnsLineItemsUnitPrice As String = "UnitPrice"
    Public ReturnsLineItemsUnitPriceIdx As Integer = -1
    Public ReturnsLineItemsLineCOGS As String = "LineCOGS"
    Public ReturnsLineItemsLineCOGSIdx As Integer = -1


    'Taxes Workbook and Worksheet
    Public TaxesBaseWorkbook As String = "Taxes - "
    Public TaxesDBWorkbook As String = "Taxes"
    ''' <summary>
    ''' Taxes uses a single description sheet with three located columns.
    ''' </summary>
    Public TaxesDescriptionHeaderRow As Integer = -1
    Public TaxesDescriptionLastRow As Integer = -1

    Public TaxesDescriptionName As String = "SalesTaxDescription"
    Public TaxesDescriptionNameIdx As Integer = -1
    Public TaxesRateName As String = "SalesTaxRate"
    Public TaxesRateNameIdx As Integer = -1
    Public TaxesIncludedName As String = "SalesTaxIncluded"
    Public TaxesIncludedNameIdx As Integer = -1

    ''' <summary>
    ''' The root is taken and stripped of backslashes, so "Z:\data\a.qbw" gives "Z:" to match
    ''' against WMI drive captions; if Z: maps to \\srv\share the result is
    ''' "\\srv\share\data\a.qbw", and with no match the path comes back unchanged.
    ''' </summary>
    Public Function ConvertToUncPath(filePath As String) As String
        Dim drive As String = Path.GetPathRoot(filePath).Replace("\", "")
        Dim uncPath As String = drive
        Dim query As New Management.ObjectQuery("select * from Win32_LogicalDisk")

        Using mos As New Management.ManagementObjectSearcher(query)
            For Each mo As Management.ManagementObject In mos.Get
                ' In Win32_LogicalDisk, DriveType 4 is a network drive, whose ProviderName holds
                ' the share's UNC path.
                If mo("DriveType").ToString = "4" Then
                    If drive = mo("Caption").ToString Then
                        uncPath = mo("ProviderName").ToString
                        Exit For
                    End If
                End If
            Next
        End Using

        Return filePath.Replace(drive, uncPath)
    End Function

    ''' <summary>
    ''' Walks the public properties of source1's type and reads the same properties from source2,
    ''' stopping at the first difference; names in excludeList are skipped.
    ''' </summary>
    Public Function CompareObjects(source1 As Object, source2 As Object,
                                   Optional excludeList As List(Of String) = Nothing) As Boolean

        ' Starts True, so the result stays True when either source is Nothing or no compared
        ' property differs.
        CompareObjects = True

        Try

            If Not source1 Is Nothing _
                AndAlso Not source2 Is Nothing Then 'both source and target must have a value

                If excludeList Is Nothing Then excludeList = New List(Of String)

                ' The property list comes from source1 only; if source2 is of another type,
                ' GetValue throws and the Catch returns False.
                Dim t As Type = source1.GetType
                Dim fields As PropertyInfo() = t.GetProperties

                For Each fld As PropertyInfo In fields

                    Dim fldName As String = fld.Name

                    If Not excludeList.Contains(fldName) Then
                        ' Matching on the name catches generic pairs such as KeyValuePair`2, whose
                        ' Key and Value are compared separately because the pair itself isn't
                        ' compared with <>.
                        If fld.PropertyType.Name.Contains("KeyValuePair") Then
                            If fld.GetValue(source1).Key <> fld.GetValue(source2).Key _
                            Or fld.GetValue(source1).Value <> fld.GetValue(source2).Value Then 'found a difference
                                CompareObjects = False
                                Exit For
                            End If
                        Else
                            If fld.PropertyType.Name = "KVP" Then
                                If fld.GetValue(source1).Key <> fld.GetValue(source2).Key _
                                Or fld.GetValue(source1).Value <> fld.GetValue(source2).Value Then 'found a difference
                                    CompareObjects = False
                                    Exit For
                                End If
                            Else
                                ' Late-bound <> compares the values; any property whose values
                                ' can't be compared raises an exception and ends in False.
                                If fld.GetValue(source1) <> fld.GetValue(source2) Then 'found a difference
                                    CompareObjects = False
                                    Exit For
                                End If
                            End If
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            ' Any reflection or comparison failure counts as a difference.
            CompareObjects = False
        End Try

    End Function


    ''' <summary>
    ''' Deletes files matching a search pattern in logFolder whose creation date falls before the
    ''' cutoff day, logging each deletion to logFileName.
    ''' </summary>
    Public Sub DeleteOldLogs(logFileName As String, baseFileName As String, LogFileRetention As Integer)

        Dim deleteOnOrBeforeDate As Date = DateAndTime.Now
        deleteOnOrBeforeDate = deleteOnOrBeforeDate.AddDays(- LogFileRetention)
        ' The cutoff is truncated to midnight and the test is strict: with 30, a file created 30
        ' days ago at any hour is kept and one created 31 days ago is deleted.
        Dim checkDate As Date = deleteOnOrBeforeDate.Date

        Dim logFilesFolder As New System.IO.DirectoryInfo(logFolder)
        Dim fileDate As Date

        Call CommonMethod.LogEntry(logFileName, "Deleting " & baseFileName & " files older than " & checkDate.ToShortDateString, False)
        ' baseFileName is a GetFiles search pattern, so it needs a wildcard such as
        ' "Trans_Log*.csv" to match the dated names; only the top folder is searched, and creation
        ' time rather than last write time decides.
        For Each logFileInfo As FileInfo In logFilesFolder.GetFiles(baseFileName)
            fileDate = logFileInfo.CreationTime
            If fileDate.Date < checkDate Then
                Call CommonMethod.LogEntry(logFileName, "   " & logFileInfo.Name & " deleted", False)
                File.Delete(logFileInfo.FullName)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Sets the folder globals and today's log file names; call it again after midnight to move
    ''' logging to the new day's files.
    ''' </summary>
    Public Sub EstablishFoldersAndFiles()

        ' With no configured folder, the base folder is CommonApplicationData plus company name
        ' and the app folder adds the product name; a configured folder serves as both.
        If My.Settings.CommonDataFolder Is Nothing OrElse String.IsNullOrEmpty(My.Settings.CommonDataFolder) Then
            baseFolder = CommonMethod.BuildFullFilename(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), My.Application.Info.CompanyName, "\")
            appFolder = CommonMethod.BuildFullFilename(baseFolder, My.Application.Info.ProductName, "\")
        Else
            baseFolder = My.Settings.CommonDataFolder
            appFolder = My.Settings.CommonDataFolder
        End If

        logFolder = CommonMethod.BuildFullFilename(appFolder, "Logs", "\")
        ' Folders are created only when a common data folder is configured; with the default paths
        ' this method creates no directories.
        If Not String.IsNullOrEmpty(My.Settings.CommonDataFolder) Then
            If Not My.Computer.FileSystem.DirectoryExists(baseFolder) Then
                My.Computer.FileSystem.CreateDirectory(baseFolder)
            End If

            If Not My.Computer.FileSystem.DirectoryExists(appFolder) Then
                My.Computer.FileSystem.CreateDirectory(appFolder)
            End If

            If Not My.Computer.FileSystem.DirectoryExists(logFolder) Then
                My.Computer.FileSystem.CreateDirectory(logFolder)
            End If
        End If

        ' The date in each name is fixed when this runs, so every entry goes to that day's file
        ' until this is called again. Only the processing log has an underscore before the date,
        ' for example Processing_yyyyMMdd.log, so search patterns for old logs must follow these
        ' exact prefixes.
        logFile = logFolder & "\Processing_" & DateTime.Now.ToString("yyyyMMdd") & ".log"
        paymentLogFile = logFolder & "\Payment_Log" & DateTime.Now.ToString("yyyyMMdd") & ".csv"
        itemLogFile = logFolder & "\Item_Log" & DateTime.Now.ToString("yyyyMMdd") & ".csv"
        taxLogFile = logFolder & "\Tax_Log" & DateTime.Now.ToString("yyyyMMdd") & ".csv"
        orderLogFile = logFolder & "\Order_Log" & DateTime.Now.ToString("yyyyMMdd") & ".csv"
        TransLogFile = logFolder & "\Trans_Log" & DateTime.Now.ToString("yyyyMMdd") & ".csv"

    End Sub

    ''' <summary>
    ''' Treats the value as seconds since midnight, 1 Jan 1970, with no time zone conversion, so
    ''' 86400 gives midnight on 2 Jan 1970.
    ''' </summary>
    Public Function EpochToDateTime(EpochValue As Double) As DateTime
        If EpochValue >= 0 Then
            Return CDate("1.1.1970 00:00:00").AddSeconds(EpochValue)
        End If
        ' Negative values, and NaN (which fails the >= test), return the epoch itself.
        Return CDate("1.1.1970 00:00:00")
    End Function

End Module
