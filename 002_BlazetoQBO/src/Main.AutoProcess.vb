' Runs the automated pass over each configured Blaze entity in turn: it connects to QBO, processes
' receipts and then bills, and logs the start and end of each entity. With no entities set up, it
' only logs that fact. Completion is logged after either branch.
Partial Public Class Main
    Inherits System.Windows.Forms.Form

    Private Async Function AutoProcess() As Task
        If AppMethodHelper.appSettings.BlazeEntitySettings.Count > 0 Then
            ' The Try is inside the loop, so an exception in one entity is logged and the entities
            ' after it are still processed.
            For Each entity As AppClassHelper.BlazeEntity In AppMethodHelper.appSettings.BlazeEntitySettings
                Try
                    CommonMethod.LogEntry(AppMethodHelper.logFile, "Begin Processing Entity " & entity.EntityName, False)
                    ' Awaited first, so receipts and bills run only after the connection finishes;
                    ' if it throws, both are skipped for this entity.
                    Await ConnectQBO(entity)
                    ProcessReceipts(entity)
                    ProcessBills(entity)
                    CommonMethod.LogEntry(AppMethodHelper.logFile, "End Processing Entity " & entity.EntityName, False)
                Catch ex As Exception
                    CommonMethod.LogEntry(AppMethodHelper.logFile, "Error Processing Endities " & ex.ToString, True)
                End Try
            Next
        Else
            CommonMethod.LogEntry(AppMethodHelper.logFile, "No Enties setup ", False)
        End If
        CommonMethod.LogEntry(AppMethodHelper.logFile, "Processing Completed ", False)
    End Function
End Class
