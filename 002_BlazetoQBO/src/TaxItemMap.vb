' Edits the mapping between Blaze tax names and QuickBooks Online tax items for the current entity
' in a DataGridView. LoadSettings must run first. It builds the three columns and binds the combo
' column to the shared qboTaxItemList. It then loads the entity's saved TaxItemXref rows and adds
' any of six default tax names not already present. Rows can also be seeded from BlazeData's tax
' field names or typed by hand, and they are checked one row at a time as focus leaves and again
' in full on Update, which writes a sorted list back to currentEntity.TaxItemXref and closes the
' form. The initializing flag is raised around every programmatic row insertion so the grid's row
' events skip their checks.
Imports AppClassHelper

Public Class TaxItemMap
#Region "Member Variables and Properties"

    ''' <summary>
    ''' Settings passed to LoadSettings. It holds qboTaxItemList, which feeds the combo column, and
    ''' currentEntity, whose TaxItemXref is read at load and replaced on Update. Every other method
    ''' assumes it is already set.
    ''' </summary>
    Private parentAppSettings As AppSettingsTree
    Private blazeDataSource As BlazeData
    Private blazeTaxItemXRefList As List(Of BlazeXref)

    ''' <summary>
    ''' Column positions resolved in SetupTaxItemMapXrefGrid after the columns are inserted. All
    ''' cell access goes through them, so they must be set before any row is added or read.
    ''' </summary>
    Private includeItemIdx As Integer
    Private blazeTaxItemIdx As Integer
    Private qbTaxItemIdx As Integer
    ''' <summary>
    ''' True while code adds or fills rows, so the RowEnter, RowValidating and RowValidated handlers
    ''' ignore those changes. Each place that sets it resets it to False after its loop.
    ''' </summary>
    Private initializing As Boolean
#End Region

#Region "Form Routines"

    ''' <summary>
    ''' Order matters here. Columns and index fields must exist before LoadCurrentItems writes
    ''' cells, and saved rows must already be in the grid before SourceList runs, so a saved name is
    ''' not added again as a default.
    ''' </summary>
    Friend Sub LoadSettings(ByVal appSettings As AppSettingsTree)

        parentAppSettings = appSettings
        SetupTaxItemMapXrefGrid()
        LoadCurrentItems()
        SourceList()

    End Sub

    ''' <summary>
    ''' Adds BlazeData's three tax field names as rows and skips any name already in the grid.
    ''' </summary>
    Private Sub btnSelectSource_Click(sender As Object, e As EventArgs) Handles btnSelectSource.Click

        Dim taxItemList As New List(Of String)
        Try
            blazeDataSource = New BlazeData

            taxItemList.Add(blazeDataSource.TaxesDescriptionName)
            taxItemList.Add(blazeDataSource.TaxesRateName)
            taxItemList.Add(blazeDataSource.TaxesIncludedName)

        Catch ex As Exception
            MessageBox.Show("Exception Error: " & ex.Message, "Exception Error", MessageBoxButtons.OK)
            ' After a failed BlazeData load the list is emptied, so the Count check below skips
            ' all row insertion.
            taxItemList = New List(Of String)
        End Try

        If taxItemList.Count > 0 Then
            Dim tiExists As Boolean = False
            For Each tItem As String In taxItemList
                tiExists = False
                For Each dr As DataGridViewRow In dgvTaxItemMap.Rows
                    If Not dr.IsNewRow Then
                        ' The match is trimmed and ignores case, so a row holding ' city' counts
                        ' as 'City'.
                        If dr.Cells(blazeTaxItemIdx).Value.ToString().ToUpper.Trim() = tItem.ToUpper.Trim() Then tiExists = True
                    End If
                Next

                If Not tiExists Then
                    initializing = True
                    Dim gRowIdx As Integer = dgvTaxItemMap.Rows.Add()
                    dgvTaxItemMap.Rows(gRowIdx).Cells(blazeTaxItemIdx).Value = tItem
                    ' An empty string is the Id of the '<Not Selected>' placeholder, so the combo
                    ' shows that entry for the new row.
                    dgvTaxItemMap.Rows(gRowIdx).Cells(qbTaxItemIdx).Value = ""
                    initializing = False
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Seeds the grid with six fixed tax names, using the same trimmed, case-insensitive duplicate
    ''' test as btnSelectSource. With saved rows City and state, only County, Federal, AL Excise and
    ''' NAL Excise are added.
    ''' </summary>
    Private Sub SourceList()

        Dim taxItemList As New List(Of String) From {"City", "State", "County", "Federal", "AL Excise", "NAL Excise"}

        Dim tiExists As Boolean = False
        For Each tItem As String In taxItemList
            tiExists = False
            For Each dr As DataGridViewRow In dgvTaxItemMap.Rows
                If Not dr.IsNewRow Then
                    If dr.Cells(blazeTaxItemIdx).Value.ToString().ToUpper.Trim() = tItem.ToUpper.Trim() Then tiExists = True
                End If
            Next

            If Not tiExists Then
                initializing = True
                Dim gRowIdx As Integer = dgvTaxItemMap.Rows.Add()
                dgvTaxItemMap.Rows(gRowIdx).Cells(blazeTaxItemIdx).Value = tItem
                dgvTaxItemMap.Rows(gRowIdx).Cells(qbTaxItemIdx).Value = ""
                initializing = False
            End If
        Next

    End Sub

    ''' <summary>
    ''' Saves only after ValidateGrid passes. The grid rows replace the entity's whole TaxItemXref
    ''' list, so rows deleted in the grid drop out of the saved mapping.
    ''' </summary>
    Private Sub btnUpdate_Click(sender As Object, e As EventArgs) Handles btnUpdate.Click

        If ValidateGrid() Then
            Dim taxItemXRef As New List(Of BlazeXref)

            For Each dr As DataGridViewRow In dgvTaxItemMap.Rows
                If Not dr.IsNewRow Then
                    Dim tix As New BlazeXref
                    If dr.Cells(includeItemIdx).Value = True Then
                        tix.Include = True
                    Else
                        tix.Include = False
                    End If

                    ' CBool sets the final Include value from the checkbox cell.
                    tix.Include = CBool(dr.Cells(includeItemIdx).Value)
                    tix.BlazeValue = dr.Cells(blazeTaxItemIdx).Value.ToString.Trim
                    ' QBListID holds the combo's ValueMember, which is the QB item Id, or an empty
                    ' string for the placeholder.
                    tix.QBListID = dr.Cells(qbTaxItemIdx).Value.ToString
                    taxItemXRef.Add(tix)
                End If
            Next

            ' The sort ignores case, so rows state, City and AL Excise are saved as AL Excise,
            ' City, state.
            If taxItemXRef.Count > 1 Then taxItemXRef.Sort(Function(x, y) x.BlazeValue.ToUpper.CompareTo(y.BlazeValue.ToUpper))

            parentAppSettings.currentEntity.TaxItemXref = taxItemXRef

            Me.Close()
        End If

    End Sub

    Private Sub btnExit_Click(sender As Object, e As EventArgs) Handles btnExit.Click

        Me.Close()

    End Sub

    Private Sub TaxItemMap_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed

        If blazeDataSource IsNot Nothing Then
        End If

    End Sub

    ''' <summary>
    ''' Builds the grid columns and binds the QB combo column before any data rows exist.
    ''' </summary>
    Private Sub SetupTaxItemMapXrefGrid()

        Dim newEntryTaxItem As New Intuit.Ipp.Data.Item
        newEntryTaxItem.Id = ""
        newEntryTaxItem.FullyQualifiedName = "<Not Selected>"

        ' The placeholder Id "" gives blank cells a value that exists in the combo list, so it is
        ' added unless the list has it already. This sorts and inserts into the list held by
        ' parentAppSettings itself, so other users of qboTaxItemList see the change.
        If Not parentAppSettings.qboTaxItemList.Exists(Function(x) x.Id = "") Then
            parentAppSettings.qboTaxItemList.Sort(Function(x, y) x.FullyQualifiedName.CompareTo(y.FullyQualifiedName))
            parentAppSettings.qboTaxItemList.Insert(0, newEntryTaxItem)
        End If

        blazeTaxItemXRefList = New List(Of BlazeXref)

        dgvTaxItemMap.AllowUserToAddRows = True
        dgvTaxItemMap.AllowUserToDeleteRows = True

        ' Columns go in at positions 0 to 2, and the strings passed here are then used to look the
        ' columns up by name.
        CommonMethod.InsertGridCheckboxColumn(dgvTaxItemMap, 0, "Include", "Include",
                                              False, True, 10, "Cell", "", True)
        CommonMethod.InsertGridTextColumn(dgvTaxItemMap, 1, "Blaze Tax", "BlazeTax",
                                          False, True, 200, "Fill", "", True, "")
        CommonMethod.InsertGridComboBoxColumn(dgvTaxItemMap, 2, "QB Tax Item", "QBTaxItem",
                                              False, True, 30, "Fill", "", False)

        includeItemIdx = dgvTaxItemMap.Columns.IndexOf(dgvTaxItemMap.Columns("Include"))
        blazeTaxItemIdx = dgvTaxItemMap.Columns.IndexOf(dgvTaxItemMap.Columns("Blaze Tax"))
        qbTaxItemIdx = dgvTaxItemMap.Columns.IndexOf(dgvTaxItemMap.Columns("QB Tax Item"))

        Dim cboQBTaxItem As DataGridViewComboBoxColumn
        cboQBTaxItem = DirectCast(dgvTaxItemMap.Columns(qbTaxItemIdx), DataGridViewComboBoxColumn)
        ' Cells store the item Id and show FullyQualifiedName, so both saved QBListID values and
        ' the '' placeholder resolve through this list.
        cboQBTaxItem.DisplayMember = "FullyQualifiedName"
        cboQBTaxItem.ValueMember = "Id"
        cboQBTaxItem.DataSource = parentAppSettings.qboTaxItemList

        initializing = True
        If blazeTaxItemXRefList IsNot Nothing AndAlso blazeTaxItemXRefList.Count > 0 Then
            For Each tix As BlazeXref In blazeTaxItemXRefList
                Dim gRowIdx As Integer = dgvTaxItemMap.Rows.Add()
                dgvTaxItemMap.Rows(gRowIdx).Cells(blazeTaxItemIdx).Value = tix.BlazeValue
                If String.IsNullOrEmpty(tix.QBListID) Then
                    dgvTaxItemMap.Rows(gRowIdx).Cells(qbTaxItemIdx).Value = newEntryTaxItem.Id
                Else
                    Dim qbItems = parentAppSettings.qboTaxItemList.Where(Function(q) q.Id = tix.QBListID)
                    ' A saved Id is kept only when exactly one list item has it. Otherwise the row
                    ' falls back to the placeholder.
                    If qbItems.Count = 1 Then
                        dgvTaxItemMap.Rows(gRowIdx).Cells(qbTaxItemIdx).Value = qbItems.Single.Id
                    Else
                        dgvTaxItemMap.Rows(gRowIdx).Cells(qbTaxItemIdx).Value = newEntryTaxItem.Id
                    End If
                End If
            Next
        Else
            ' With user row-adding switched on, row 0 is the grid's new row. Giving it '' makes it
            ' show the placeholder.
            dgvTaxItemMap.Rows(0).Cells(qbTaxItemIdx).Value = newEntryTaxItem.Id
        End If

        initializing = False

        dgvTaxItemMap.ClearSelection()

    End Sub

    ''' <summary>
    ''' Copies each saved cross-reference into a row unchanged. A QBListID that is not in the combo
    ''' list raises DataError when the cell is shown.
    ''' </summary>
    Private Sub LoadCurrentItems()
        If parentAppSettings.currentEntity.TaxItemXref IsNot Nothing AndAlso parentAppSettings.currentEntity.TaxItemXref.Count > 0 Then
            initializing = True
            For Each tix As BlazeXref In parentAppSettings.currentEntity.TaxItemXref
                Dim gRowIdx As Integer = dgvTaxItemMap.Rows.Add()
                If tix.Include Then
                    dgvTaxItemMap.Rows(gRowIdx).Cells(includeItemIdx).Value = True
                Else
                    dgvTaxItemMap.Rows(gRowIdx).Cells(includeItemIdx).Value = False
                End If
                dgvTaxItemMap.Rows(gRowIdx).Cells(blazeTaxItemIdx).Value = tix.BlazeValue
                dgvTaxItemMap.Rows(gRowIdx).Cells(qbTaxItemIdx).Value = tix.QBListID
            Next
            initializing = False
        End If
    End Sub

    ''' <summary>
    ''' A fresh new row gets '' so its combo starts on '&lt;Not Selected&gt;' instead of having no
    ''' value.
    ''' </summary>
    Private Sub dgvTaxItemMap_RowEnter(sender As Object, e As DataGridViewCellEventArgs) Handles dgvTaxItemMap.RowEnter
        If Not initializing Then
            If dgvTaxItemMap.Rows(e.RowIndex).IsNewRow Then
                dgvTaxItemMap.Rows(e.RowIndex).Cells(qbTaxItemIdx).Value = ""
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs as focus leaves a row. A blank or duplicate Blaze Tax cancels the move and reopens that
    ''' cell for editing.
    ''' </summary>
    Private Sub dgvTaxItemMap_RowValidating(sender As Object, e As DataGridViewCellCancelEventArgs) Handles dgvTaxItemMap.RowValidating
        If Not initializing Then
            If Not dgvTaxItemMap.Rows(e.RowIndex).IsNewRow Then
                Dim taxItem As String = dgvTaxItemMap.Rows(e.RowIndex).Cells(blazeTaxItemIdx).FormattedValue.ToString.Trim.ToUpper
                Dim qbTaxItem As String = ""
                If dgvTaxItemMap.Rows(e.RowIndex).Cells(qbTaxItemIdx).Value IsNot Nothing Then
                    qbTaxItem = dgvTaxItemMap.Rows(e.RowIndex).Cells(qbTaxItemIdx).Value.ToString.Trim.ToUpper
                End If

                If String.IsNullOrEmpty(taxItem) Then
                    MessageBox.Show("The blaze Tax cannot be blank")
                    dgvTaxItemMap.CurrentCell = dgvTaxItemMap.Rows(e.RowIndex).Cells(blazeTaxItemIdx)
                    dgvTaxItemMap.BeginEdit(True)
                    e.Cancel = True
                Else
                    ' rowIdx tracks the For Each position so the row being validated is not
                    ' compared with itself. There is no Exit For, so each matching row shows its
                    ' own message.
                    Dim rowIdx As Integer = 0
                    For Each dr As DataGridViewRow In dgvTaxItemMap.Rows
                        If Not dr.IsNewRow And e.RowIndex <> rowIdx Then
                            If dr.Cells(blazeTaxItemIdx).FormattedValue.ToString.Trim.ToUpper = taxItem Then
                                MessageBox.Show("The Blaze Tax '" & dr.Cells(blazeTaxItemIdx).FormattedValue.ToString.Trim & "' is already in the cross reference table.")
                                dgvTaxItemMap.CurrentCell = dgvTaxItemMap.Rows(e.RowIndex).Cells(blazeTaxItemIdx)
                                dgvTaxItemMap.BeginEdit(True)
                                e.Cancel = True
                            End If
                        End If
                        rowIdx = rowIdx + 1
                    Next dr
                End If
            End If
        End If
    End Sub

    Private Sub dgvTaxItemMap_RowValidated(sender As Object, e As DataGridViewCellEventArgs) Handles dgvTaxItemMap.RowValidated
        If Not initializing Then
            Dim taxItemXRef As New List(Of BlazeXref)

            For Each dr As DataGridViewRow In dgvTaxItemMap.Rows
                If Not dr.IsNewRow Then
                    Dim tix As New BlazeXref
                    tix.BlazeValue = dr.Cells(blazeTaxItemIdx).Value.ToString.Trim
                    tix.QBListID = dr.Cells(qbTaxItemIdx).Value.ToString
                    taxItemXRef.Add(tix)
                End If
            Next

            If taxItemXRef.Count > 1 Then taxItemXRef.Sort(Function(x, y) x.BlazeValue.ToUpper.CompareTo(y.BlazeValue.ToUpper))
        End If
    End Sub

    ''' <summary>
    ''' A blank or duplicate tax name fails validation. A blank QB item only raises a Yes/No
    ''' warning, and Yes still saves. A blank tax name ends the scan; a blank QB item does not, so
    ''' later rows are still checked.
    ''' </summary>
    Private Function ValidateGrid() As Boolean

        Dim gridValid As Boolean = True
        Dim allItemsSelected As Boolean = True

        ' Stops at the first row with a blank or duplicate tax name and leaves that cell in edit
        ' mode. A blank QB item only clears allItemsSelected.
        For gIdx = 0 To dgvTaxItemMap.Rows.Count - 1
            Dim dRow As DataGridViewRow = dgvTaxItemMap.Rows(gIdx)
            If Not dRow.IsNewRow Then
                Dim taxItem As String = dRow.Cells(blazeTaxItemIdx).FormattedValue.ToString.Trim.ToUpper
                Dim qbTaxItem As String = ""
                If dRow.Cells(qbTaxItemIdx).Value IsNot Nothing Then
                    qbTaxItem = dRow.Cells(qbTaxItemIdx).Value.ToString.Trim.ToUpper
                End If
                If String.IsNullOrEmpty(taxItem) Or String.IsNullOrEmpty(qbTaxItem) Then
                    If String.IsNullOrEmpty(taxItem) Then
                        MessageBox.Show("The Blaze Tax Item cannot be blank")
                        dgvTaxItemMap.CurrentCell = dgvTaxItemMap.Rows(gIdx).Cells(blazeTaxItemIdx)
                        dgvTaxItemMap.BeginEdit(True)
                        gridValid = False
                    Else
                        allItemsSelected = False
                    End If
                End If
                If gridValid Then
                    Dim rowIdx As Integer = 0
                    For Each dr As DataGridViewRow In dgvTaxItemMap.Rows
                        ' Compares row gIdx with every other non-new row. For rows City and '
                        ' city', the check at gIdx 0 finds row 1 and fails.
                        If Not dr.IsNewRow And gIdx <> rowIdx Then
                            If dr.Cells(blazeTaxItemIdx).FormattedValue.ToString.Trim.ToUpper = taxItem Then
                                MessageBox.Show("The blaze Tax '" & dr.Cells(blazeTaxItemIdx).FormattedValue.ToString.Trim & "' is already in the cross reference table.")
                                gridValid = False
                                dgvTaxItemMap.CurrentCell = dgvTaxItemMap.Rows(gIdx).Cells(blazeTaxItemIdx)
                                dgvTaxItemMap.BeginEdit(True)
                                Exit For
                            End If
                        End If
                        rowIdx = rowIdx + 1
                    Next dr
                End If
                If Not gridValid Then Exit For
            End If
        Next

        ' The prompt runs even after a failure. It can only turn a True result into False, never
        ' the reverse.
        If Not allItemsSelected Then
            If MessageBox.Show("Not all items have a QB Tax Item Selected" & vbLf & vbLf & _
                               "Are all entries correct?", "Entry Warning", MessageBoxButtons.YesNo, _
                               MessageBoxIcon.Exclamation) = System.Windows.Forms.DialogResult.No Then
                gridValid = False
            End If
        End If

        Return gridValid

    End Function

    ''' <summary>
    ''' Fires when a cell value cannot be shown, for example a QBListID missing from qboTaxItemList.
    ''' Setting '' maps the cell to the placeholder Id, which the list always contains.
    ''' </summary>
    Private Sub dgvTaxItemMap_DataError(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles dgvTaxItemMap.DataError
        'ignore data error or value will be set to null
        dgvTaxItemMap.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = ""
    End Sub
#End Region

End Class
