' A dialog that maps Blaze product category names to QuickBooks Online inventory asset account Ids
' in a two-column grid, keeping the result in parentAppSettings.currentEntity.InvAssetProductXref.
' LoadSettings must be called first: it stores the settings, builds the columns and combo source,
' then fills rows from the saved cross reference. Refresh adds rows for active Blaze categories
' not yet in the grid. Each committed row is checked for a chosen account and a unique name, and
' then the saved list is rebuilt from the grid. Update checks every row, saves a sorted list and
' closes the form.
Imports BlazeAPIHelper

Public Class InvAssetAcctMap

    ''' <summary>
    ''' Shared settings object, whose lists and current entity are read and replaced in place; it is
    ''' Nothing until LoadSettings runs.
    ''' </summary>
    Private parentAppSettings As AppSettingsTree
    Private BlazeInvAssetProductXRefList As List(Of AppClassHelper.InvAssetProductXref)
    ''' <summary>
    ''' Column positions found by header name during setup; every handler below indexes cells
    ''' through these two fields.
    ''' </summary>
    Private BlazeProductIdx As Integer
    Private qbInventoryAssetIdx As Integer
    ''' <summary>
    ''' Set while rows are filled by code, so the RowEnter, RowValidating and RowValidated handlers
    ''' do nothing during those writes.
    ''' </summary>
    Private initializing As Boolean

    Friend Sub LoadSettings(appSettings As AppSettingsTree)

        parentAppSettings = appSettings

        ' Order matters: LoadCurrentItems writes cells by the column indexes that
        ' SetupProductMapXrefGrid resolves.
        SetupProductMapXrefGrid()
        LoadCurrentItems()

    End Sub

    Private Sub btnRefresh_Click(sender As Object, e As EventArgs) Handles btnRefresh.Click

        Try
            ' The call returns categories for the current entity's shop, and the rows built below
            ' come only from this result.
            Dim blazeProductCategories As BlazeAPI.APIProductCategories.ProductCategory = BlazeAPI.APIProductCategories.GetProductCategories("YOUR_BLAZE_API_KEY", parentAppSettings.currentEntity.ShopKey)

            ' List of Blaze product categories
            Dim blazeProductCategoryList As New List(Of String)

            ' Go through all active Blaze product categories and get list
            If blazeProductCategories IsNot Nothing AndAlso blazeProductCategories.values.Count > 0 Then

                For Each productCategory As BlazeAPI.APIProductCategories.Value In blazeProductCategories.values
                    ' Inactive categories are skipped, so if none are active the list stays empty
                    ' and no rows are added.
                    If productCategory.active = True Then
                        blazeProductCategoryList.Add(productCategory.name)
                    End If
                Next
            Else
                MessageBox.Show("Blaze Product Categories not setup")
                Exit Sub
            End If

            ' Check for the Blaze products
            Dim productFound As Boolean

            If blazeProductCategoryList.Count > 0 Then
                For Each product As String In blazeProductCategoryList
                    Dim prodName As String = ""
                    prodName = product
                    productFound = False
                    ' CheckGridForItem starts from the False passed in and returns True once a row
                    ' matches; only names with no match become new rows.
                    productFound = CheckGridForItem(productFound, prodName)
                    If productFound = False Then AddItemtoGrid(prodName)

                Next
            End If

        Catch ex As Exception
            ' Any failure during the fetch or the row additions ends up here, and the rows added
            ' before it stay in the grid.
            MessageBox.Show("Error getting list Blaze Product Types:" & ControlChars.Lf & ControlChars.Lf & ex.Message)
        End Try

    End Sub

    Private Sub btnExit_Click(sender As Object, e As EventArgs) Handles btnExit.Click

        Close()

    End Sub

    Private Sub SetupProductMapXrefGrid()

        ' 0 - Blaze Product type
        ' 1 - QB Inventory Asset account

        Dim itemNotSelected As New Intuit.Ipp.Data.Item
        itemNotSelected.Id = ""
        itemNotSelected.FullyQualifiedName = "<Not Selected>"

        Dim accountNotSelected As New Intuit.Ipp.Data.Account
        accountNotSelected.Id = ""
        accountNotSelected.FullyQualifiedName = "<Not Selected>"

        ' Sorting happens before the insert so the placeholder stays at index 0. A list with
        ' exactly one entry, or that already has the placeholder, is neither sorted nor given one.
        If parentAppSettings.qboNonInventoryItemList.Count <> 1 AndAlso Not parentAppSettings.qboNonInventoryItemList.Exists(Function(x) x.Id = "") Then
            parentAppSettings.qboNonInventoryItemList.Sort(Function(x, y) x.FullyQualifiedName.CompareTo(y.FullyQualifiedName))
            parentAppSettings.qboNonInventoryItemList.Insert(0, itemNotSelected)
        End If

        If parentAppSettings.qboInvAssetAccountList.Count <> 1 AndAlso Not parentAppSettings.qboInvAssetAccountList.Exists(Function(x) x.Id = "") Then
            parentAppSettings.qboInvAssetAccountList.Sort(Function(x, y) x.FullyQualifiedName.CompareTo(y.FullyQualifiedName))
            parentAppSettings.qboInvAssetAccountList.Insert(0, accountNotSelected)
        End If

        BlazeInvAssetProductXRefList = New List(Of AppClassHelper.InvAssetProductXref)

        With dgvInvAssetMap

            .AllowUserToDeleteRows = True

            Dim col As Integer = 0

            CommonMethod.InsertGridTextColumn(dgvInvAssetMap, col, "Blaze Product Type",
                                              "BlazeProductType", False, True, 150, "Cell", "", True, "")
            col += 1

            CommonMethod.InsertGridComboBoxColumn(dgvInvAssetMap, col, "QB Inventory Asset",
                                                  "QBInventoryAsset", False, True, 30, "Fill", "", False)
            col += 1

            BlazeProductIdx = .Columns.IndexOf(.Columns("Blaze Product Type"))
            qbInventoryAssetIdx = .Columns.IndexOf(.Columns("QB Inventory Asset"))

            ' The cell value is the account Id and the text shown is its full name, so a value of
            ' "" shows the placeholder when the list holds it.
            With CType(.Columns(qbInventoryAssetIdx), DataGridViewComboBoxColumn)
                .DisplayMember = "FullyQualifiedName"
                .ValueMember = "Id"
                .DataSource = parentAppSettings.qboInvAssetAccountList
            End With

            ' Marks the following cell writes as code-driven so the row handlers skip them.
            initializing = True

            If BlazeInvAssetProductXRefList IsNot Nothing AndAlso BlazeInvAssetProductXRefList.Count > 0 Then

                For Each mapItem As AppClassHelper.InvAssetProductXref In BlazeInvAssetProductXRefList

                    Dim rowIdx As Integer = dgvInvAssetMap.Rows.Add()

                    dgvInvAssetMap.Rows(rowIdx).Cells(BlazeProductIdx).Value = mapItem.BlazeValue

                    If String.IsNullOrEmpty(mapItem.QbInventoryAssetListID) Then
                        dgvInvAssetMap.Rows(rowIdx).Cells(qbInventoryAssetIdx).Value = accountNotSelected.Id
                    Else
                        ' Try to find account
                        Dim matchedAccount = From a In parentAppSettings.qboInvAssetAccountList
                             Where a.Id = mapItem.QbInventoryAssetListID

                        If matchedAccount.Count = 1 Then
                            dgvInvAssetMap.Rows(rowIdx).Cells(qbInventoryAssetIdx).Value = matchedAccount.Single.Id
                        Else
                            dgvInvAssetMap.Rows(rowIdx).Cells(qbInventoryAssetIdx).Value = accountNotSelected.Id
                        End If
                    End If
                Next
            Else
                If dgvInvAssetMap.Rows.Count > 0 Then
                    dgvInvAssetMap.Rows(0).Cells(qbInventoryAssetIdx).Value = accountNotSelected.Id
                End If
            End If

            initializing = False

            'Now setup event handler
            AddHandler .EditingControlShowing, AddressOf dgvInvAssetMap_EditingControlShowing

        End With

        ' Clear selection
        dgvInvAssetMap.ClearSelection()

    End Sub

    Private Sub dgvInvAssetMap_EditingControlShowing(sender As Object, e As DataGridViewEditingControlShowingEventArgs)

        If TypeOf e.Control Is ComboBox Then

            Dim cmbo As ComboBox = TryCast(e.Control, ComboBox)

            If Not cmbo Is Nothing Then
                e.CellStyle.Font = New Font(Control.DefaultFont, FontStyle.Regular)
            End If

            ' Owner drawing is what makes the combo raise DrawItem, which draws the item text and
            ' drives the tooltip below.
            cmbo.DrawMode = DrawMode.OwnerDrawFixed

            ' The grid reuses its editing combo, so the handlers are removed before they are added.
            RemoveHandler cmbo.DrawItem, AddressOf Cb_DrawItem
            AddHandler cmbo.DrawItem, AddressOf Cb_DrawItem

            RemoveHandler cmbo.DropDownClosed, AddressOf Cb_DropDownClosed
            AddHandler cmbo.DropDownClosed, AddressOf Cb_DropDownClosed

        End If

    End Sub

    Private Sub Cb_DrawItem(ByVal sender As System.Object,
                             ByVal e As System.Windows.Forms.DrawItemEventArgs)

        ' An index of -1 is raised when there is no item to draw, so nothing is drawn then.
        If e.Index >= 0 Then
            Dim cb As ComboBox = TryCast(sender, ComboBox)
            Dim Item As Object = cb.Items(e.Index)
            Dim txt As String = cb.GetItemText(Item)
            Dim tText As String = ""

            ' Item is typed Object, so Name and FullyQualifiedName are looked up by late binding
            ' at run time, picked by the item's type name.
            If Item.GetType().UnderlyingSystemType.Name = "PaymentMethod" Then
                tText = Item.Name
            ElseIf Item.GetType().UnderlyingSystemType.Name = "Account" Then
                tText = Item.FullyQualifiedName
            ElseIf Item.GetType().UnderlyingSystemType.Name = "Item" Then
                tText = Item.FullyQualifiedName
            Else
                tText = "List Type not defined"
            End If

            e.DrawBackground()
            Using br = New SolidBrush(e.ForeColor)
                e.Graphics.DrawString(txt, e.Font, br, e.Bounds)
            End Using

            ' The tooltip shows the full text only for the focused item while the list is open,
            ' and it hides after 2000 ms.
            If ((e.State And DrawItemState.Focus) = DrawItemState.Focus AndAlso cb.DroppedDown) Then
                Me.ToolTip1.Show(tText, cb, 2000)
            End If

            e.DrawFocusRectangle()
        End If

    End Sub

    Private Sub Cb_DropDownClosed(ByVal sender As Object,
                                   ByVal e As System.EventArgs)
        Dim cb As ComboBox = TryCast(sender, ComboBox)
        ' Hides any tooltip left showing when the list closes.
        Me.ToolTip1.Hide(cb)

    End Sub

    Private Sub LoadCurrentItems()

        ' With no saved mappings the grid starts empty apart from any new row.
        If parentAppSettings.currentEntity.InvAssetProductXref IsNot Nothing AndAlso parentAppSettings.currentEntity.InvAssetProductXref.Count > 0 Then

            initializing = True

            For Each mapItem As AppClassHelper.InvAssetProductXref In parentAppSettings.currentEntity.InvAssetProductXref

                Dim rowIdx As Integer = dgvInvAssetMap.Rows.Add()

                dgvInvAssetMap.Rows(rowIdx).Cells(BlazeProductIdx).Value = mapItem.BlazeValue
                ' The saved Id is written as it is; if the combo source has no such Id, the grid
                ' raises DataError, and that handler clears the cell to "".
                dgvInvAssetMap.Rows(rowIdx).Cells(qbInventoryAssetIdx).Value = mapItem.QbInventoryAssetListID

            Next

            initializing = False
        End If

    End Sub

    Private Sub dgvProductMap_RowEnter(sender As Object, e As DataGridViewCellEventArgs) Handles dgvInvAssetMap.RowEnter

        If initializing Then Exit Sub

        ' A new row starts with an account of "", which shows as "<Not Selected>" when the list
        ' holds the placeholder.
        If dgvInvAssetMap.Rows(e.RowIndex).IsNewRow Then
            dgvInvAssetMap.Rows(e.RowIndex).Cells(qbInventoryAssetIdx).Value = ""
        End If

    End Sub

    Private Sub dgvProductMap_RowValidating(sender As Object, e As DataGridViewCellCancelEventArgs) Handles dgvInvAssetMap.RowValidating

        If initializing Then Exit Sub

        If Not dgvInvAssetMap.Rows(e.RowIndex).IsNewRow Then

            ' Names are compared trimmed and upper-cased, so " flower " and "Flower" both become
            ' "FLOWER" and count as duplicates.
            Dim curBlazeProduct As String = dgvInvAssetMap.Rows(e.RowIndex).Cells(BlazeProductIdx).FormattedValue.ToString.Trim.ToUpper

            ' The check is on the shown text, so a placeholder choice or a cleared Id both fail
            ' here.
            If dgvInvAssetMap.Rows(e.RowIndex).Cells(qbInventoryAssetIdx).FormattedValue = "<Not Selected>" Then

                MessageBox.Show("QuickBooks Inventory Asset must be selected")
                ' Cancelling keeps the user on this row until the account is chosen.
                e.Cancel = True

                ' Reset top current cell incase next validation fails
                dgvInvAssetMap.CurrentCell = dgvInvAssetMap.Rows(e.RowIndex).Cells(qbInventoryAssetIdx)
                dgvInvAssetMap.BeginEdit(True)

            End If

            ' Check for duplicate
            Dim rowIdx As Integer = 0
            ' rowIdx follows the loop position so that the row being validated is not compared
            ' with itself.
            For Each prodRow As DataGridViewRow In dgvInvAssetMap.Rows
                If prodRow.IsNewRow = False And rowIdx <> e.RowIndex Then
                    If prodRow.Cells(BlazeProductIdx).FormattedValue.ToString.Trim.ToUpper = curBlazeProduct Then
                        MessageBox.Show("The Blaze Product '" & prodRow.Cells(BlazeProductIdx).FormattedValue.ToString.Trim & "' is already in the cross reference table.")
                        dgvInvAssetMap.CurrentCell = dgvInvAssetMap.Rows(e.RowIndex).Cells(BlazeProductIdx)
                        dgvInvAssetMap.BeginEdit(True)
                        e.Cancel = True
                    End If
                End If
                rowIdx += 1
            Next

        End If

    End Sub

    Private Sub dgvProductMap_RowValidated(sender As Object, e As DataGridViewCellEventArgs) Handles dgvInvAssetMap.RowValidated

        If initializing Then Exit Sub

        ' The whole list is rebuilt from the grid after each committed row, so the settings match
        ' the grid even when Update is never pressed.
        Dim ProductXrefs As New List(Of AppClassHelper.InvAssetProductXref)

        For Each prodRow As DataGridViewRow In dgvInvAssetMap.Rows

            If prodRow.IsNewRow = False Then

                Dim prodXref As New AppClassHelper.InvAssetProductXref

                ' Convert.ToString gives "" for an empty cell, so a row with no value still makes
                ' an entry.
                prodXref.BlazeValue = Convert.ToString(prodRow.Cells(BlazeProductIdx).Value).Trim
                prodXref.QbInventoryAssetListID = Convert.ToString(prodRow.Cells(qbInventoryAssetIdx).Value)

                ProductXrefs.Add(prodXref)
            End If

        Next

        If ProductXrefs.Count > 1 Then
            ' Sorting ignores case through ToUpper, so "apple" and "Banana" sort as APPLE before
            ' BANANA.
            ProductXrefs.Sort(Function(x, y) x.BlazeValue.ToUpper.CompareTo(y.BlazeValue.ToUpper))
        End If

        parentAppSettings.currentEntity.InvAssetProductXref = ProductXrefs


    End Sub
    ''' <summary>
    ''' Returns True only when every non-new row has an account and a unique name; it stops at the
    ''' first failing row, shows one message and puts that cell in edit mode.
    ''' </summary>
    Private Function ValidateGrid() As Boolean

        ValidateGrid = True

        For rowIdx As Integer = 0 To dgvInvAssetMap.Rows.Count - 1

            Dim prodRow As DataGridViewRow = dgvInvAssetMap.Rows(rowIdx)

            If prodRow.IsNewRow = False Then

                Dim curBlazeProduct As String = prodRow.Cells(BlazeProductIdx).FormattedValue.ToString.Trim.ToUpper

                If dgvInvAssetMap.Rows(rowIdx).Cells(qbInventoryAssetIdx).FormattedValue = "<Not Selected>" Then
                    MessageBox.Show("QuickBooks Inventory Asset account must be selected")
                    ValidateGrid = False

                    If dgvInvAssetMap.Rows(rowIdx).Cells(qbInventoryAssetIdx).FormattedValue = "<Not Selected>" Then
                        dgvInvAssetMap.CurrentCell = dgvInvAssetMap.Rows(rowIdx).Cells(qbInventoryAssetIdx)
                        dgvInvAssetMap.BeginEdit(True)
                    End If
                End If

                ' Check for duplicate
                Dim checkRowIdx As Integer = 0
                For Each checkProdRow As DataGridViewRow In dgvInvAssetMap.Rows
                    ' Compares this row's name with every other non-new row; the first match ends
                    ' the inner loop, and the check below then ends the outer one.
                    If checkProdRow.IsNewRow = False And rowIdx <> checkRowIdx Then
                        If checkProdRow.Cells(BlazeProductIdx).FormattedValue.ToString.Trim.ToUpper = curBlazeProduct Then
                            MessageBox.Show("The Blaze Product '" & checkProdRow.Cells(BlazeProductIdx).FormattedValue.ToString.Trim & "' is already in the cross reference table.")
                            ValidateGrid = False

                            dgvInvAssetMap.CurrentCell = dgvInvAssetMap.Rows(rowIdx).Cells(BlazeProductIdx)
                            dgvInvAssetMap.BeginEdit(True)

                            Exit For
                        End If
                    End If
                    checkRowIdx += 1
                Next

                If ValidateGrid = False Then
                    Exit For
                End If
            End If
        Next

    End Function

    Private Sub dgvProductMap_RowsRemoved(sender As Object, e As DataGridViewRowsRemovedEventArgs) Handles dgvInvAssetMap.RowsRemoved

        ' The form shrinks by 22 pixels for each removal event while at least one row remains.
        If dgvInvAssetMap.Rows.Count >= 1 Then
            Me.Height = Me.Height - 22
        End If

    End Sub

    Private Sub dgvProductMap_RowsAdded(sender As Object, e As DataGridViewRowsAddedEventArgs) Handles dgvInvAssetMap.RowsAdded

        ' The form grows by 22 pixels for each add event once the grid holds more than one row, so
        ' the first row does not change the height.
        If dgvInvAssetMap.Rows.Count > 1 Then
            Me.Height = Me.Height + 22
        End If

    End Sub

    Private Function CheckGridForItem(itemFound As Boolean, product As String) As Boolean

        For Each prodRow As DataGridViewRow In dgvInvAssetMap.Rows

            If prodRow.IsNewRow = False Then

                ' A match is trimmed and ignores case, the same rule the validation handlers use.
                If product.Trim.ToUpper = prodRow.Cells(BlazeProductIdx).Value.ToString.Trim.ToUpper Then
                    itemFound = True
                    Exit For
                End If

            End If

        Next

        Return itemFound

    End Function

    Private Sub AddItemtoGrid(product As String)

        ' Guarded so the row handlers do not validate the half-filled row while it is written.
        initializing = True

        ' Add row

        Dim rowIdx As Integer = dgvInvAssetMap.Rows.Add()

        dgvInvAssetMap.Rows(rowIdx).Cells(BlazeProductIdx).Value = product
        ' "" is the placeholder Id, so a new category row shows "<Not Selected>" until an account
        ' is picked.
        dgvInvAssetMap.Rows(rowIdx).Cells(qbInventoryAssetIdx).Value = ""

        initializing = False

    End Sub

    Private Sub btnUpdate_Click(sender As Object, e As EventArgs) Handles btnUpdate.Click

        ' Validate grid
        If ValidateGrid() = True Then
            Dim AssetProductXrefs As New List(Of AppClassHelper.InvAssetProductXref)

            For Each prodrow As DataGridViewRow In dgvInvAssetMap.Rows

                If prodrow.IsNewRow = False Then

                    Dim prodXref As New AppClassHelper.InvAssetProductXref

                    prodXref.BlazeValue = prodrow.Cells(BlazeProductIdx).Value.ToString.Trim
                    prodXref.QbInventoryAssetListID = prodrow.Cells(qbInventoryAssetIdx).Value.ToString

                    AssetProductXrefs.Add(prodXref)

                End If

            Next

            ' Saved in the same upper-cased order as RowValidated writes, so both paths store the
            ' list alike.
            If AssetProductXrefs.Count > 1 Then
                AssetProductXrefs.Sort(Function(x, y) x.BlazeValue.ToUpper.CompareTo(y.BlazeValue.ToUpper))
            End If

            parentAppSettings.currentEntity.InvAssetProductXref = AssetProductXrefs

            Me.Close()

        End If

    End Sub

    Private Sub dgvInvAssetMap_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles dgvInvAssetMap.DataError

        ' A cell value the grid cannot show, such as an Id missing from the combo's list, is
        ' replaced with "", which then shows as the placeholder.
        dgvInvAssetMap.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = ""

    End Sub

End Class
