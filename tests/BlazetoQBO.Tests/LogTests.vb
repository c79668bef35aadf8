Imports System.IO

Public Class LogTests

    <Fact>
    Public Sub OldLogsArePurgedByTheRetention()
        NewDataFolder()
        ' Writes today's log so that the log file exists for DeleteOldLogs to report into.
        CommonMethod.LogEntry(AppMethodHelper.logFile, "today", False)
        Dim old = Path.Combine(AppMethodHelper.logFolder, "Processing_20200101.log")
        File.WriteAllText(old, "old")
        ' The 2020 write time puts the file far beyond the 30-day retention that DeleteOldLogs is
        ' given next.
        File.SetLastWriteTime(old, New Date(2020, 1, 1))
        AppMethodHelper.DeleteOldLogs(AppMethodHelper.logFile, "Processing_*.log", 30)
        Assert.False(File.Exists(old))
        Assert.Contains("Processing_20200101.log deleted", ReadLog)
    End Sub

    <Fact>
    Public Sub ViewLogFilesOpensTheLogFolderAndTheChosenLog()
        NewDataFolder()
        CommonMethod.LogEntry(AppMethodHelper.logFile, "today", False)
        Dim folderShown As String = ""
        Using main As New Main, boxes As New Dialogs
            boxes.OnForm = Sub(f)
                               Dim controls = f.Controls.Cast(Of Control).ToList
                               ' The log dialog's folder list must show the Logs folder, and the
                               ' editable ComboBox takes today's log file name before Open is
                               ' clicked.
                               folderShown = controls.Single(Function(c) c.GetType.Name = "DirComboBox").Text
                               controls.OfType(Of ComboBox).First(Function(c) c.GetType Is GetType(ComboBox) AndAlso c.DropDownStyle = ComboBoxStyle.DropDown).Text = Path.GetFileName(AppMethodHelper.logFile)
                               controls.OfType(Of Button).Single(Function(b) b.Text = "Open").PerformClick()
                           End Sub
            main.ViewLogFilesToolStripMenuItem.PerformClick()
            ' Mono here cannot hand a document to a viewer, so the program's own message shows.
            Assert.Contains("Exception when attempting to access the Log files", boxes.All)
        End Using
        ' folderShown is set inside OnForm, which runs through the message loop, so it is checked
        ' once the dialog has been handled.
        Assert.Equal("Logs", folderShown)
    End Sub
End Class
