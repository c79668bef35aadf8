Public Class StartTests

    Private Shared Function StoredLogin() As Main
        NewDataFolder()
        Settings.ACSIUserName = "owner"
        Settings.ACSIEncryptedPassword = New ACSIEncryption.Simple3Des("76").EncryptData("secret")
        Settings.Save()
        Return New Main
    End Function

    <Fact>
    Public Sub LicenceRefusalClosesTheProgram()
        Dim main = StoredLogin()
        Using boxes As New Dialogs(DialogResult.No)
            main.Show()
            Application.DoEvents()
            Assert.Contains("Product Verification failed.", boxes.All)
            Assert.Contains("cannot be verified", boxes.All)
        End Using
        Assert.False(main.Visible)
    End Sub

    <Fact>
    Public Sub HiddenRunLogsTheRefusal()
        Dim main = StoredLogin()
        SetField(main, "hideGUI", True)
        Using boxes As New Dialogs
            main.Show()
            Application.DoEvents()
            Assert.Empty(boxes.Texts)
        End Using
        Assert.Contains("Product Verification Login failed.", ReadLog)
        Assert.False(main.Visible)
    End Sub
End Class
