' Loads the settings form for one company and builds the cash drop and inventory adjustment
' cross-reference grids. LoadSettings sets the title, status labels and shared folder, then
' applies the log options. It trims the settings tree when general setup is incomplete and removes
' entity tab pages for features that are off. The shared initializing flag is set True around
' programmatic control changes, and the grid setup methods save and restore it. Each grid maps a
' Blaze value to a QuickBooks Online account Id, and any Id it cannot match falls back to an empty
' "<None>" Id.
Imports BlazeAPIHelper
Imports Intuit.Ipp.Data


Partial Public Class AppSettingsTree
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' generalSetupComplete defaults to True, so callers that omit it keep the full settings tree.
    ''' </summary>
    Friend Sub LoadSettings(passedComp As String, Optional generalSetupComplete As Boolean = True)
        Try
            compName = passedComp
            Me.Text = My.Application.Info.Title & " Settings"
            ' With compName "Main", the title becomes "<app title> Settings (Main)"; an empty or
            ' Nothing name leaves the bare title.
            If Not String.IsNullOrEmpty(compName) Then Me.Text = Me.Text & " (" & compName & ")"

            lblStatus.Text = ""
            lblQBFileStatus.Text = ""
            dataChanged = False
            initializing = True

            txtSharedFolder.Text = ""
            ' An unset CommonDataFolder setting shows appFolder instead, so the box is never left
            ' empty.
            If String.IsNullOrEmpty(My.Settings.CommonDataFolder) Then
                txtSharedFolder.Text = appFolder
            Else
                txtSharedFolder.Text = My.Settings.CommonDataFolder
            End If

            ' Removes every root node but the first, then every child of that root except index 0
            ' and any child named "General". Loops run from the last index down, so removals do
            ' not shift indexes still to be visited.
            If Not generalSetupComplete Then
                If tvSettings.Nodes.Count > 0 Then
                    Dim rootLast As Integer = tvSettings.Nodes.Count - 1
                    For inx = rootLast To 1 Step -1
                        tvSettings.Nodes(inx).Remove()
                    Next
                End If

                ' If the tree has no root nodes, Nodes(0) throws and the Catch below reports it.
                Dim leafLast As Integer = tvSettings.Nodes(0).Nodes.Count - 1
                For inx = leafLast To 1 Step -1
                    Dim node As TreeNode = tvSettings.Nodes(0).Nodes(inx)
                    If node.Text <> "General" Then node.Remove()
                Next
            End If

            initializing = False

            SetControlsSizeAndLocaton()

            ' A stored retention of 0 is shown as 30; appSettings itself is not changed here.
            If appSettings.LogFileRetention = 0 Then
                txtLogRetention.Text = (30).ToString
            Else
                txtLogRetention.Text = appSettings.LogFileRetention.ToString
            End If

            If appSettings.TrxLogging Then
                cbTrxLogging.Checked = True
            Else
                cbTrxLogging.Checked = False
            End If

            ' Both last-index trackers restart at -1 on each load.
            lbEntityLastIndex = -1
            lbQBFileInfoLastIndex = -1
            initializing = True
            ' MinDate is the earliest value the picker accepts, so each last-processed date starts
            ' at its floor until real data is loaded.
            dtReceiptLastProcessed.Value = dtReceiptLastProcessed.MinDate
            ' Disabled features lose their whole tab page, while enabled ones get their date
            ' pickers reset.
            If Not processingBills Then
                tcEntity.TabPages.Remove(tcEntityBills)
            Else
                dtBillLastProcessed.Value = dtBillLastProcessed.MinDate
                dtBillCreditLastProcessed.Value = dtBillCreditLastProcessed.MinDate
            End If
            ' The bill credit picker sits on the bills page, so it is hidden separately when
            ' vendor credits are off but bills are on.
            If Not processingVendorCredits Then
                lblBillCreditLastProcessed.Visible = False
                dtBillCreditLastProcessed.Visible = False
            Else
                dtBillCreditLastProcessed.Value = dtBillCreditLastProcessed.MinDate
            End If
            If Not processingCashDrop Then
                tcEntity.TabPages.Remove(tcEntityCashDrop)
            Else
                dtDropLastProcessed.Value = dtDropLastProcessed.MinDate
            End If
            If Not processingInvAdjustment Then
                tcEntity.TabPages.Remove(tcEntityInvAdjust)
            Else
                dtInvAdjustProcessed.Value = dtInvAdjustProcessed.MinDate
            End If

            btnDelete.Enabled = False

            lnkMapPayments.Enabled = False
            lnkMapTaxes.Enabled = False

            initializing = False

            ' Records the folder at load time so a later change of appFolder can be compared
            ' against it.
            origAppFolder = appFolder

            AdjustControlPositions()
        Catch ex As Exception
            ' Any failure skips the remaining steps, so initializing keeps whatever value it had
            ' at that point.
            Dim exMsg As String = "Error Initializing BlazeToQBSettingsTree Form: " & vbLf & vbLf & ex.Message
            MessageBox.Show(exMsg, "Initialize Error", MessageBoxButtons.OK)
        End Try

    End Sub

    ''' <summary>
    ''' Only expands every tree node; no sizes or locations are set.
    ''' </summary>
    Private Sub SetControlsSizeAndLocaton()

        tvSettings.ExpandAll()

    End Sub

    Private Sub SetupQBOCashDropXrefGrid()
        ' Sorting by full name happens before the placeholders are inserted, so "<None>" and
        ' "<Exclude from Cash Drop>" stay at the top.
        If qboCashDropAccountList.Count > 1 Then
            qboCashDropAccountList.Sort(Function(x, y) x.FullyQualifiedName.CompareTo(y.FullyQualifiedName))
        End If

        Dim qboNoCashDropAcct As New Account
        qboNoCashDropAcct.Id = ""
        qboNoCashDropAcct.FullyQualifiedName = "<None>"

        Dim qboExcludeCashDropAcct As New Account
        ' Rows mapped to this entry store the Id "1" rather than an empty Id.
        qboExcludeCashDropAcct.Id = "1"
        qboExcludeCashDropAcct.FullyQualifiedName = "<Exclude from Cash Drop>"

        ' Placeholders are added only to a non-empty list; with no accounts, the combo column has
        ' no items at all.
        If qboCashDropAccountList.Count > 0 Then
            qboCashDropAccountList.Insert(0, qboNoCashDropAcct)
            qboCashDropAccountList.Insert(1, qboExcludeCashDropAcct)
        End If

        ' A Nothing CashDropXref is treated as an empty list, which sends control to the Else
        ' branch below.
        BlazeCashDropXRefList = If(currentEntity.CashDropXref, New List(Of AppClassHelper.BlazeXref))

        dgvDropXref.AllowUserToAddRows = True
        dgvDropXref.AllowUserToDeleteRows = True

        CommonMethod.InsertGridTextColumn(dgvDropXref, 0, "Blaze To/From", "BlazeToFrom", False, True, 140, "Cell", "", True, "")
        CommonMethod.InsertGridComboBoxColumn(dgvDropXref, 1, "QB G/L Account", "QBItem", False, True, 30, "Fill", "", False)

        BlazeCashDropToFromIdx = dgvDropXref.Columns.IndexOf(dgvDropXref.Columns("Blaze To/From"))
        qbCashDropAcctIdx = dgvDropXref.Columns.IndexOf(dgvDropXref.Columns("QB G/L Account"))
        ' The combo shows FullyQualifiedName but its cell value is the account Id, which is what
        ' the rows below assign.
        DirectCast(dgvDropXref.Columns(qbCashDropAcctIdx), DataGridViewComboBoxColumn).DisplayMember = "FullyQualifiedName"
        DirectCast(dgvDropXref.Columns(qbCashDropAcctIdx), DataGridViewComboBoxColumn).ValueMember = "Id"
        DirectCast(dgvDropXref.Columns(qbCashDropAcctIdx), DataGridViewComboBoxColumn).DataSource = qboCashDropAccountList

        ' The caller's initializing value is restored after the rows are filled, so nesting inside
        ' LoadSettings does not clear its flag early.
        Dim saveInit As Boolean = initializing
        initializing = True
        If BlazeCashDropXRefList.Count > 0 Then
            For Each xRef In BlazeCashDropXRefList
                Dim inx As Integer = dgvDropXref.Rows.Add()
                dgvDropXref.Rows(inx).Cells(BlazeCashDropToFromIdx).Value = xRef.BlazeValue
                If String.IsNullOrEmpty(xRef.QBListID) Then
                    dgvDropXref.Rows(inx).Cells(qbCashDropAcctIdx).Value = qboNoCashDropAcct.Id
                Else
                    ' The cross-reference is matched by Id. For example, QBListID "45" with no
                    ' account Id "45" (or with two such accounts) falls back to the "<None>" Id
                    ' "".
                    Dim matchingAccts = From acct As Account In qboCashDropAccountList _
                        Where acct.Id = xRef.QBListID
                    If matchingAccts.Count = 1 Then
                        dgvDropXref.Rows(inx).Cells(qbCashDropAcctIdx).Value = matchingAccts.Single.Id
                    Else
                        dgvDropXref.Rows(inx).Cells(qbCashDropAcctIdx).Value = qboNoCashDropAcct.Id
                    End If
                End If
            Next
        Else
            ' With no saved cross-references, Rows(0) is the grid's new-row entry, which exists
            ' because AllowUserToAddRows is True; it is preset to "<None>".
            dgvDropXref.Rows(0).Cells(qbCashDropAcctIdx).Value = qboNoCashDropAcct.Id
        End If
        initializing = saveInit
        ' Clears selection so the grid opens with no highlighted cell.
        dgvDropXref.ClearSelection()

    End Sub

    Private Sub SetupQBOInvAdjustXrefGrid()
        ' Same pattern as the cash drop grid, but there is no exclude entry, and qboNoAcct is
        ' never inserted into the account list; only its empty Id is used as a cell value.
        If qboInvAdjustAccountList.Count > 1 Then
            qboInvAdjustAccountList.Sort(Function(x, y) x.FullyQualifiedName.CompareTo(y.FullyQualifiedName))
        End If

        Dim qboNoAcct As New Account
        qboNoAcct.Id = ""
        qboNoAcct.FullyQualifiedName = "<None>"

        ' A Nothing InvAdjustXref becomes an empty list, so only the new-row entry gets the empty
        ' Id.
        BlazeInvAdjustXRefList = If(currentEntity.InvAdjustXref, New List(Of AppClassHelper.BlazeXref))

        dgvInvAdjustXref.AllowUserToAddRows = True
        dgvInvAdjustXref.AllowUserToDeleteRows = True

        CommonMethod.InsertGridTextColumn(dgvInvAdjustXref, 0, "Blaze Adjust Reason", "BlazeToFrom", False, True, 140, "Cell", "", True, "")
        CommonMethod.InsertGridComboBoxColumn(dgvInvAdjustXref, 1, "QB COGS Account", "QBItem", False, True, 30, "Fill", "", False)

        BlazeInvAdjustReasonIdx = dgvInvAdjustXref.Columns.IndexOf(dgvInvAdjustXref.Columns("Blaze Adjust Reason"))
        qbInvAdjustReasonAcctIdx = dgvInvAdjustXref.Columns.IndexOf(dgvInvAdjustXref.Columns("QB COGS Account"))
        DirectCast(dgvInvAdjustXref.Columns(qbInvAdjustReasonAcctIdx), DataGridViewComboBoxColumn).DisplayMember = "FullyQualifiedName"
        DirectCast(dgvInvAdjustXref.Columns(qbInvAdjustReasonAcctIdx), DataGridViewComboBoxColumn).ValueMember = "Id"
        DirectCast(dgvInvAdjustXref.Columns(qbInvAdjustReasonAcctIdx), DataGridViewComboBoxColumn).DataSource = qboInvAdjustAccountList

        Dim saveInit As Boolean = initializing
        initializing = True
        If BlazeInvAdjustXRefList.Count > 0 Then
            For Each xRef In BlazeInvAdjustXRefList
                Dim inx As Integer = dgvInvAdjustXref.Rows.Add()
                dgvInvAdjustXref.Rows(inx).Cells(BlazeInvAdjustReasonIdx).Value = xRef.BlazeValue
                If String.IsNullOrEmpty(xRef.QBListID) Then
                    dgvInvAdjustXref.Rows(inx).Cells(qbInvAdjustReasonAcctIdx).Value = qboNoAcct.Id
                Else
                    Dim matchingAccts = From acct As Account In qboInvAdjustAccountList _
                        Where acct.Id = xRef.QBListID
                    ' Exactly one matching account is required; zero or several matches store the
                    ' empty Id.
                    If matchingAccts.Count = 1 Then
                        dgvInvAdjustXref.Rows(inx).Cells(qbInvAdjustReasonAcctIdx).Value = matchingAccts.Single.Id
                    Else
                        dgvInvAdjustXref.Rows(inx).Cells(qbInvAdjustReasonAcctIdx).Value = qboNoAcct.Id
                    End If
                End If
            Next
        Else
            dgvInvAdjustXref.Rows(0).Cells(qbInvAdjustReasonAcctIdx).Value = qboNoAcct.Id
        End If
        ' Restores the caller's initializing value before clearing the grid selection.
        initializing = saveInit
        dgvInvAdjustXref.ClearSelection()

    End Sub

    Private Sub AdjustControlPositions()

    End Sub

End Class
