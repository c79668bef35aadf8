' Lets the user map Blaze product categories to a QuickBooks Online item and cost-of-goods-sold
' account, keeping the result as the current entity's ProductXref list. LoadSettings must run
' first: it stores the settings tree, builds the three grid columns, binds the two combo columns
' to the settings' QuickBooks lists, then fills rows from the saved cross reference. Refresh pulls
' active categories from Blaze and adds any names not yet in the grid, with adult, medical and
' third-party suffixes when the entity is set up for them. RowValidated and Update rebuild a
' sorted ProductXref list from the grid and assign it to the entity. The initializing flag keeps
' the row handlers quiet while code, not the user, fills the grid.
Imports AppClassHelper
Imports BlazeAPIHelper
Imports QBOnlineHelper
Imports Intuit.Ipp.Data

Public Class ProductItemMap

    ''' <summary>
    ''' Set by LoadSettings and read by nearly every handler for currentEntity and the QuickBooks
    ''' lists, so LoadSettings must run before the user can touch the grid.
    ''' </summary>
    Private parentAppSettings As AppSettingsTree
    ''' <summary>
    ''' Reset to an empty list in SetupProductMapXrefGrid; btnUpdate_Click and
    ''' dgvProductMap_RowValidated each declare a local list of the same name and assign that to the
    ''' entity instead of this field.
    ''' </summary>
    Private BlazeProductXRefList As List(Of ProductXref)
    ''' <summary>
    ''' Column positions are looked up by name once the columns exist, and every cell read or write
    ''' goes through these three fields, so they hold real values only after SetupProductMapXrefGrid
    ''' has run.
    ''' </summary>
    Private BlazeProductIdx As Integer
    Private qbItemIdx As Integer
    Private qbCostOfGoodsSoldIdx As Integer

    ''' <summary>
    ''' True while code adds or fills rows; RowEnter, RowValidating and RowValidated all check it
    ''' and do nothing while it is set.
    ''' </summary>
    Private initializing As Boolean

    ''' <summary>
    ''' The order matters: the columns, their indexes and the bound lists must exist before
    ''' LoadCurrentItems writes saved Ids into the cells.
    ''' </summary>
    Friend Sub LoadSettings(ByVal appSettings As AppSettingsTree)

        parentAppSettings = appSettings

        SetupProductMapXrefGrid()

        LoadCurrentItems()

    End Sub

    Private Sub btnRefresh_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        '----------------------------------------------------------------------------------------------------
        'Purpose: Select Blaze ProductType values to populate the Xref table
        '
        'Parms: From Button Click
        '
        'Returns: N/A
        '----------------------------------------------------------------------------------------------------

        Try
            ' The category list is requested with the current entity's ShopKey, so the result
            ' depends on which entity is selected in the settings tree.
            Dim productCategory As BlazeAPI.APIProductCategories.ProductCategory

            'Does the developer key require one to be passed?
            productCategory = BlazeAPI.APIProductCategories.GetProductCategories("YOUR_BLAZE_DEVELOPER_KEY", parentAppSettings.currentEntity.ShopKey)

            Dim productList As New List(Of String)
            '---------------------------------------------------
            'Take ACtive ProductTypes from Blaze and load list
            '---------------------------------------------------
            If productCategory IsNot Nothing AndAlso productCategory.values.Count > 0 Then
                For Each cat As BlazeAPI.APIProductCategories.Value In productCategory.values
                    If cat.active Then productList.Add(cat.name)
                Next
            Else
                MessageBox.Show("Blaze Product Categories not setup")
                Exit Sub
            End If

            ' Reset to False before each lookup, because CheckGridForItem returns its incoming
            ' value when it finds no match.
            Dim itemFound As Boolean = False

            If productList.Count > 0 Then

                For Each itm As String In productList
                    Dim AdultLoad As String = ""
                    Dim MedLoad As String = ""
                    Dim MedThirdPartyLoad As String = ""
                    '-------------------------------------------------------------------------
                    'For GL account broken out Items, add the Adult,Medical,ThirdParty Items
                    '-------------------------------------------------------------------------
                    If parentAppSettings.currentEntity.BreakoutAdultMedical.GetValueOrDefault Then
                        If parentAppSettings.currentEntity.GroupAdultMedicalBy = "GL Account" Then
                            AdultLoad = itm & " " & parentAppSettings.currentEntity.AdultUseSuffix
                            MedLoad = itm & " " & parentAppSettings.currentEntity.MedUseSuffix
                            If parentAppSettings.currentEntity.GroupMedicalThirdPartyBy = "Standalone" Then
                                MedThirdPartyLoad = itm & " " & parentAppSettings.currentEntity.ThirdpartyUseSuffix
                            End If
                        End If
                    End If

                    ' With no breakout the bare category name becomes the row; with breakout the
                    ' adult-suffixed name takes its place, so the bare name is never added in that
                    ' mode.
                    Dim AdultItemName As String = ""
                    If AdultLoad = "" Then
                        AdultItemName = itm
                    Else
                        AdultItemName = AdultLoad
                    End If
                    '---------------------------------
                    'Load the Adult Use Product Type
                    '---------------------------------
                    itemFound = False
                    ' The lookup trims and ignores case, so a grid row "flower au " already counts
                    ' as "Flower AU" and no second row is added.
                    itemFound = CheckGridForItem(itemFound, AdultItemName)
                    '------------------------------------------------------
                    'Load the item only if it is not already in the Xref
                    '------------------------------------------------------
                    If Not itemFound Then
                        AddItemtoGrid(AdultItemName)
                    End If
                    '--------------------------------------------------
                    'Load the Med Use Product Type if not already done
                    '--------------------------------------------------
                    If MedLoad <> "" Then
                        ' AdultItemName is reused to carry the medical name and then the
                        ' third-party name through the same check-then-add steps.
                        AdultItemName = MedLoad
                        itemFound = False
                        itemFound = CheckGridForItem(itemFound, AdultItemName)
                        If Not itemFound Then
                            AddItemtoGrid(AdultItemName)
                        End If
                    End If
                    '--------------------------------------------------
                    'Load the Med ThirdParty Product Type if not already done
                    '--------------------------------------------------
                    If MedThirdPartyLoad <> "" Then
                        AdultItemName = MedThirdPartyLoad
                        itemFound = False
                        itemFound = CheckGridForItem(itemFound, AdultItemName)
                        If Not itemFound Then
                            AddItemtoGrid(AdultItemName)
                        End If
                    End If

                Next

            End If
        Catch ex As Exception
            ' Any exception, from the Blaze call or from the grid, lands here; rows added before
            ' the failure stay in the grid.
            MessageBox.Show("Error getting list Blaze Product Types:" & vbLf & vbLf & ex.Message)
        End Try


    End Sub

    ''' <summary>
    ''' Scans every row except the new-row placeholder and compares trimmed, upper-cased text. It
    ''' returns True on the first match and otherwise hands back the itemFound value it was given,
    ''' which callers always pass as False.
    ''' </summary>
    Private Function CheckGridForItem(itemFound As Boolean, ByVal product As String) As Boolean

        For Each xRow As DataGridViewRow In dgvProductMap.Rows
            If Not xRow.IsNewRow Then
                If product.Trim.ToUpper = xRow.Cells(BlazeProductIdx).Value.ToString.Trim.ToUpper Then
                    itemFound = True
                    Exit For
                End If
            End If
        Next

        Return itemFound

    End Function

    ''' <summary>
    ''' Sets initializing so the row handlers ignore the insert. Both combo cells get "", which
    ''' equals the Id of the "&lt;Not Selected&gt;" entry, so the new row shows that text until the
    ''' user picks values. Rows.Add also raises RowsAdded, which grows the form.
    ''' </summary>
    Private Sub AddItemtoGrid(ByVal product As String)
        initializing = True

        Dim lastRowIdx As Integer = dgvProductMap.Rows.Add()
        dgvProductMap.Rows(lastRowIdx).Cells(BlazeProductIdx).Value = product
        dgvProductMap.Rows(lastRowIdx).Cells(qbItemIdx).Value = ""
        dgvProductMap.Rows(lastRowIdx).Cells(qbCostOfGoodsSoldIdx).Value = ""

        initializing = False
    End Sub

    ''' <summary>
    ''' Saving happens only when ValidateGrid passes; otherwise the form stays open with focus on
    ''' the first bad cell. The saved list holds the trimmed Blaze name and the two selected Ids
    ''' from each real row.
    ''' </summary>
    Private Sub btnUpdate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnUpdate.Click
        '-------------------------------------------
        'When Updating the dialog, save the list
        '-------------------------------------------
        If ValidateGrid() Then
            Dim BlazeProductXRefList As New List(Of ProductXref)

            For Each xRow As DataGridViewRow In dgvProductMap.Rows
                If Not xRow.IsNewRow Then
                    Dim xref As New ProductXref

                    xref.BlazeValue = xRow.Cells(BlazeProductIdx).Value.ToString.Trim
                    xref.QBItemListID = xRow.Cells(qbItemIdx).Value.ToString
                    xref.QBCostOfGoodsSoldListID = xRow.Cells(qbCostOfGoodsSoldIdx).Value.ToString

                    BlazeProductXRefList.Add(xref)
                End If
            Next
            ' Sorting ignores case, so "edible" is placed before "Flower" because "EDIBLE"
            ' compares below "FLOWER".
            If BlazeProductXRefList.Count > 1 Then
                BlazeProductXRefList.Sort(Function(x, y) x.BlazeValue.ToUpper.CompareTo(y.BlazeValue.ToUpper))
            End If
            ' The new list replaces the entity's ProductXref outright, so rows deleted from the
            ' grid drop out of the saved mapping.
            parentAppSettings.currentEntity.ProductXref = BlazeProductXRefList

            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Closes without building a list here, though every row that passed RowValidated has already
    ''' been written to currentEntity.ProductXref.
    ''' </summary>
    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click

        Me.Close()

    End Sub

    Private Sub SetupProductMapXrefGrid()

        ' Placeholder entries with Id "" so that a cell whose value is "" displays "<Not
        ' Selected>"; the validation code relies on that displayed text.
        Dim selectItemItem As New Item
        selectItemItem.Id = ""
        selectItemItem.FullyQualifiedName = "<Not Selected>"

        Dim selectAssetAccountItem As New Account
        selectAssetAccountItem.Id = ""
        selectAssetAccountItem.FullyQualifiedName = "<Not Selected>"

        ' The "<Not Selected>" entry goes in at index 0 after sorting, so it heads the dropdown. A
        ' list with exactly one entry, or that already has the entry, is neither sorted nor given
        ' it. These lists belong to parentAppSettings, so the change is seen wherever they are used.
        If parentAppSettings.qboNonInventoryItemList.Count <> 1 AndAlso Not parentAppSettings.qboNonInventoryItemList.Exists(Function(x) x.Id = "") Then
            parentAppSettings.qboNonInventoryItemList.Sort(Function(x, y) x.FullyQualifiedName.CompareTo(y.FullyQualifiedName))
            parentAppSettings.qboNonInventoryItemList.Insert(0, selectItemItem)
        End If

        If parentAppSettings.qboInvAssetAccountList.Count <> 1 AndAlso Not parentAppSettings.qboInvAssetAccountList.Exists(Function(x) x.Id = "") Then
            parentAppSettings.qboInvAssetAccountList.Sort(Function(x, y) x.FullyQualifiedName.CompareTo(y.FullyQualifiedName))
            parentAppSettings.qboInvAssetAccountList.Insert(0, selectAssetAccountItem)
        End If

        If parentAppSettings.qboCOGSAccountList.Count <> 1 AndAlso Not parentAppSettings.qboCOGSAccountList.Exists(Function(x) x.Id = "") Then
            parentAppSettings.qboCOGSAccountList.Sort(Function(x, y) x.FullyQualifiedName.CompareTo(y.FullyQualifiedName))
            parentAppSettings.qboCOGSAccountList.Insert(0, selectAssetAccountItem)
        End If

        ' The field is reset here, so the loop below starts from an empty list each time this
        ' method runs.
        BlazeProductXRefList = New List(Of ProductXref)

        dgvProductMap.AllowUserToDeleteRows = True

        ' Insertion position for each new column; each column goes in after the one before it.
        Dim cmbIdx As Integer = 0
        '----------------------------------------------
        'Add Blaze Product Column as a text display
        '----------------------------------------------
        CommonMethod.InsertGridTextColumn(dgvProductMap, cmbIdx, "Blaze Product Type", "BlazeProductType", False, True, 150, "Cell", "", True, "")
        cmbIdx += 1

        CommonMethod.InsertGridComboBoxColumn(dgvProductMap, cmbIdx, "QB Item", "QBItem", False, True, 30, "Fill", "", False)
        cmbIdx += 1
        CommonMethod.InsertGridComboBoxColumn(dgvProductMap, cmbIdx, "QB Cost of Goods Sold", "QBCostofGoodsSold", False, True, 30, "Fill", "", False)
        cmbIdx += 1

        '----------------------------------------
        'Create indexes for later processing
        '----------------------------------------
        BlazeProductIdx = dgvProductMap.Columns.IndexOf(dgvProductMap.Columns.Item("Blaze Product Type"))
        qbItemIdx = dgvProductMap.Columns.IndexOf(dgvProductMap.Columns.Item("QB Item"))
        qbCostOfGoodsSoldIdx = dgvProductMap.Columns.IndexOf(dgvProductMap.Columns.Item("QB Cost of Goods Sold"))


        ' With ValueMember "Id", a combo cell's Value is the QuickBooks Id while FormattedValue is
        ' the FullyQualifiedName text. ProductXref stores the Id, and validation compares the text
        ' with "<Not Selected>".
        CType(dgvProductMap.Columns(qbItemIdx), DataGridViewComboBoxColumn).DisplayMember = "FullyQualifiedName"
        CType(dgvProductMap.Columns(qbItemIdx), DataGridViewComboBoxColumn).ValueMember = "Id"
        CType(dgvProductMap.Columns(qbItemIdx), DataGridViewComboBoxColumn).DataSource = parentAppSettings.qboNonInventoryItemList

        CType(dgvProductMap.Columns(qbCostOfGoodsSoldIdx), DataGridViewComboBoxColumn).DisplayMember = "FullyQualifiedName"
        CType(dgvProductMap.Columns(qbCostOfGoodsSoldIdx), DataGridViewComboBoxColumn).ValueMember = "Id"
        ' The cost-of-goods-sold column binds to qboCOGSAccountList; the sorted inventory asset
        ' list above is not bound to any column here.
        CType(dgvProductMap.Columns(qbCostOfGoodsSoldIdx), DataGridViewComboBoxColumn).DataSource = parentAppSettings.qboCOGSAccountList

        '----------------------------------------
        'Now load the existing ProductXref table
        '----------------------------------------
        initializing = True

        ' Each stored Id is written only when exactly one entry in the bound list has it; an empty
        ' Id, an unknown Id or a repeated Id falls back to "", which shows as "<Not Selected>".
        If BlazeProductXRefList IsNot Nothing AndAlso BlazeProductXRefList.Count > 0 Then
            For Each xRef As ProductXref In BlazeProductXRefList
                Dim lastRowIdx As Integer = dgvProductMap.Rows.Add()
                dgvProductMap.Rows(lastRowIdx).Cells(BlazeProductIdx).Value = xRef.BlazeValue
                If String.IsNullOrEmpty(xRef.QBItemListID) Then
                    dgvProductMap.Rows(lastRowIdx).Cells(qbItemIdx).Value = selectAssetAccountItem.Id
                Else
                    Dim qbResults = parentAppSettings.qboNonInventoryItemList.Where(Function(x) x.Id = xRef.QBItemListID)
                    If qbResults.Count = 1 Then
                        dgvProductMap.Rows(lastRowIdx).Cells(qbItemIdx).Value = qbResults.Single.Id
                    Else
                        dgvProductMap.Rows(lastRowIdx).Cells(qbItemIdx).Value = selectAssetAccountItem.Id
                    End If
                End If
                If String.IsNullOrEmpty(xRef.QBCostOfGoodsSoldListID) Then
                    dgvProductMap.Rows(lastRowIdx).Cells(qbCostOfGoodsSoldIdx).Value = selectAssetAccountItem.Id
                Else
                    Dim qbResults = parentAppSettings.qboCOGSAccountList.Where(Function(x) x.Id = xRef.QBCostOfGoodsSoldListID)
                    If qbResults.Count = 1 Then
                        dgvProductMap.Rows(lastRowIdx).Cells(qbCostOfGoodsSoldIdx).Value = qbResults.Single.Id
                    Else
                        dgvProductMap.Rows(lastRowIdx).Cells(qbCostOfGoodsSoldIdx).Value = selectAssetAccountItem.Id
                    End If
                End If
            Next
        Else
            ' With nothing to load, any row already in the grid, such as the new-row placeholder,
            ' gets "" in both combo cells so it shows "<Not Selected>".
            If dgvProductMap.Rows.Count > 0 Then
                dgvProductMap.Rows(0).Cells(qbItemIdx).Value = selectAssetAccountItem.Id
                dgvProductMap.Rows(0).Cells(qbCostOfGoodsSoldIdx).Value = selectAssetAccountItem.Id
            End If
        End If

        initializing = False

        ' Attached here rather than with Handles, so each call to this method adds the handler
        ' again.
        AddHandler dgvProductMap.EditingControlShowing, AddressOf dgvProductMap_EditingControlShowing

        dgvProductMap.ClearSelection()

    End Sub

    ''' <summary>
    ''' Runs each time a cell editor opens; only combo editors are changed, getting a regular font
    ''' and owner drawing so Cb_DrawItem can add tooltips.
    ''' </summary>
    Private Sub dgvProductMap_EditingControlShowing(ByVal sender As Object, ByVal e As DataGridViewEditingControlShowingEventArgs)
        '----------------------------------------------------------------
        'Setup event handling for the combobox if the QB List is selected
        '----------------------------------------------------------------
        If TypeOf e.Control Is ComboBox Then
            Dim _comboBox As ComboBox = TryCast(e.Control, ComboBox)

            If _comboBox IsNot Nothing Then
                e.CellStyle.Font = New Font(Control.DefaultFont, FontStyle.Regular) ' Set the font style you want here
            End If

            ' In OwnerDrawFixed mode the combo paints no item text itself, so the list would show
            ' blank rows without Cb_DrawItem.
            _comboBox.DrawMode = DrawMode.OwnerDrawFixed
            ' The grid reuses its editing combo, so the handlers are removed before they are added.
            RemoveHandler _comboBox.DrawItem, AddressOf Cb_DrawItem
            RemoveHandler _comboBox.DropDownClosed, AddressOf Cb_DropDownClosed
            AddHandler _comboBox.DrawItem, AddressOf Cb_DrawItem
            AddHandler _comboBox.DropDownClosed, AddressOf Cb_DropDownClosed
        End If
    End Sub

    ''' <summary>
    ''' Draws each dropdown entry using its display text, then shows a tooltip with the full name of
    ''' the focused entry while the list is open, so long names cut off by the column width can
    ''' still be read.
    ''' </summary>
    Private Sub Cb_DrawItem(ByVal sender As Object, ByVal e As DrawItemEventArgs)
        '----------------------------------------------------------------------------------
        'To display Tooltip need to monitor the combobox draw item event to get the object
        '-----------------------------------------------------------------------------------
        If e.Index >= 0 Then
            Dim cb As ComboBox = TryCast(sender, ComboBox)
            ' Items are the bound Intuit objects, not strings, so the tooltip text has to be read
            ' from the object's own properties.
            Dim qbItem As Object = cb.Items(e.Index)

            Dim txt As String = cb.GetItemText(qbItem)
            '--------------------------------------------------------
            'Tooltip Display Type reverts to the proprietary Intuit type and
            'the property referencing the display values change by type
            '---------------------------------------------------------
            Dim ttTxt As String = ""
            ' The runtime type name picks the property: Name for PaymentMethod, FullyQualifiedName
            ' for Account and Item. Reading these members from an Object variable is late-bound
            ' and needs Option Strict Off.
            If qbItem.GetType().UnderlyingSystemType.Name = "PaymentMethod" Then
                ttTxt = qbItem.Name
            ElseIf qbItem.GetType().UnderlyingSystemType.Name = "Account" Then
                ttTxt = qbItem.FullyQualifiedName
            ElseIf qbItem.GetType().UnderlyingSystemType.Name = "Item" Then
                ttTxt = qbItem.FullyQualifiedName
            Else
                ttTxt = "List Type not defined"
            End If

            e.DrawBackground()
            Using br As New SolidBrush(e.ForeColor)
                e.Graphics.DrawString(txt, e.Font, br, e.Bounds)
            End Using

            ' Only the item with focus gets a tooltip, and only while the list is dropped down, so
            ' moving the cursor updates it; each tooltip lasts 2000 milliseconds.
            If (e.State And DrawItemState.Focus) = DrawItemState.Focus AndAlso cb.DroppedDown Then
                '------------------------------
                'Show the Tooltip on the Item
                '------------------------------
                ToolTip1.Show(ttTxt, cb, 2000)
            End If

            e.DrawFocusRectangle()
        End If

    End Sub

    ''' <summary>
    ''' Without this the last tooltip could stay visible for up to its 2000 millisecond duration
    ''' after the list closes.
    ''' </summary>
    Private Sub Cb_DropDownClosed(ByVal sender As Object, ByVal e As EventArgs)
        '-----------------------------------
        'Hide the tooltip when closing
        '-----------------------------------
        Dim _ComboBox As ComboBox = TryCast(sender, ComboBox)
        ToolTip1.Hide(_ComboBox)
    End Sub
    '----------------------------------------------------------------------------------------
    Private Sub LoadCurrentItems()

        If parentAppSettings.currentEntity.ProductXref IsNot Nothing AndAlso parentAppSettings.currentEntity.ProductXref.Count > 0 Then
            ' Set only when there are entries to load, so an empty or missing ProductXref leaves
            ' the flag and grid as they were.
            initializing = True
            For Each xRef In parentAppSettings.currentEntity.ProductXref
                Dim lastRowIdx As Integer = dgvProductMap.Rows.Add()
                dgvProductMap.Rows(lastRowIdx).Cells(BlazeProductIdx).Value = xRef.BlazeValue
                dgvProductMap.Rows(lastRowIdx).Cells(qbItemIdx).Value = xRef.QBItemListID
                dgvProductMap.Rows(lastRowIdx).Cells(qbCostOfGoodsSoldIdx).Value = xRef.QBCostOfGoodsSoldListID
            Next
            initializing = False
        End If

    End Sub

    ''' <summary>
    ''' When the user moves onto the new-row placeholder, both combo cells get "" so they show
    ''' "&lt;Not Selected&gt;" instead of blank.
    ''' </summary>
    Private Sub dgvProductMap_RowEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvProductMap.RowEnter

        If Not initializing Then
            If dgvProductMap.Rows(e.RowIndex).IsNewRow Then
                dgvProductMap.Rows(e.RowIndex).Cells(qbItemIdx).Value = ""
                dgvProductMap.Rows(e.RowIndex).Cells(qbCostOfGoodsSoldIdx).Value = ""
            End If
        End If

    End Sub

    ''' <summary>
    ''' A row passes the account check when both combos show "&lt;Not Selected&gt;" or both show a
    ''' real selection. If only one is chosen the move is cancelled and editing opens on the cell
    ''' still unset. Then the Blaze name is checked against every other row.
    ''' </summary>
    Private Sub dgvProductMap_RowValidating(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles dgvProductMap.RowValidating
        '-----------------------------------------------------------------------
        '1. Make sure a new row is not being entered
        '2. Check that the row is not the first time initialized Grid row
        '3. Check that the Blaze Value entered in the grid is not a duplicate
        ' other row in the table.
        '-----------------------------------------------------------------------
        If Not initializing Then
            If Not dgvProductMap.Rows(e.RowIndex).IsNewRow Then
                ' FormattedValue is the text shown in the cell, so a name typed as " flower " is
                ' compared as "FLOWER".
                Dim proposedBlaze As String = dgvProductMap.Rows(e.RowIndex).Cells(BlazeProductIdx).FormattedValue.ToString.Trim.ToUpper
                If Not (dgvProductMap.Rows(e.RowIndex).Cells(qbItemIdx).FormattedValue = "<Not Selected>" And
                    dgvProductMap.Rows(e.RowIndex).Cells(qbCostOfGoodsSoldIdx).FormattedValue = "<Not Selected>") Then
                    If dgvProductMap.Rows(e.RowIndex).Cells(qbItemIdx).FormattedValue = "<Not Selected>" Or
                        dgvProductMap.Rows(e.RowIndex).Cells(qbCostOfGoodsSoldIdx).FormattedValue = "<Not Selected>" Then
                        MessageBox.Show("QuickBooks Inventory Asset and Cost of Goods Sold accounts must be selected")
                        e.Cancel = True
                        If dgvProductMap.Rows(e.RowIndex).Cells(qbItemIdx).FormattedValue = "<Not Selected>" Then
                            dgvProductMap.CurrentCell = dgvProductMap.Rows(e.RowIndex).Cells(qbItemIdx)
                            dgvProductMap.BeginEdit(True)
                        Else
                            dgvProductMap.CurrentCell = dgvProductMap.Rows(e.RowIndex).Cells(qbCostOfGoodsSoldIdx)
                            dgvProductMap.BeginEdit(True)
                        End If
                    End If
                End If

                ' rowIdx tracks the position within the enumeration so that the row being
                ' validated is not compared with itself. The loop does not stop at a match, so
                ' each duplicate row shows its own message.
                Dim rowIdx As Integer = 0
                For Each row As DataGridViewRow In dgvProductMap.Rows
                    '-------------------------------------------------------------
                    'Check on each row already entered in the grid for a duplicate
                    '-------------------------------------------------------------
                    If Not row.IsNewRow And e.RowIndex <> rowIdx Then
                        If row.Cells(BlazeProductIdx).FormattedValue.ToString.Trim.ToUpper = proposedBlaze Then
                            MessageBox.Show("The Blaze Product '" & row.Cells(BlazeProductIdx).FormattedValue.ToString.Trim & "' is already in the cross reference table.")
                            dgvProductMap.CurrentCell = dgvProductMap.Rows(e.RowIndex).Cells(BlazeProductIdx)
                            dgvProductMap.BeginEdit(True)
                            e.Cancel = True
                        End If
                    End If
                    rowIdx += 1
                Next
            End If
        End If

    End Sub

    ''' <summary>
    ''' Once a row passes validation, the entity's list is rebuilt from all real rows.
    ''' Convert.ToString turns an empty cell into "", so rows not yet filled in are kept with blank
    ''' values.
    ''' </summary>
    Private Sub dgvProductMap_RowValidated(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvProductMap.RowValidated
        '-------------------------------------------------------------------------------
        'As the row is validated, recreate the table so it is complete when updated
        '-------------------------------------------------------------------------------
        If Not initializing Then
            Dim BlazeProductXRefList As New List(Of ProductXref)

            For Each xRow As DataGridViewRow In dgvProductMap.Rows
                If Not xRow.IsNewRow Then
                    Dim xref As New ProductXref

                    xref.BlazeValue = Convert.ToString(xRow.Cells(BlazeProductIdx).Value).Trim
                    xref.QBItemListID = Convert.ToString(xRow.Cells(qbItemIdx).Value)
                    xref.QBCostOfGoodsSoldListID = Convert.ToString(xRow.Cells(qbCostOfGoodsSoldIdx).Value)

                    BlazeProductXRefList.Add(xref)
                End If
            Next
            If BlazeProductXRefList.Count > 1 Then
                BlazeProductXRefList.Sort(Function(x, y) x.BlazeValue.ToUpper.CompareTo(y.BlazeValue.ToUpper))
            End If
            parentAppSettings.currentEntity.ProductXref = BlazeProductXRefList
        End If

    End Sub

    ''' <summary>
    ''' Stricter than RowValidating: any row with "&lt;Not Selected&gt;" in either combo fails, even
    ''' when both are unset. It stops at the first failing row, leaving its bad cell in edit mode,
    ''' and returns False.
    ''' </summary>
    Private Function ValidateGrid() As Boolean

        ValidateGrid = True
        Dim validatingAllRows As Boolean = True
        '----------------------------------------------------------------------------------------------
        'If the row is trying to be validated as a new row, allow this
        'Do not validate Blaze Column and QB Account Columns until these are defaulted to as not null
        '------------------------------------------------------------------------------------------------
        For rowIdx As Integer = 0 To dgvProductMap.Rows.Count - 1
            Dim proposedRow As DataGridViewRow = dgvProductMap.Rows(rowIdx)
            '-----------------------------------------------------------
            'Do not validate a new row condition
            '------------------------------------------------------------
            If Not proposedRow.IsNewRow Then
                ' Trimmed and upper-cased the same way as in RowValidating, so "Flower" and
                ' "flower " count as duplicates here as well.
                Dim proposedBlaze As String = proposedRow.Cells(BlazeProductIdx).FormattedValue.ToString.Trim.ToUpper
                If dgvProductMap.Rows(rowIdx).Cells(qbItemIdx).FormattedValue = "<Not Selected>" Or
                    dgvProductMap.Rows(rowIdx).Cells(qbCostOfGoodsSoldIdx).FormattedValue = "<Not Selected>" Then
                    MessageBox.Show("QuickBooks Inventory Asset and Cost of Goods Sold accounts must be selected")
                    validatingAllRows = False
                    If dgvProductMap.Rows(rowIdx).Cells(qbItemIdx).FormattedValue = "<Not Selected>" Then
                        dgvProductMap.CurrentCell = dgvProductMap.Rows(rowIdx).Cells(qbItemIdx)
                        dgvProductMap.BeginEdit(True)
                    Else
                        dgvProductMap.CurrentCell = dgvProductMap.Rows(rowIdx).Cells(qbCostOfGoodsSoldIdx)
                        dgvProductMap.BeginEdit(True)
                    End If
                End If
                '-----------------------------------------------------------------------------
                'The Blaze Product value check is different since it is a free form field
                '-----------------------------------------------------------------------------
                Dim checkRowIdx As Integer = 0
                ' Each row is compared with every other real row, not only those before it, so for
                ' a duplicate pair the earlier row is the one reported and focused.
                For Each row As DataGridViewRow In dgvProductMap.Rows
                    '-------------------------------------------------------------
                    'Check on each row already entered in the grid for a duplicate
                    '-------------------------------------------------------------
                    If Not row.IsNewRow And rowIdx <> checkRowIdx Then
                        If row.Cells(BlazeProductIdx).FormattedValue.ToString.Trim.ToUpper = proposedBlaze Then
                            MessageBox.Show("The Blaze Product '" & row.Cells(BlazeProductIdx).FormattedValue.ToString.Trim & "' is already in the cross reference table.")
                            validatingAllRows = False
                            dgvProductMap.CurrentCell = dgvProductMap.Rows(rowIdx).Cells(BlazeProductIdx)
                            dgvProductMap.BeginEdit(True)
                            Exit For
                        End If
                    End If
                    checkRowIdx += 1
                Next
                ' Stops the outer scan at the first failure, so only one message appears per
                ' Update click.
                If Not validatingAllRows Then
                    Exit For
                End If
            End If
        Next

        Return validatingAllRows

    End Function

    ''' <summary>
    ''' Shrinks the form by 22 pixels on each removal event while at least one row remains;
    ''' e.RowCount is not used, so the change is per event rather than per row.
    ''' </summary>
    Private Sub dgvProductMap_RowsRemoved(ByVal sender As Object, ByVal e As DataGridViewRowsRemovedEventArgs) Handles dgvProductMap.RowsRemoved
        '---------------------------------------------------------------------------
        'If the user deletes a row, shrink the form on the screen to fit the window
        '---------------------------------------------------------------------------
        If dgvProductMap.Rows.Count >= 1 Then
            Me.Height = Me.Height - 22
        End If

    End Sub

    ''' <summary>
    ''' Grows the form by 22 pixels on each add event once the grid holds more than one row. With
    ''' only the new-row placeholder present, count 1, adding the first real row brings the count to
    ''' 2 and the form grows.
    ''' </summary>
    Private Sub dgvProductMap_RowsAdded(ByVal sender As Object, ByVal e As DataGridViewRowsAddedEventArgs) Handles dgvProductMap.RowsAdded
        '------------------------------------------------------------------------
        'If the user adds a row, expand the form on the screen to fit the window
        '------------------------------------------------------------------------
        If dgvProductMap.Rows.Count > 1 Then
            Me.Height = Me.Height + 22
        End If

    End Sub

    ''' <summary>
    ''' Any data error in any cell is handled by setting that cell's value to ""; in a combo column
    ''' this is the Id of the "&lt;Not Selected&gt;" entry, so the cell reverts to that text.
    ''' </summary>
    Private Sub dgvProductMap_DataError(ByVal sender As Object, ByVal e As DataGridViewDataErrorEventArgs) Handles dgvProductMap.DataError
        '-----------------------------------------------------------------------------------
        'Note: The DataError Condition when non-combo values entered in the cell
        '        Handled by reinitializing the cell
        '-----------------------------------------------------------------------------------

        dgvProductMap.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = ""

    End Sub

End Class
