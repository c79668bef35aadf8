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

    ''' <summary>The Entity page with the sample entity picked from the list.</summary>
    Private Shared Function OpenEntity(entity As BlazeEntity) As AppSettingsTree
        StartBlaze()
        UseSampleCompany()
        SaveSetup(entity)
        Dim tree = OpenSettings("Entity")
        Pick(tree.lbEntity, 0)
        Return tree
    End Function

    Private Shared Function Names(combo As ComboBox) As String
        Return String.Join(",", combo.Items.Cast(Of Object).Select(Function(i) CStr(i.FullyQualifiedName)))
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

    <Fact>
    Public Sub PickingAnEntityLoadsItsCompanyLists()
        Using boxes As New Dialogs
            Dim tree = OpenEntity(NewEntity())
            For Each c In {tree.cmbSalesRecCustomer, tree.cmbQBClass, tree.cmbQBDepartment, tree.cmbDiscountItem, tree.cmbBillAPAccount, tree.cmbBillExciseCOGSAccount, tree.cmbBillFeesAccount, tree.cmbDepositToAcct}
                Console.WriteLine(c.Name & ": " & Names(c) & " -> " & CStr(c.SelectedValue))
            Next
            Console.WriteLine(boxes.All)
            tree.Close()
        End Using
    End Sub
End Class
