' Stand-in for APIHelper, the product licence, QuickBooks Online application credentials and usage
' check-in service. The licence server is not rebuilt: ACSIProductLogin always refuses, whatever it
' is given. QBOApplicationConnection hands back the values the QuickBooks Online stand-in uses: its
' company folder (setting QBO_COMPANY_FOLDER, by default QBOCompanies beside the program) as the
' query base URL. GeneralProductActivity and CCRErrorMode.SetError are plain stand-ins.
Imports System.IO

Public Class CheckinClass
    Public Class ACSILoginResponse
        Public Property Code As Integer
        Public Property Message As String
        Public Property IsDemo As Boolean
        Public Property KillDate As Date?
        Public Property CountRemaining As Integer?
    End Class

    Public Class QBOConnection
        Public Property ClientID As String
        Public Property ClientSecret As String
        Public Property RedirectURL As String
        Public Property QueryBaseURL As String
    End Class
End Class

Public Module CheckinModule
    Public Class CCRErrorMode
        Public Shared Sub SetError()
        End Sub
    End Class

    Public Function ACSIProductLogin(userName As String, encryptedPassword As String, productID As String, isProduction As Boolean,
                                     isTestWebAPI As Boolean, baseURL As String) As CheckinClass.ACSILoginResponse
        Return New CheckinClass.ACSILoginResponse With {.Code = 401, .Message = "The product licence cannot be verified."}
    End Function

    Public Function QBOApplicationConnection(productID As Integer, isTestWebAPI As Boolean, isQBOSandbox As Boolean,
                                             baseURL As String) As CheckinClass.QBOConnection
        Dim folder = Environment.GetEnvironmentVariable("QBO_COMPANY_FOLDER")
        If String.IsNullOrEmpty(folder) Then folder = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "QBOCompanies")
        Return New CheckinClass.QBOConnection With {.ClientID = "BlazeToQBO", .ClientSecret = "", .RedirectURL = "", .QueryBaseURL = folder}
    End Function

    Public Function GeneralProductActivity(productIdentifier As String, productID As Integer, isTestWebAPI As Boolean,
                                           userName As String, baseURL As String) As Boolean
        Return True
    End Function
End Module
