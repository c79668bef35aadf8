' Lets the user map each Blaze payment type to four QuickBooks Online references (payment method,
' deposit account, offset item, refund item) plus an optional cutoff time, and stores the result
' as the current entity's PaymentItemXref list. LoadSettings must be called first: it builds the
' grid columns, binds them to the QuickBooks lists held in the shared AppSettingsTree, and then
' loads the saved mappings. The fetch button scans about a month of Blaze transactions and adds
' any payment types the grid lacks. Row validation enforces the selections, the cutoff time format
' and unique Blaze values, and each validated row causes the whole grid to be written back to
' settings. Update re-checks every row, writes the sorted list and closes. The initializing flag,
' shared by every routine that fills rows, keeps the row event handlers idle while code adds rows.
Imports Blaze_to_QBO.CommonMethod
Imports BlazeAPIHelper.BlazeAPI
Imports Intuit.Ipp.Data

Public Class PaymentItemMap

    ''' <summary>
    ''' Set by LoadSettings. It supplies the QuickBooks lists bound to the combo columns and
    ''' receives the finished cross-reference through currentEntity.PaymentItemXref.
    ''' </summary>
    Private parentAppSettings As AppSettingsTree
    Private blazeData As BlazeData
    ''' <summary>
    ''' Replaced with a new list in SetupPaymentItemMapXrefGrid just before the grid reads it to add
    ''' rows. Saved mappings reach the grid through LoadCurrentItems instead.
    ''' </summary>
    Private blazePaymentItemXRefList As List(Of AppClassHelper.PaymentXref)

    ''' <summary>
    ''' Column positions in dgvPaymentItemMap, resolved by column name in
    ''' SetupPaymentItemMapXrefGrid. Every cell read and write in the form goes through these
    ''' fields, so they hold no usable value until that method has run.
    ''' </summary>
    Private blazepaymentItemIdx As Integer
    Private qbPaymentItemIdx As Integer
    Private qbDepositAccountIdx As Integer
    Private qbOffsetItemIdx As Integer
    Private qbRefundItemIdx As Integer
    Private CutoffTimeidx As Integer
    ''' <summary>
    ''' True while code adds or fills rows. RowEnter, RowValidating and RowValidated do nothing
    ''' while it is set, so rows added by code are not blanked, rejected or written back
    ''' half-filled.
    ''' </summary>
    Private initializing As Boolean

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
    End Sub


    ''' <summary>
    ''' Call this before the form is used. The grid must be built first, because LoadCurrentItems
    ''' addresses cells through the column index fields and relies on the combo columns already
    ''' being bound to their lists.
    ''' </summary>
    Friend Sub LoadSettings(appSettings As AppSettingsTree)

        parentAppSettings = appSettings
        SetupPaymentItemMapXrefGrid()
        LoadCurrentItems()
    End Sub
    ''' <summary>
    ''' Collects the distinct Blaze payment options from recent transactions and appends any that
    ''' the grid does not already hold. Dates are walked one calendar day at a time, and each day is
    ''' paged with curOffset and skipLimit.
    ''' </summary>
    Private Sub btnSelectSource_Click(sender As Object, e As EventArgs) Handles btnGetPaymentMethods.Click
        Dim curValue As String = ""
        Dim curOffset As Integer = 0
        Dim exitLoop As Boolean = True
        Dim curTransactions As APITransactions.Transaction
        Dim fromDate As Date
        Dim toDate As Date
        Dim blazePayments As New List(Of String)
        Dim shopKey As String

        ' The range runs from 31 days back through yesterday. Both ends are compared by .Date in
        ' the loop below, so the current time of day does not change which days are read.
        fromDate = DateTime.Now.AddDays(-31)
        toDate = DateTime.Now.AddDays(-1)

        shopKey = parentAppSettings.currentEntity.ShopKey

        LblStatus.Visible = True
        Try
            While fromDate.Date <= toDate.Date

                LblStatus.Text = "Retrieving Payment Types from past 30 days... " & fromDate.ToShortDateString
                LblStatus.Refresh()

                ' A page holding exactly skipLimit rows means more may follow, so the offset
                ' advances by one page; a shorter page or a Nothing result ends the day. With a
                ' page size of 50 and 120 transactions on a day, calls go out at offsets 0, 50 and
                ' 100, and the third page of 20 stops the loop.
                Do While exitLoop
                    curTransactions = APITransactions.GetTransactions("YOUR_BLAZE_API_KEY",
                                                                      shopKey,
                                                                      fromDate.ToShortDateString,
                                                                      curOffset.ToString,
                                                                      skipLimit.ToString)
                    If curTransactions IsNot Nothing Then
                        If curTransactions.values.Count > 0 Then
                            For Each curTrans In curTransactions.values
                                curValue = curTrans.cart.paymentOption
                                ' Contains is an exact, case-sensitive match, so options differing
                                ' only in case are both collected here. The merge below then
                                ' compares case-insensitively.
                                If Not blazePayments.Contains(curValue) Then
                                    blazePayments.Add(curValue)
                                End If
                            Next
                        End If
                    End If
                    If curTransactions IsNot Nothing AndAlso curTransactions.values.Count = skipLimit Then
                        curOffset += skipLimit
                    Else
                        exitLoop = False
                    End If

                Loop
                ' Reset so that the next day starts again at the first page.
                exitLoop = True
                curOffset = 0

                fromDate = fromDate.AddDays(1)

            End While
        Catch ex As Exception
            MessageBox.Show("Exception Error: " & ex.Message, "Exception Error", MessageBoxButtons.OK)
            MsgBox(ex.StackTrace.ToString)
            ' Any exception discards everything gathered so far, so a failure part-way through
            ' adds no rows at all.
            blazePayments = New List(Of String)
        End Try


        If blazePayments.Count > 0 Then

            ' Matching against existing rows trims and upper-cases both sides, so a fetched "cash
            ' " matches a grid row holding "CASH" and is not added again.
            For Each curValue In blazePayments
                Dim found As Boolean = False

                For Each curRow As DataGridViewRow In dgvPaymentItemMap.Rows
                    If Not curRow.IsNewRow Then
                        If curRow.Cells(blazepaymentItemIdx).Value.ToString.ToUpper.Trim = curValue.ToUpper.Trim Then
                            found = True
                        End If
                    End If
                Next
                If Not found Then
                    ' Raised so the row event handlers stay idle while this row is added and
                    ' filled.
                    initializing = True

                    Dim rowidx As Integer = dgvPaymentItemMap.Rows.Add
                    dgvPaymentItemMap.Rows(rowidx).Cells(blazepaymentItemIdx).Value = curValue
                    ' Empty strings select the placeholder entry, whose Id is empty, so the new
                    ' row shows <Not Selected> in each QuickBooks column until the user picks a
                    ' value.
                    dgvPaymentItemMap.Rows(rowidx).Cells(CutoffTimeidx).Value = ""
                    dgvPaymentItemMap.Rows(rowidx).Cells(qbPaymentItemIdx).Value = ""
                    dgvPaymentItemMap.Rows(rowidx).Cells(qbDepositAccountIdx).Value = ""
                    dgvPaymentItemMap.Rows(rowidx).Cells(qbOffsetItemIdx).Value = ""
                    dgvPaymentItemMap.Rows(rowidx).Cells(qbRefundItemIdx).Value = ""


                    initializing = False
                End If
            Next
        End If
        LblStatus.Text = ""
        LblStatus.Refresh()

    End Sub

    ''' <summary>
    ''' Saves only when ValidateGrid passes. It then builds a PaymentXref from every row except the
    ''' grid's new row, sorts them, replaces the entity's list and closes. On failure the form stays
    ''' open with focus on the offending cell.
    ''' </summary>
    Private Sub btnUpdate_Click(sender As Object, e As EventArgs) Handles btnUpdate.Click

        If ValidateGrid() Then

            Dim currentPaymentXrefList As New List(Of AppClassHelper.PaymentXref)
            For Each Row As DataGridViewRow In dgvPaymentItemMap.Rows
                If Not Row.IsNewRow Then

                    Dim currentItem As AppClassHelper.PaymentXref = New AppClassHelper.PaymentXref

                    currentItem.BlazeValue = Row.Cells(blazepaymentItemIdx).Value.ToString.Trim
                    currentItem.QBPaymentMethodListID = Row.Cells(qbPaymentItemIdx).Value.ToString
                    currentItem.QBDepositAccountListID = Row.Cells(qbDepositAccountIdx).Value.ToString
                    currentItem.QBPaymentOffsetListID = Row.Cells(qbOffsetItemIdx).Value.ToString
                    currentItem.QBRefundItemListID = Row.Cells(qbRefundItemIdx).Value.ToString

                    ' CutoffTime is assigned only when the cell holds a value. Otherwise the
                    ' PaymentXref keeps whatever default it was created with.
                    If Not IsNothing(Row.Cells(CutoffTimeidx).Value) Then
                        currentItem.CutoffTime = Row.Cells(CutoffTimeidx).Value.ToString.Trim
                    End If
                    currentPaymentXrefList.Add(currentItem)
                End If

            Next
            If currentPaymentXrefList.Count > 1 Then
                ' Sorting on upper-cased values makes the order ignore case, so "cash" sorts
                ' before "Credit". CompareTo uses the current culture's string ordering.
                currentPaymentXrefList.Sort(Function(x, y) x.BlazeValue.ToUpper.CompareTo(y.BlazeValue.ToUpper))
            End If
            parentAppSettings.currentEntity.PaymentItemXref = currentPaymentXrefList
            Me.Close()
        End If
    End Sub
    Private Sub btnExit_Click(sender As Object, e As EventArgs) Handles btnExit.Click
        Me.Close()
    End Sub
    Private Sub PaymentItemMap_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        If blazeData IsNot Nothing Then
        End If
    End Sub
#Region "DataGrid Events and Methods"

    ''' <summary>
    ''' Prepares the QuickBooks lists with a placeholder entry, adds the six columns, binds the four
    ''' combo columns to the shared lists, and sets the starting cell values.
    ''' </summary>
    Private Sub SetupPaymentItemMapXrefGrid()

        Dim nonePaymentMethod As New PaymentMethod
        nonePaymentMethod.Id = ""
        nonePaymentMethod.Name = "<Not Selected>"

        Dim noneDepositAccount As New Account
        noneDepositAccount.Id = ""
        noneDepositAccount.FullyQualifiedName = "<Not Selected>"

        Dim noneItem As New Item
        noneItem.Id = ""
        noneItem.FullyQualifiedName = "<Not Selected>"

        ' A list holding exactly one entry, or already holding the placeholder, is neither sorted
        ' nor given one. Otherwise the list is sorted by name (culture-aware compare) and the
        ' placeholder becomes entry 0.
        If Not (parentAppSettings.qboPaymentMethodList.Count = 1) AndAlso Not parentAppSettings.qboPaymentMethodList.Exists(Function(x) x.Id = "") Then
            parentAppSettings.qboPaymentMethodList.Sort(Function(x, y) x.Name.CompareTo(y.Name))
            parentAppSettings.qboPaymentMethodList.Insert(0, nonePaymentMethod)

        End If
        If Not (parentAppSettings.qboDepositAccountList.Count = 1) AndAlso Not parentAppSettings.qboDepositAccountList.Exists(Function(x) x.Id = "") Then
            parentAppSettings.qboDepositAccountList.Sort(Function(x, y) x.FullyQualifiedName.CompareTo(y.FullyQualifiedName))
            parentAppSettings.qboDepositAccountList.Insert(0, noneDepositAccount)

        End If

        If Not (parentAppSettings.qboPaymentOffsetItemList.Count = 1) AndAlso Not parentAppSettings.qboPaymentOffsetItemList.Exists(Function(x) x.Id = "") Then
            parentAppSettings.qboPaymentOffsetItemList.Sort(Function(x, y) x.FullyQualifiedName.CompareTo(y.FullyQualifiedName))
            parentAppSettings.qboPaymentOffsetItemList.Insert(0, noneItem)

        End If
        If Not (parentAppSettings.qboRefundItemList.Count = 1) AndAlso Not parentAppSettings.qboRefundItemList.Exists(Function(x) x.Id = "") Then
            parentAppSettings.qboRefundItemList.Sort(Function(x, y) x.FullyQualifiedName.CompareTo(y.FullyQualifiedName))
            ' The offset list and the refund list both receive the same noneItem instance as their
            ' placeholder.
            parentAppSettings.qboRefundItemList.Insert(0, noneItem)
        End If

        blazePaymentItemXRefList = New List(Of AppClassHelper.PaymentXref)


        ' With AllowUserToAddRows on, the grid always shows a new row. Its index is 0 when no
        ' other rows exist, which the Else branch below relies on.
        dgvPaymentItemMap.AllowUserToAddRows = True
        dgvPaymentItemMap.AllowUserToDeleteRows = True

        InsertGridTextColumn(dgvPaymentItemMap,
                        0,
                        "Blaze Payment Type",
                        "BlazePayment",
                        False,
                        True,
                        200,
                        "Cell",
                        "",
                        True,
                        "")

        InsertGridComboBoxColumn(dgvPaymentItemMap,
                             1,
                             "QB Payment Method",
                             "QBPaymentMethod",
                             False,
                             True,
                             30,
                             "Fill",
                             "",
                             False)

        InsertGridComboBoxColumn(dgvPaymentItemMap,
                             2,
                             "QB Deposit Acct",
                             "QBDepositAcct",
                             False,
                             True,
                             30,
                             "Fill",
                             "",
                             False)
        InsertGridComboBoxColumn(dgvPaymentItemMap,
                             3,
                             "QB Offset Item",
                             "QBOffsetItem",
                             False,
                             True,
                             30,
                             "Fill",
                             "",
                             False)
        InsertGridComboBoxColumn(dgvPaymentItemMap,
                             4,
                             "QB Refund Item",
                             "QBRefundItem",
                             False,
                             True,
                             30,
                             "Fill",
                             "",
                             False)
        InsertGridTextColumn(dgvPaymentItemMap,
                        5,
                        "Cutoff Time",
                        "CutoffTime",
                        False,
                        True,
                        30,
                        "Fill",
                        "",
                        False,
                        "")

        ' Indices are looked up by column name rather than taken from the insertion positions.
        ' Every other method reads and writes cells through the fields set here.
        blazepaymentItemIdx = dgvPaymentItemMap.Columns.IndexOf(dgvPaymentItemMap.Columns("Blaze Payment Type"))

        qbPaymentItemIdx = dgvPaymentItemMap.Columns.IndexOf(dgvPaymentItemMap.Columns("QB Payment Method"))
        qbDepositAccountIdx = dgvPaymentItemMap.Columns.IndexOf(dgvPaymentItemMap.Columns("QB Deposit Acct"))
        qbOffsetItemIdx = dgvPaymentItemMap.Columns.IndexOf(dgvPaymentItemMap.Columns("QB Offset Item"))
        qbRefundItemIdx = dgvPaymentItemMap.Columns.IndexOf(dgvPaymentItemMap.Columns("QB Refund Item"))
        CutoffTimeidx = dgvPaymentItemMap.Columns.IndexOf(dgvPaymentItemMap.Columns("Cutoff Time"))

        ' Each combo column stores the QuickBooks Id as the cell value and displays the name. The
        ' placeholder's empty Id is what lets code write "" to select <Not Selected>, and that
        ' display text is what the validators test through FormattedValue.
        CType(dgvPaymentItemMap.Columns(qbPaymentItemIdx), DataGridViewComboBoxColumn).DisplayMember = "Name"
        CType(dgvPaymentItemMap.Columns(qbPaymentItemIdx), DataGridViewComboBoxColumn).ValueMember = "Id"
        CType(dgvPaymentItemMap.Columns(qbPaymentItemIdx), DataGridViewComboBoxColumn).DataSource = parentAppSettings.qboPaymentMethodList

        CType(dgvPaymentItemMap.Columns(qbDepositAccountIdx), DataGridViewComboBoxColumn).DisplayMember = "FullyQualifiedName"
        CType(dgvPaymentItemMap.Columns(qbDepositAccountIdx), DataGridViewComboBoxColumn).ValueMember = "Id"
        CType(dgvPaymentItemMap.Columns(qbDepositAccountIdx), DataGridViewComboBoxColumn).DataSource = parentAppSettings.qboDepositAccountList

        CType(dgvPaymentItemMap.Columns(qbOffsetItemIdx), DataGridViewComboBoxColumn).DisplayMember = "FullyQualifiedName"
        CType(dgvPaymentItemMap.Columns(qbOffsetItemIdx), DataGridViewComboBoxColumn).ValueMember = "Id"
        CType(dgvPaymentItemMap.Columns(qbOffsetItemIdx), DataGridViewComboBoxColumn).DataSource = parentAppSettings.qboPaymentOffsetItemList

        CType(dgvPaymentItemMap.Columns(qbRefundItemIdx), DataGridViewComboBoxColumn).DisplayMember = "FullyQualifiedName"
        CType(dgvPaymentItemMap.Columns(qbRefundItemIdx), DataGridViewComboBoxColumn).ValueMember = "Id"
        CType(dgvPaymentItemMap.Columns(qbRefundItemIdx), DataGridViewComboBoxColumn).DataSource = parentAppSettings.qboRefundItemList
        ' The flag stays raised through both branches so that the row events caused by Rows.Add
        ' and by the cell writes are ignored.
        initializing = True
        If blazePaymentItemXRefList IsNot Nothing AndAlso blazePaymentItemXRefList.Count > 0 Then
            For Each curXRef In blazePaymentItemXRefList

                Dim rowIndex As Integer = dgvPaymentItemMap.Rows.Add()

                dgvPaymentItemMap.Rows(rowIndex).Cells(blazepaymentItemIdx).Value = curXRef.BlazeValue
                dgvPaymentItemMap.Rows(rowIndex).Cells(CutoffTimeidx).Value = curXRef.CutoffTime

                ' A stored Id is kept only when it matches exactly one entry in the bound list. A
                ' blank, unknown or repeated Id falls back to the placeholder, so the cell never
                ' holds a value the combo cannot display.
                If String.IsNullOrEmpty(curXRef.QBPaymentMethodListID) Then
                    dgvPaymentItemMap.Rows(rowIndex).Cells(qbPaymentItemIdx).Value = nonePaymentMethod.Id
                Else
                    ' Find the current value
                    Dim currentItem As IEnumerable(Of PaymentMethod) = From i As PaymentMethod In parentAppSettings.qboPaymentMethodList
                                                                       Where i.Id = curXRef.QBPaymentMethodListID
                    If currentItem.Count = 1 Then
                        dgvPaymentItemMap.Rows(rowIndex).Cells(qbPaymentItemIdx).Value = currentItem.Single.Id
                    Else
                        dgvPaymentItemMap.Rows(rowIndex).Cells(qbPaymentItemIdx).Value = nonePaymentMethod.Id
                    End If
                End If

                If String.IsNullOrEmpty(curXRef.QBDepositAccountListID) Then
                    dgvPaymentItemMap.Rows(rowIndex).Cells(qbDepositAccountIdx).Value = noneDepositAccount.Id
                Else
                    ' Find the current value
                    Dim currentItem As IEnumerable(Of Account) = From i As Account In parentAppSettings.qboDepositAccountList
                                                                 Where i.Id = curXRef.QBDepositAccountListID


                    If currentItem.Count = 1 Then
                        dgvPaymentItemMap.Rows(rowIndex).Cells(qbDepositAccountIdx).Value = currentItem.Single.Id
                    Else
                        dgvPaymentItemMap.Rows(rowIndex).Cells(qbDepositAccountIdx).Value = noneDepositAccount.Id
                    End If
                End If

                If String.IsNullOrEmpty(curXRef.QBPaymentOffsetListID) Then
                    dgvPaymentItemMap.Rows(rowIndex).Cells(qbOffsetItemIdx).Value = noneItem.Id
                Else
                    ' Find the current value
                    Dim currentItem As IEnumerable(Of Item) = From i As Item In parentAppSettings.qboPaymentOffsetItemList
                                                              Where i.Id = curXRef.QBPaymentOffsetListID

                    If currentItem.Count = 1 Then
                        dgvPaymentItemMap.Rows(rowIndex).Cells(qbOffsetItemIdx).Value = currentItem.Single.Id
                    Else
                        dgvPaymentItemMap.Rows(rowIndex).Cells(qbOffsetItemIdx).Value = noneItem.Id
                    End If
                End If
                If String.IsNullOrEmpty(curXRef.QBRefundItemListID) Then
                    dgvPaymentItemMap.Rows(rowIndex).Cells(qbRefundItemIdx).Value = noneItem.Id
                Else
                    ' Find the current value
                    Dim currentItem As IEnumerable(Of Item) = From i As Item In parentAppSettings.qboRefundItemList
                                                              Where i.Id = curXRef.QBRefundItemListID

                    If currentItem.Count = 1 Then
                        dgvPaymentItemMap.Rows(rowIndex).Cells(qbRefundItemIdx).Value = currentItem.Single.Id
                    Else
                        dgvPaymentItemMap.Rows(rowIndex).Cells(qbRefundItemIdx).Value = noneItem.Id
                    End If
                End If

            Next
        Else
            ' Only the grid's new row exists at this point, and its four combo cells are set to
            ' the placeholder.
            dgvPaymentItemMap.Rows(0).Cells(qbPaymentItemIdx).Value = nonePaymentMethod.Id
            dgvPaymentItemMap.Rows(0).Cells(qbDepositAccountIdx).Value = noneDepositAccount.Id
            dgvPaymentItemMap.Rows(0).Cells(qbOffsetItemIdx).Value = noneItem.Id
            dgvPaymentItemMap.Rows(0).Cells(qbRefundItemIdx).Value = noneItem.Id

        End If
        initializing = False
        ' Clears the selection so the form opens with no cell highlighted.
        dgvPaymentItemMap.ClearSelection()
    End Sub
    ''' <summary>
    ''' Switches an editing combo box to owner-draw mode, so that Cb_DrawItem paints its items and
    ''' can show a tooltip. Cb_DropDownClosed hides that tooltip again.
    ''' </summary>
    Private Sub dgvPaymentItemMap_EditingControlShowing(sender As Object, e As DataGridViewEditingControlShowingEventArgs)
        If TypeOf (e.Control) Is ComboBox Then

            Dim cb As ComboBox = TryCast(e.Control, ComboBox)
            cb.DrawMode = DrawMode.OwnerDrawFixed

            AddHandler cb.DrawItem, AddressOf Cb_DrawItem
            AddHandler cb.DropDownClosed, AddressOf Cb_DropDownClosed
        End If
    End Sub

    ''' <summary>
    ''' Draws each entry with the combo's own display text. For the highlighted entry, while the
    ''' list is open, it also shows a tooltip with the full name.
    ''' </summary>
    Private Sub Cb_DrawItem(sender As Object, e As DrawItemEventArgs)

        ' DrawItem can fire with index -1 when there is no item to draw, so nothing is painted
        ' then.
        If e.Index >= 0 Then

            Dim cb As ComboBox = TryCast(sender, ComboBox)
            Dim item As Object = cb.Items(e.Index)
            Dim itemText As String = cb.GetItemText(item)
            Dim bodyText As String = ""

            ' The branch is chosen by the item's runtime type name, and the members are reached
            ' late-bound through Object. An item of any other type gets the fallback text in its
            ' tooltip.
            If item.GetType.UnderlyingSystemType.Name = "PaymentMethod" Then
                bodyText = item.Name
            ElseIf item.GetType.UnderlyingSystemType.Name = "Account" Then
                bodyText = item.FullyQualifiedName
            ElseIf item.GetType.UnderlyingSystemType.Name = "Item" Then
                bodyText = item.FullyQualifiedName
            Else
                bodyText = "List Type not defined"
            End If

            e.DrawBackground()
            Using br As SolidBrush = New SolidBrush(e.ForeColor)
                e.Graphics.DrawString(itemText, e.Font, br, e.Bounds)

            End Using

            ' The tooltip appears only for the focused entry while the list is dropped down, and
            ' it lasts 2000 ms.
            If (e.State And DrawItemState.Focus) = DrawItemState.Focus AndAlso cb.DroppedDown Then
                ToolTip1.Show(bodyText, cb, 2000)
            End If

            e.DrawFocusRectangle()
        End If

    End Sub

    ''' <summary>
    ''' Hides the tooltip when the list closes, so it does not stay on screen over the grid.
    ''' </summary>
    Private Sub Cb_DropDownClosed(sender As Object, e As EventArgs)
        Dim cb As ComboBox = TryCast(sender, ComboBox)
        ToolTip1.Hide(cb)
    End Sub
    ''' <summary>
    ''' Copies the saved mappings into new rows as they stand, without checking the Ids against the
    ''' bound lists. An Id that no combo entry holds raises DataError, and that handler resets the
    ''' cell to "", which shows the placeholder.
    ''' </summary>
    Private Sub LoadCurrentItems()

        If parentAppSettings.currentEntity.PaymentItemXref IsNot Nothing AndAlso
            parentAppSettings.currentEntity.PaymentItemXref.Count > 0 Then

            initializing = True
            For Each curLI As AppClassHelper.PaymentXref In parentAppSettings.currentEntity.PaymentItemXref
                Dim rowIDX As Integer = dgvPaymentItemMap.Rows.Add

                dgvPaymentItemMap.Rows(rowIDX).Cells(blazepaymentItemIdx).Value = curLI.BlazeValue
                dgvPaymentItemMap.Rows(rowIDX).Cells(CutoffTimeidx).Value = curLI.CutoffTime
                dgvPaymentItemMap.Rows(rowIDX).Cells(qbPaymentItemIdx).Value = curLI.QBPaymentMethodListID
                dgvPaymentItemMap.Rows(rowIDX).Cells(qbDepositAccountIdx).Value = curLI.QBDepositAccountListID
                dgvPaymentItemMap.Rows(rowIDX).Cells(qbOffsetItemIdx).Value = curLI.QBPaymentOffsetListID
                dgvPaymentItemMap.Rows(rowIDX).Cells(qbRefundItemIdx).Value = curLI.QBRefundItemListID
            Next
            initializing = False
        End If
    End Sub
    ''' <summary>
    ''' When the user enters the grid's new row, its combo cells are set to "", so they show &lt;Not
    ''' Selected&gt;. The validators can then recognise an unchosen value by its formatted text. The
    ''' Blaze and cutoff cells are left as they are.
    ''' </summary>
    Private Sub dgvPaymentItemMap_RowEnter(sender As Object, e As DataGridViewCellEventArgs) Handles dgvPaymentItemMap.RowEnter

        If Not initializing Then
            If dgvPaymentItemMap.Rows(e.RowIndex).IsNewRow Then
                dgvPaymentItemMap.Rows(e.RowIndex).Cells(qbPaymentItemIdx).Value = ""
                dgvPaymentItemMap.Rows(e.RowIndex).Cells(qbDepositAccountIdx).Value = ""
                dgvPaymentItemMap.Rows(e.RowIndex).Cells(qbRefundItemIdx).Value = ""
                dgvPaymentItemMap.Rows(e.RowIndex).Cells(qbOffsetItemIdx).Value = ""
            End If
        End If
    End Sub

    ''' <summary>
    ''' Rejects a row the user is leaving if its QuickBooks selections are incomplete, if its cutoff
    ''' time does not parse, or if its Blaze value repeats another row's. Setting e.Cancel keeps
    ''' focus in the row, and the offending cell is opened for editing.
    ''' </summary>
    Private Sub dgvPaymentItemMap_RowValidating(sender As Object, e As DataGridViewCellCancelEventArgs) Handles dgvPaymentItemMap.RowValidating

        Dim sourceValue As String
        Dim sourceItemListID As String

        If Not initializing Then


            If Not dgvPaymentItemMap.Rows(e.RowIndex).IsNewRow Then

                ' Trimmed and upper-cased, so that the duplicate check below ignores case and
                ' surrounding spaces.
                sourceValue = dgvPaymentItemMap.Rows(e.RowIndex).Cells(blazepaymentItemIdx).FormattedValue.ToString.Trim.ToUpper

                sourceItemListID = ""
                If dgvPaymentItemMap.Rows(e.RowIndex).Cells(qbPaymentItemIdx).Value IsNot Nothing Then
                    sourceItemListID = dgvPaymentItemMap.Rows(e.RowIndex).Cells(qbPaymentItemIdx).Value.ToString.Trim.ToUpper
                End If

                ' The outer test fires when the payment method or the offset item is unselected,
                ' or when the deposit account and the refund item are both unselected. A row with
                ' only one of deposit or refund left on <Not Selected> passes this check.
                ' ValidateGrid rejects such a row later.
                If dgvPaymentItemMap.Rows(e.RowIndex).Cells(qbPaymentItemIdx).FormattedValue = "<Not Selected>" Or
                     (dgvPaymentItemMap.Rows(e.RowIndex).Cells(qbDepositAccountIdx).FormattedValue = "<Not Selected>" And
                      dgvPaymentItemMap.Rows(e.RowIndex).Cells(qbRefundItemIdx).FormattedValue = "<Not Selected>") Or
                     dgvPaymentItemMap.Rows(e.RowIndex).Cells(qbOffsetItemIdx).FormattedValue = "<Not Selected>" Then

                    ' Once the outer test holds, any unselected column triggers the message, so
                    ' this test is always true here.
                    If dgvPaymentItemMap.Rows(e.RowIndex).Cells(qbPaymentItemIdx).FormattedValue = "<Not Selected>" Or
                         dgvPaymentItemMap.Rows(e.RowIndex).Cells(qbDepositAccountIdx).FormattedValue = "<Not Selected>" Or
                         dgvPaymentItemMap.Rows(e.RowIndex).Cells(qbRefundItemIdx).FormattedValue = "<Not Selected>" Or
                         dgvPaymentItemMap.Rows(e.RowIndex).Cells(qbOffsetItemIdx).FormattedValue = "<Not Selected>" Then

                        MessageBox.Show("QuickBooks Payment Item, Deposit Account, Offset Item, and Refund Item must be selected")
                        e.Cancel = True

                        ' Focus goes to the first unselected cell, in the order payment method,
                        ' deposit account, offset item, refund item.
                        If dgvPaymentItemMap.Rows(e.RowIndex).Cells(qbPaymentItemIdx).FormattedValue = "<Not Selected>" Then
                            dgvPaymentItemMap.CurrentCell = dgvPaymentItemMap.Rows(e.RowIndex).Cells(qbPaymentItemIdx)
                            dgvPaymentItemMap.BeginEdit(True)
                        ElseIf dgvPaymentItemMap.Rows(e.RowIndex).Cells(qbDepositAccountIdx).FormattedValue = "<Not Selected>" Then
                            dgvPaymentItemMap.CurrentCell = dgvPaymentItemMap.Rows(e.RowIndex).Cells(qbDepositAccountIdx)
                            dgvPaymentItemMap.BeginEdit(True)
                        ElseIf dgvPaymentItemMap.Rows(e.RowIndex).Cells(qbOffsetItemIdx).FormattedValue = "<Not Selected>" Then
                            dgvPaymentItemMap.CurrentCell = dgvPaymentItemMap.Rows(e.RowIndex).Cells(qbOffsetItemIdx)
                            dgvPaymentItemMap.BeginEdit(True)
                        Else
                            dgvPaymentItemMap.CurrentCell = dgvPaymentItemMap.Rows(e.RowIndex).Cells(qbRefundItemIdx)
                            dgvPaymentItemMap.BeginEdit(True)
                        End If
                    End If

                End If

                If Not IsNothing(dgvPaymentItemMap.Rows(e.RowIndex).Cells(CutoffTimeidx).Value) Then

                    Dim tempString As String = dgvPaymentItemMap.Rows(e.RowIndex).Cells(CutoffTimeidx).Value.ToString

                    Dim r As DateTime

                    ' An empty cutoff is accepted. TryParse accepts any text the current culture
                    ' reads as a date or a time, such as "14:30" or "2:30 PM", not only the
                    ' HH:MM:SS form named in the message.
                    If Date.TryParse(tempString, r) Or
                        tempString = "" Then
                    Else
                        MessageBox.Show("The Cutoff Time of" & tempString & "' is invalied.  Time must be in HH:MM:SS format.")
                        dgvPaymentItemMap.CurrentCell = dgvPaymentItemMap.Rows(e.RowIndex).Cells(CutoffTimeidx)
                        dgvPaymentItemMap.BeginEdit(True)
                        e.Cancel = True
                    End If
                End If

                ' Look for dupicate values in the source
                Dim currentRow As Integer = 0
                ' currentRow tracks each row's position, so the row being validated is skipped by
                ' index. The loop does not stop at the first match, so every duplicate row found
                ' shows its own message.
                For Each Row As DataGridViewRow In dgvPaymentItemMap.Rows
                    If Not Row.IsNewRow And Not e.RowIndex = currentRow Then
                        If Row.Cells(blazepaymentItemIdx).FormattedValue.ToString.Trim.ToUpper = sourceValue Then
                            MessageBox.Show("The blaze Payment '" &
                                            Row.Cells(blazepaymentItemIdx).FormattedValue.ToString.Trim &
                                            "' is already in the cross reference table.")
                            dgvPaymentItemMap.CurrentCell = dgvPaymentItemMap.Rows(e.RowIndex).Cells(blazepaymentItemIdx)
                            dgvPaymentItemMap.BeginEdit(True)
                            e.Cancel = True

                        End If
                    End If
                    currentRow += 1
                Next

            End If
        End If
    End Sub

    ''' <summary>
    ''' After a row passes validation, the whole grid is rebuilt into a new list that replaces the
    ''' entity's PaymentItemXref. The settings therefore follow the grid even if the form is closed
    ''' with Exit rather than Update.
    ''' </summary>
    Private Sub dgvPaymentItemMap_RowValidated(sender As Object, e As DataGridViewCellEventArgs) Handles dgvPaymentItemMap.RowValidated

        If Not initializing Then

            Dim currentPaymentXrefList As New List(Of AppClassHelper.PaymentXref)

            For Each Row As DataGridViewRow In dgvPaymentItemMap.Rows
                If Not Row.IsNewRow Then

                    Dim currentItem As AppClassHelper.PaymentXref = New AppClassHelper.PaymentXref

                    ' Convert.ToString turns an unset cell into "" instead of throwing. The trim
                    ' and the copies below are therefore safe on rows whose cells were never
                    ' filled.
                    currentItem.BlazeValue = Convert.ToString(Row.Cells(blazepaymentItemIdx).Value).Trim
                    currentItem.QBPaymentMethodListID = Convert.ToString(Row.Cells(qbPaymentItemIdx).Value)
                    currentItem.QBDepositAccountListID = Convert.ToString(Row.Cells(qbDepositAccountIdx).Value)
                    currentItem.QBPaymentOffsetListID = Convert.ToString(Row.Cells(qbOffsetItemIdx).Value)
                    currentItem.QBRefundItemListID = Convert.ToString(Row.Cells(qbRefundItemIdx).Value)

                    If Row.Cells(CutoffTimeidx).Value Is Nothing Then
                    Else
                        currentItem.CutoffTime = Row.Cells(CutoffTimeidx).Value.ToString.Trim
                    End If

                    currentPaymentXrefList.Add(currentItem)
                End If

            Next
            If currentPaymentXrefList.Count > 1 Then
                ' Uses the same case-insensitive ordering as btnUpdate_Click, so both paths store
                ' the list in the same order.
                currentPaymentXrefList.Sort(Function(x, y) x.BlazeValue.ToUpper.CompareTo(y.BlazeValue.ToUpper))
            End If
            parentAppSettings.currentEntity.PaymentItemXref = currentPaymentXrefList

        End If
    End Sub

    ''' <summary>
    ''' A stricter check than RowValidating: any of the four QuickBooks columns left on &lt;Not
    ''' Selected&gt; fails the row. It checks each non-new row in order, stops at the first row that
    ''' fails, and leaves focus on that row's offending cell. It returns True only when every row
    ''' passes.
    ''' </summary>
    Private Function ValidateGrid() As Boolean

        Dim returnValue As Boolean = True
        Dim allEntriesComplete = True

        For Row As Integer = 0 To dgvPaymentItemMap.Rows.Count - 1

            Dim currentRow As DataGridViewRow = dgvPaymentItemMap.Rows(Row)

            If Not currentRow.IsNewRow Then

                Dim sourceValue As String = currentRow.Cells(blazepaymentItemIdx).FormattedValue.ToString.Trim.ToUpper
                Dim sourceItemListID As String = ""

                If currentRow.Cells(qbPaymentItemIdx).Value IsNot Nothing Then
                    sourceItemListID = currentRow.Cells(qbPaymentItemIdx).Value.ToString.Trim.ToUpper
                End If

                ' For example, a row with a deposit account chosen but the refund item on <Not
                ' Selected> passes RowValidating but fails here.
                If dgvPaymentItemMap.Rows(Row).Cells(qbPaymentItemIdx).FormattedValue = "<Not Selected>" Or
                        dgvPaymentItemMap.Rows(Row).Cells(qbDepositAccountIdx).FormattedValue = "<Not Selected>" Or
                        dgvPaymentItemMap.Rows(Row).Cells(qbRefundItemIdx).FormattedValue = "<Not Selected>" Or
                        dgvPaymentItemMap.Rows(Row).Cells(qbOffsetItemIdx).FormattedValue = "<Not Selected>" Then

                    MessageBox.Show("QuickBooks Payment Item and Offset Item must be selected")

                    returnValue = False

                    If dgvPaymentItemMap.Rows(Row).Cells(qbPaymentItemIdx).FormattedValue = "<Not Selected>" Then
                        dgvPaymentItemMap.CurrentCell = dgvPaymentItemMap.Rows(Row).Cells(qbPaymentItemIdx)
                        dgvPaymentItemMap.BeginEdit(True)
                    ElseIf dgvPaymentItemMap.Rows(Row).Cells(qbDepositAccountIdx).FormattedValue = "<Not Selected>" Then
                        dgvPaymentItemMap.CurrentCell = dgvPaymentItemMap.Rows(Row).Cells(qbDepositAccountIdx)
                        dgvPaymentItemMap.BeginEdit(True)
                    ElseIf dgvPaymentItemMap.Rows(Row).Cells(qbOffsetItemIdx).FormattedValue = "<Not Selected>" Then
                        dgvPaymentItemMap.CurrentCell = dgvPaymentItemMap.Rows(Row).Cells(qbOffsetItemIdx)
                        dgvPaymentItemMap.BeginEdit(True)
                    Else
                        dgvPaymentItemMap.CurrentCell = dgvPaymentItemMap.Rows(Row).Cells(qbRefundItemIdx)
                        dgvPaymentItemMap.BeginEdit(True)
                    End If

                End If
                ' Look for dupicate values in the source
                Dim currentRow2 As Integer = 0
                ' Compares this row's Blaze value with every other non-new row, skipping itself by
                ' position. It stops at the first duplicate, so at most one duplicate message
                ' appears per row.
                For Each Row2 As DataGridViewRow In dgvPaymentItemMap.Rows
                    If Not Row2.IsNewRow And Not Row = currentRow2 Then

                        If Row2.Cells(blazepaymentItemIdx).FormattedValue.ToString.Trim.ToUpper = sourceValue Then

                            MessageBox.Show("The blaze Payment '" &
                                            Row2.Cells(blazepaymentItemIdx).FormattedValue.ToString.Trim &
                                            "' is already in the cross reference table.")
                            returnValue = False
                            dgvPaymentItemMap.CurrentCell = dgvPaymentItemMap.Rows(Row).Cells(blazepaymentItemIdx)
                            dgvPaymentItemMap.BeginEdit(True)
                            Exit For

                        End If
                    End If
                    currentRow2 += 1
                Next

                ' Ends the scan at the first failing row, so messages appear for only that one
                ' row.
                If returnValue = False Then
                    Exit For
                End If
            End If
        Next
        If Not allEntriesComplete Then
            If MessageBox.Show("Not all items have a QB Payment Item Selected" & vbLf & vbLf &
                               "Are all entries correct?", "Entry Warning", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) = DialogResult.No Then

                returnValue = False
            End If
        End If
        Return returnValue


    End Function

    ''' <summary>
    ''' Any data error in a cell, such as a combo value that no list entry holds, replaces the value
    ''' with "". In a combo column that shows the placeholder. Because a handler is attached, the
    ''' grid does not show its default error dialog.
    ''' </summary>
    Private Sub dgvPaymentItemMap_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles dgvPaymentItemMap.DataError

        dgvPaymentItemMap.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = ""

    End Sub

#End Region

End Class
