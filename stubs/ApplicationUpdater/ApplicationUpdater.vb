' Stand-in for ApplicationUpdater, the program's update service: it finds no update.
Public Class ApplicationUpdater
    Public Sub New(productID As String, isTestWebAPI As Boolean, baseURL As String)
    End Sub

    Public Sub InstallUpdate(installing As Boolean, appFolder As String, commonDataFolder As String, logFile As String,
                             isTestMode As Boolean, isTestWebAPI As Boolean)
    End Sub
End Class
