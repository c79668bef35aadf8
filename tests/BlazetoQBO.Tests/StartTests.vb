''' <summary>
''' Each test starts Main against a freshly created data folder. The first two save a login with an
''' encrypted password before Main is built, then check that a failed product verification leaves
''' Main hidden. With dialogs, the failure is reported through message boxes; with the hideGUI field
''' set, it goes only to the log. The last test clears the shared folder setting and answers Yes to
''' the setup prompt. It then walks the settings forms that open and checks the folder, settings
''' file and log path that result.
''' </summary>
Public Class StartTests

    Private Shared Function StoredLogin() As Main
        NewDataFolder()
        Settings.ACSIUserName = "owner"
        ' Settings are saved before New Main so the new form finds the stored login.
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
        ' hideGUI is set before Show, so the refusal must reach the log with no message boxes.
        SetField(main, "hideGUI", True)
        Using boxes As New Dialogs
            main.Show()
            Application.DoEvents()
            Assert.Empty(boxes.Texts)
        End Using
        Assert.Contains("Product Verification Login failed.", ReadLog)
        Assert.False(main.Visible)
    End Sub

    <Fact>
    Public Sub FirstRunSetupAsksForTheSharedFolder()
        Dim folder = NewDataFolder()
        Settings.CommonDataFolder = ""
        AppMethodHelper.EstablishFoldersAndFiles()
        Dim pages As New List(Of String)
        Using boxes As New Dialogs(DialogResult.Yes)
            ' The first settings form offers only the General page, where the folder is saved. The
            ' second form shows all three pages and is only closed.
            boxes.OnForm = Sub(f)
                               Dim tree = DirectCast(f, AppSettingsTree)
                               pages.Add(String.Join(",", tree.tvSettings.Nodes.Cast(Of TreeNode).SelectMany(Function(n) n.Nodes.Cast(Of TreeNode)).Select(Function(n) n.Text)))
                               If pages.Count = 1 Then
                                   tree.txtSharedFolder.Text = folder
                                   Click(tree.btnSave)
                               End If
                               tree.Close()
                           End Sub
            ResetMain()
            Assert.Contains("The setup process is incomplete. Do you want to complete the setup?", boxes.All)
        End Using
        Assert.Equal({"General", "General,QB Files,Entity"}, pages)
        Assert.Equal(folder, Settings.CommonDataFolder)
        Assert.True(IO.File.Exists(AppMethodHelper.strXMLAppSettingsFullFileName))
        Assert.StartsWith(folder & "\Logs\", AppMethodHelper.logFile)
    End Sub
End Class
