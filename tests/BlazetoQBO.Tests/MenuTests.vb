''' <summary>
''' Drives the Help and File menus on the main window: About is answered through Dialogs, whose
''' OnForm reads the product, version and company labels and clicks OK before they are compared with
''' the assembly info, and both exit routes, the menu item and the button, must leave the window
''' disposed.
''' </summary>
Public Class MenuTests

    <Fact>
    Public Sub AboutShowsTheProgramInfo()
        Dim shown As String = ""
        Using main As New Main, boxes As New Dialogs
            boxes.OnForm = Sub(f)
                               Dim about = DirectCast(f, AboutBox1)
                               shown = String.Join("|", about.LabelProductName.Text, about.LabelVersion.Text, about.LabelCompanyName.Text)
                               about.OKButton.PerformClick()
                           End Sub
            main.AboutToolStripMenuItem.PerformClick()
        End Using
        Dim info = Blaze_to_QBO.My.MyProject.Application.Info
        Assert.Equal(String.Join("|", info.ProductName, "Version " & info.Version.ToString, info.CompanyName), shown)
    End Sub

    <Fact>
    Public Sub ExitClosesTheMainWindow()
        Dim exits As New List(Of Action(Of Main)) From {Sub(m) m.menuFileExit.PerformClick(), Sub(m) Click(m.btnExit)}
        For Each exitOf In exits
            Dim main As New Main
            exitOf(main)
            Assert.True(main.IsDisposed)
        Next
    End Sub
End Class
