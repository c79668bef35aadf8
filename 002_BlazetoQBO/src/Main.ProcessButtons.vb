' Handles the two processing buttons. Each one takes the location chosen in cmbSelectLocation,
' awaits a QuickBooks Online connection for it, processes sales receipts or bills, closes the
' connection and then resets the form. The completion message depends on the shared hideGUI and
' dbErrMessage values, which these handlers only read.
Imports BlazeAPIHelper.BlazeAPI
Imports Intuit.Ipp.Data
Imports QBOnlineHelper

Imports ApplicationUpdater
Imports System.Security.Permissions

Partial Public Class Main
    Inherits System.Windows.Forms.Form

#Region " Process Data to QBO functions "

    ' This function calls the main processing function for sales receipts
    Private Async Sub btnProcessReceipts_Click(sender As Object, e As EventArgs) Handles btnProcessReceipts.Click

        ' The selected item must be a BlazeEntity, because CType throws InvalidCastException for
        ' any other type.
        Dim entity As AppClassHelper.BlazeEntity = CType(cmbSelectLocation.SelectedItem, AppClassHelper.BlazeEntity)
        Await ConnectQBO(entity)
        ProcessReceipts(entity)
        CloseQBO()

        ' The message appears only when the GUI is shown and dbErrMessage is empty. The reset
        ' below runs either way.
        If hideGUI = False And dbErrMessage = "" Then MessageBox.Show("Sales Receipt processing Is completed", "Processing Complete", MessageBoxButtons.OK)
        cmbSelectLocation.SelectedIndex = 0
        lblQBFileStatus.ForeColor = Color.Black
        lblQBFileStatus.Text = ""
        lblQBFileStatus.Refresh()
        dtpCutoffDate.Visible = False
        dtReceipts.Visible = False
        dtBills.Visible = False
        cbSingleDate.Checked = False
        cbCutoffDate.Checked = False
        SetupLocationSelection()

    End Sub
    ' This function calls the main processing function for product and expense bills
    Private Async Sub btnProcessBills_Click(sender As Object, e As EventArgs) Handles btnProcessBills.Click

        Dim entity As AppClassHelper.BlazeEntity = CType(cmbSelectLocation.SelectedItem, AppClassHelper.BlazeEntity)
        Await ConnectQBO(entity)
        ProcessBills(entity)
        CloseQBO()

        If hideGUI = False And dbErrMessage = "" Then MessageBox.Show("Bills processing is completed", "Processing Complete", MessageBoxButtons.OK)
        ' Resetting the selection, date pickers and checkboxes puts the form back to its starting
        ' state before SetupLocationSelection runs.
        cmbSelectLocation.SelectedIndex = 0
        lblQBFileStatus.ForeColor = Color.Black
        lblQBFileStatus.Text = ""
        lblQBFileStatus.Refresh()
        dtpCutoffDate.Visible = False
        dtReceipts.Visible = False
        dtBills.Visible = False
        cbSingleDate.Checked = False
        cbCutoffDate.Checked = False
        SetupLocationSelection()

    End Sub
#End Region

End Class
