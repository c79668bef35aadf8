Imports Blaze_to_QBO.AppClassHelper

Public Class SettingsTests

    Private Shared Function OpenSettings(node As String) As AppSettingsTree
        Dim tree As New AppSettingsTree
        tree.LoadSettings("", True)
        tree.Show()
        tree.tvSettings.SelectedNode = tree.tvSettings.Nodes.Cast(Of TreeNode).SelectMany(Function(n) n.Nodes.Cast(Of TreeNode)).First(Function(n) n.Text = node)
        Application.DoEvents()
        Return tree
    End Function

    <Fact>
    Public Sub ConnectQBOAndSaveKeepsTheCompany()
        UseSampleCompany()
        Using boxes As New Dialogs
            Dim tree = OpenSettings("QB Files")
            Click(tree.btnQBOnLine)
            Assert.Equal("Green Leaf Dispensary", tree.txtQBCompanyName.Text)
            Click(tree.btnSaveQBFiles)
            tree.Close()
            Assert.Empty(boxes.Texts)
        End Using
        Dim saved = New AppSettings(Settings.CommonDataFolder).QBFileInfoList.Single
        Assert.Equal(SampleRealm, saved.QBPathOrRealm)
        Assert.Equal("Green Leaf Dispensary", saved.QBCompanyname)
        Assert.False(String.IsNullOrEmpty(saved.RefreshToken))
    End Sub
End Class
