''' <summary>
''' CommonClass groups plain data holders for configuration entries, error and report records and
''' run summaries, together with a date-editing column for DataGridView. The calendar types form a
''' chain: CalendarColumn makes CalendarCell its template, the cell names CalendarEditingControl as
''' its EditType, and when editing starts the grid hosts that control while InitializeEditingControl
''' copies the cell's date into it. Each change in the picker marks the control changed and tells
''' the grid the cell is dirty, and the grid then reads the text back through the formatted-value
''' members. SummaryList builds SummaryItem rows and turns an optional date into short-date text.
''' </summary>
Public Class CommonClass

#Region "Config Settings Classes"

    ''' Structure for one Config element
    Public Class ConfigItem

        Public Property ConfigName As String
        Public Property ConfigDescription As String
        Public Property ConfigDataType As String
        Public Property ConfigDataMinLength As Integer
        Public Property ConfigDataMaxLength As Integer
        Public Property ConfigDataEncrypted As Boolean

        ''' <summary>
        ''' ConfigDataEncrypted is not set here, so it stays at the Boolean default of False.
        ''' </summary>
        Public Sub New()
            ConfigName = ""
            ConfigDescription = ""
            ConfigDataType = ""
            ConfigDataMinLength = 0
            ConfigDataMaxLength = 0
        End Sub

    End Class

#End Region

#Region "Log Classes"

    Public Class ErrorItem

        Public Property LineNumber As Integer
        Public Property Status As String
        Public Property Message As String

        Public Sub New()
            LineNumber = 0
            Status = ""
            Message = ""
        End Sub

    End Class

    Public Class ReportItem

        Public Property Title As String
        Public Property ReportFileName As String
        Public Property DataFileName As String
        Public Property Expires As Boolean
        Public Property ExpireDate As Date

        ''' <summary>
        ''' Only Title is initialised: ReportFileName and DataFileName stay Nothing, Expires is
        ''' False and ExpireDate holds the Date default.
        ''' </summary>
        Public Sub New()
            Title = ""
        End Sub
    End Class

    Public Class SummaryList
        Public Property ItemList As List(Of SummaryItem)
        Public Sub New()
            ItemList = New List(Of SummaryItem)
        End Sub
        ''' <summary>
        ''' When processDate has no value, ProcessDate keeps the empty string from the SummaryItem
        ''' constructor; otherwise it becomes the date in the current culture's short format.
        ''' </summary>
        Public Sub Add(entity As String, store As String, process As String, processDate As Nullable(Of Date), msg As String)
            Dim newSummaryItem As SummaryItem = New SummaryItem
            newSummaryItem.Entity = entity
            newSummaryItem.StoreID = store
            newSummaryItem.Process = process
            If processDate.HasValue Then newSummaryItem.ProcessDate = processDate.Value.ToShortDateString
            newSummaryItem.Message = msg
            ItemList.Add(newSummaryItem)
        End Sub
    End Class

    Public Class SummaryItem
        Public Property Entity As String
        Public Property StoreID As String
        Public Property Process As String
        Public Property ProcessDate As String
        Public Property Message As String

        Public Sub New()
            Entity = ""
            StoreID = ""
            Process = ""
            ProcessDate = ""
            Message = ""
        End Sub

    End Class

#End Region

#Region "Grid Calendar Classes"

    Public Class CalendarColumn
        Inherits DataGridViewColumn
        Public Sub New()
            ' The CalendarCell passed here becomes the column's cell template, so cells created
            ' for this column are copies of it.
            MyBase.New(New CalendarCell)
        End Sub

        Public Overrides Property CellTemplate() As DataGridViewCell
            Get
                Return MyBase.CellTemplate
            End Get
            Set(ByVal value As DataGridViewCell)
                ' Ensure that the cell used for the template is a CalendarCell.
                If value IsNot Nothing AndAlso Not value.[GetType]().IsAssignableFrom(GetType(CalendarCell)) Then
                    Throw New InvalidCastException("Must be a CalendarCell")
                End If
                ' A Nothing template passes the check above and is handed to the base unchanged.
                MyBase.CellTemplate = value
            End Set
        End Property
    End Class

    Public Class CalendarCell
        Inherits DataGridViewTextBoxCell

        Public Sub New()
            ' Use the short date format.
            Me.Style.Format = "d"
        End Sub

        Public Overrides Sub InitializeEditingControl(ByVal rowIndex As Integer, ByVal initialFormattedValue As Object, ByVal dataGridViewCellStyle As DataGridViewCellStyle)
            ' Set the value of the editing control to the current cell value.
            MyBase.InitializeEditingControl(rowIndex, initialFormattedValue, dataGridViewCellStyle)
            ' The grid builds its editing control from EditType, so the cast holds as long as
            ' EditType returns CalendarEditingControl; the base call has to run first because it
            ' positions and styles that control.
            Dim ctl As CalendarEditingControl = DirectCast(Me.DataGridView.EditingControl, CalendarEditingControl)

            ' An empty cell opens on DefaultNewRowValue, which is the current date and time.
            If Me.Value Is Nothing Then
                ctl.Value = CDate(Me.DefaultNewRowValue)
            Else
                ctl.Value = CDate(Me.Value)
            End If
        End Sub

        Public Overrides ReadOnly Property EditType() As Type
            Get
                ' Return the type of the editing control that CalendarCell uses.
                Return GetType(CalendarEditingControl)
            End Get
        End Property

        ''' <summary>
        ''' Reporting DateTime lets the grid convert the picker's short-date text back into a
        ''' DateTime value for the cell.
        ''' </summary>
        Public Overrides ReadOnly Property ValueType() As Type
            Get
                ' Return the type of the value that CalendarCell contains.
                Return GetType(DateTime)
            End Get
        End Property

        Public Overrides ReadOnly Property DefaultNewRowValue() As Object
            Get
                ' Use the current date and time as the default value.
                Return DateTime.Now
            End Get
        End Property
    End Class

    Public Class CalendarEditingControl
        Inherits DateTimePicker
        Implements IDataGridViewEditingControl
        Private dataGridViewControl As DataGridView
        ''' <summary>
        ''' Set to True by OnValueChanged and read or reset by the grid through
        ''' EditingControlValueChanged.
        ''' </summary>
        Private valueIsChanged As Boolean = False
        Private rowIndexNum As Integer

        Public Sub New()
            Me.Format = DateTimePickerFormat.[Short]
        End Sub

        Public Property EditingControlFormattedValue() As Object Implements IDataGridViewEditingControl.EditingControlFormattedValue
            Get
                ' The text uses the current culture's short date pattern, matching the cell's "d"
                ' format, so the time of day is dropped.
                Return Me.Value.ToShortDateString()
            End Get
            Set(ByVal value As Object)
                Try
                    ' This will throw an exception of the string is 
                    ' null, empty, or not in the format of a date.
                    Me.Value = DateTime.Parse(CStr(value))
                Catch generatedExceptionName As Exception
                    ' In the case of an exception, just use the default
                    ' value so we're not left with a null value.
                    Me.Value = DateTime.Now
                End Try
            End Set
        End Property

        ''' <summary>
        ''' The context argument is ignored; the result is the same text as the
        ''' EditingControlFormattedValue getter.
        ''' </summary>
        Public Function GetEditingControlFormattedValue(ByVal context As DataGridViewDataErrorContexts) As Object Implements IDataGridViewEditingControl.GetEditingControlFormattedValue
            Return Me.Value.ToShortDateString()
        End Function

        ''' <summary>
        ''' Only the font and the calendar's fore and back colours are copied from the cell style;
        ''' alignment and padding are not applied.
        ''' </summary>
        Public Sub ApplyCellStyleToEditingControl(ByVal dataGridViewCellStyle As DataGridViewCellStyle) Implements IDataGridViewEditingControl.ApplyCellStyleToEditingControl
            Me.Font = dataGridViewCellStyle.Font
            Me.CalendarForeColor = dataGridViewCellStyle.ForeColor
            Me.CalendarMonthBackground = dataGridViewCellStyle.BackColor
        End Sub

        Public Property EditingControlRowIndex() As Integer Implements IDataGridViewEditingControl.EditingControlRowIndex
            Get
                Return rowIndexNum
            End Get
            Set(ByVal value As Integer)
                rowIndexNum = value
            End Set
        End Property

        ''' <summary>
        ''' Masking with Keys.KeyCode strips modifier bits, so Shift+Left still matches Left and
        ''' stays in the picker. Prior and Next are the Page Up and Page Down keys. Any other key,
        ''' such as Tab, goes to the picker only when the grid does not want it: if
        ''' dataGridViewWantsInputKey is True the result is False.
        ''' </summary>
        Public Function EditingControlWantsInputKey(ByVal key As Keys, ByVal dataGridViewWantsInputKey As Boolean) As Boolean Implements IDataGridViewEditingControl.EditingControlWantsInputKey

            ' Let the DateTimePicker handle the keys listed.
            Select Case key And Keys.KeyCode
                Case Keys.Left, Keys.Up, Keys.Down, Keys.Right, Keys.Prior
                    Return True
                Case Keys.[Next], Keys.[End], Keys.Home
                    Return True
                Case Else
                    Return Not dataGridViewWantsInputKey
            End Select
        End Function

        Public Sub PrepareEditingControlForEdit(ByVal selectAll As Boolean) Implements IDataGridViewEditingControl.PrepareEditingControlForEdit
            ' No preparation needs to be done.
        End Sub

        ''' <summary>
        ''' False tells the grid to leave the control where it is when the value changes.
        ''' </summary>
        Public ReadOnly Property RepositionEditingControlOnValueChange() As Boolean Implements IDataGridViewEditingControl.RepositionEditingControlOnValueChange
            Get
                Return False
            End Get
        End Property

        Public Property EditingControlDataGridView() As DataGridView Implements IDataGridViewEditingControl.EditingControlDataGridView
            Get
                Return dataGridViewControl
            End Get
            Set(ByVal value As DataGridView)
                dataGridViewControl = value
            End Set
        End Property

        Public Property EditingControlValueChanged() As Boolean Implements IDataGridViewEditingControl.EditingControlValueChanged
            Get
                Return valueIsChanged
            End Get
            Set(ByVal value As Boolean)
                valueIsChanged = value
            End Set
        End Property

        Public ReadOnly Property EditingPanelCursor() As Cursor Implements IDataGridViewEditingControl.EditingPanelCursor
            Get
                ' The editing panel shows the picker's own cursor.
                Return MyBase.Cursor
            End Get
        End Property

        Protected Overrides Sub OnValueChanged(ByVal eventargs As EventArgs)
            ' Notify the DataGridView that the contents of the cell have changed.
            valueIsChanged = True
            ' The call goes through EditingControlDataGridView, so the grid must already be
            ' assigned when any value change reaches here. Marking the cell dirty lets the grid
            ' commit the new date.
            Me.EditingControlDataGridView.NotifyCurrentCellDirty(True)
            MyBase.OnValueChanged(eventargs)
        End Sub
    End Class

#End Region

End Class
