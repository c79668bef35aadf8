Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization

''' <summary>
''' Shared grid, path, parsing, XML settings and log helpers. As a Module, its members are callable
''' without qualification inside the namespace.
''' </summary>
Public Module CommonMethod


    ''' <summary>
    ''' Inserts a New Column of type CheckboxColumn to the Grid Columns Collection
    ''' </summary>
    ''' <param name="Grid">
    ''' Grid (DataGridView) - (IN)
    ''' </param>
    ''' <param name="colIdx">
    ''' Column Index Number - (IN)
    ''' </param>
    ''' <param name="colName">
    ''' Column Name - (IN)
    ''' </param>
    ''' <param name="colDataName">
    ''' Data Name - (IN)
    ''' </param>
    ''' <param name="colReadOnly">
    ''' Read Only Flag - (IN)
    ''' </param>
    ''' <param name="colVisible">
    ''' Visible Flag - (IN)
    ''' </param>
    ''' <param name="colMinWidth">
    ''' Minimum Width Value - (IN)
    ''' </param>
    ''' <param name="fillMode">
    ''' Column Width Mode (Fill or AllCells) - (IN)
    ''' </param>
    ''' <param name="toolTip">
    ''' ToolTip (optional) - (IN)
    ''' </param>
    Public Sub InsertGridCheckboxColumn(ByVal Grid As DataGridView, ByVal colIdx As Integer, ByVal colName As String, ByVal colDataName As String,
                                        ByVal colReadOnly As Boolean, ByVal colVisible As Boolean,
                                        ByVal colMinWidth As Integer, ByVal fillMode As String, Optional toolTip As String = "", Optional sortCol As Boolean = True)
        Dim newCheckbxCol As DataGridViewCheckBoxColumn = New DataGridViewCheckBoxColumn

        newCheckbxCol.Name = colName
        ' DataPropertyName must match a property or column of the grid's DataSource for the cell
        ' to bind. An empty name leaves the column unbound.
        newCheckbxCol.DataPropertyName = colDataName
        newCheckbxCol.ReadOnly = colReadOnly
        ' The header text sits top-centre, over the boxes.
        newCheckbxCol.HeaderCell.Style.Alignment = DataGridViewContentAlignment.TopCenter
        ' fillMode is compared case-insensitively. Any value other than "FILL", including an empty
        ' string, gives AllCells sizing.
        If UCase(fillMode) = "FILL" Then
            newCheckbxCol.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        Else
            newCheckbxCol.AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
        End If
        newCheckbxCol.Visible = colVisible
        newCheckbxCol.MinimumWidth = colMinWidth
        ' An empty or Nothing tooltip leaves the column's tooltip unchanged.
        If Not String.IsNullOrEmpty(toolTip) Then
            newCheckbxCol.ToolTipText = toolTip
        End If
        If sortCol Then
            newCheckbxCol.SortMode = DataGridViewColumnSortMode.Automatic
        Else
            newCheckbxCol.SortMode = DataGridViewColumnSortMode.NotSortable
        End If
        ' colIdx must lie from 0 to the current column count, or Insert throws
        ' ArgumentOutOfRangeException. Columns at or after colIdx shift one place right.
        Grid.Columns.Insert(colIdx, newCheckbxCol)

    End Sub

    ''' <summary>
    ''' Inserts a New Column of type TextColumn to the Grid Columns Collection
    ''' </summary>
    ''' <param name="Grid">
    ''' Grid (DataGridView) - (IN)
    ''' </param>
    ''' <param name="colIdx">
    ''' Column Index Number - (IN)
    ''' </param>
    ''' <param name="colName">
    ''' Column Name - (IN)
    ''' </param>
    ''' <param name="colDataName">
    ''' Data Name - (IN)
    ''' </param>
    ''' <param name="colReadOnly">
    ''' Read Only Flag - (IN)
    ''' </param>
    ''' <param name="colVisible">
    ''' Visible Flag - (IN)
    ''' </param>
    ''' <param name="colMinWidth">
    ''' Minimum Width Value - (IN)
    ''' </param>
    ''' <param name="fillMode">
    ''' Column Width Mode (Fill or AllCells) - (IN)
    ''' </param>
    ''' <param name="toolTip">
    ''' ToolTip (optional) - (IN)
    ''' </param>
    Public Sub InsertGridTextColumn(ByVal Grid As DataGridView, ByVal colIdx As Integer, ByVal colName As String, ByVal colDataName As String,
                                    ByVal colReadOnly As Boolean, ByVal colVisible As Boolean,
                                    ByVal colMinWidth As Integer, ByVal fillMode As String, Optional toolTip As String = "", Optional sortCol As Boolean = True, Optional align As String = "")
        ' Same setup as the checkbox column, plus an optional alignment applied to both header and
        ' cells.
        Dim newTextCol As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn

        newTextCol.Name = colName
        newTextCol.DataPropertyName = colDataName
        newTextCol.ReadOnly = colReadOnly
        If UCase(fillMode) = "FILL" Then
            newTextCol.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        Else
            newTextCol.AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
        End If
        newTextCol.Visible = colVisible
        newTextCol.MinimumWidth = colMinWidth
        If Not String.IsNullOrEmpty(toolTip) Then
            newTextCol.ToolTipText = toolTip
        End If
        ' align is trimmed and upper-cased, so " left " matches. Any other value, including the
        ' empty default, keeps the grid's default alignment. align must not be Nothing, since Trim
        ' is called on it.
        If align.Trim.ToUpper = "LEFT" Then
            newTextCol.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
            newTextCol.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
        ElseIf align.Trim.ToUpper = "CENTER" Then
            newTextCol.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            newTextCol.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        ElseIf align.Trim.ToUpper = "RIGHT" Then
            newTextCol.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            newTextCol.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        End If
        If sortCol Then
            newTextCol.SortMode = DataGridViewColumnSortMode.Automatic
        Else
            newTextCol.SortMode = DataGridViewColumnSortMode.NotSortable
        End If
        ' Same index rule as the other inserts: colIdx from 0 to the column count.
        Grid.Columns.Insert(colIdx, newTextCol)

    End Sub

    ''' <summary>
    ''' Inserts a New Column of type Combobox to the Grid Columns Collection
    ''' </summary>
    ''' <param name="Grid">
    ''' Grid (DataGridView) - (IN)
    ''' </param>
    ''' <param name="colIdx">
    ''' Column Index Number - (IN)
    ''' </param>
    ''' <param name="colName">
    ''' Column Name - (IN)
    ''' </param>
    ''' <param name="colDataName">
    ''' Data Name - (IN)
    ''' </param>
    ''' <param name="colReadOnly">
    ''' Read Only Flag - (IN)
    ''' </param>
    ''' <param name="colVisible">
    ''' Visible Flag - (IN)
    ''' </param>
    ''' <param name="colMinWidth">
    ''' Minimum Width Value - (IN)
    ''' </param>
    ''' <param name="fillMode">
    ''' Column Width Mode (Fill or AllCells) - (IN)
    ''' </param>
    ''' <param name="toolTip">
    ''' ToolTip (optional) - (IN)
    ''' </param>
    Public Sub InsertGridComboBoxColumn(ByVal Grid As DataGridView, ByVal colIdx As Integer, ByVal colName As String, ByVal colDataName As String,
                                    ByVal colReadOnly As Boolean, ByVal colVisible As Boolean,
                                    ByVal colMinWidth As Integer, ByVal fillMode As String, Optional toolTip As String = "", Optional sortCol As Boolean = True)
        ' The column carries no items of its own. Each cell gets its list through
        ' SetupComboboxCell.
        Dim newComboBoxColumn As DataGridViewComboBoxColumn = New DataGridViewComboBoxColumn

        newComboBoxColumn.Name = colName
        newComboBoxColumn.DataPropertyName = colDataName
        newComboBoxColumn.ReadOnly = colReadOnly
        If UCase(fillMode) = "FILL" Then
            newComboBoxColumn.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        Else
            newComboBoxColumn.AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
        End If
        newComboBoxColumn.Visible = colVisible
        newComboBoxColumn.MinimumWidth = colMinWidth
        If Not String.IsNullOrEmpty(toolTip) Then
            newComboBoxColumn.ToolTipText = toolTip
        End If
        If sortCol Then
            newComboBoxColumn.SortMode = DataGridViewColumnSortMode.Automatic
        Else
            newComboBoxColumn.SortMode = DataGridViewColumnSortMode.NotSortable
        End If
        Grid.Columns.Insert(colIdx, newComboBoxColumn)

    End Sub

    ''' <summary>
    ''' Binds one combo cell to a key/value list: the Key is stored as the cell value and the Value
    ''' is shown. CellObj must be a DataGridViewComboBoxCell, or DirectCast throws
    ''' InvalidCastException.
    ''' </summary>
    Public Function SetupComboboxCell(ByVal CellObj As Object, ByVal KVPList As List(Of KeyValuePair(Of String, String)), ByVal DefaultID As String) As DataGridViewComboBoxCell
        Dim comboBoxCell As DataGridViewComboBoxCell = DirectCast(CellObj, DataGridViewComboBoxCell)

        comboBoxCell.DataSource = KVPList
        ' These strings name the KeyValuePair properties, so they must stay "Key" and "Value".
        comboBoxCell.ValueMember = "Key"
        comboBoxCell.DisplayMember = "Value"
        ' DefaultID is a key, not display text. An empty or Nothing DefaultID leaves the cell's
        ' current value in place.
        If Not String.IsNullOrEmpty(DefaultID) Then
            comboBoxCell.Value = DefaultID
        End If

        Return comboBoxCell

    End Function

    ''' <summary>
    ''' Inserts a New Column of type CalendarColumn to the Grid Columns Collection
    ''' </summary>
    ''' <param name="Grid">
    ''' Grid (DataGridView) - (IN)
    ''' </param>
    ''' <param name="colIdx">
    ''' Column Index Number - (IN)
    ''' </param>
    ''' <param name="colName">
    ''' Column Name - (IN)
    ''' </param>
    ''' <param name="colDataName">
    ''' Data Name - (IN)
    ''' </param>
    ''' <param name="colReadOnly">
    ''' Read Only Flag - (IN)
    ''' </param>
    ''' <param name="colVisible">
    ''' Visible Flag - (IN)
    ''' </param>
    ''' <param name="colMinWidth">
    ''' Minimum Width Value - (IN)
    ''' </param>
    ''' <param name="fillMode">
    ''' Column Width Mode (Fill or AllCells) - (IN)
    ''' </param>
    ''' <param name="toolTip">
    ''' ToolTip (optional) - (IN)
    ''' </param>
    ''' <param name="sortCol">
    ''' Sort Column when clicked (optional) - (IN)
    ''' </param>
    Public Sub InsertGridCalendarColumn(ByVal Grid As DataGridView, ByVal colIdx As Integer, ByVal colName As String, ByVal colDataName As String,
                                        ByVal colReadOnly As Boolean, ByVal colVisible As Boolean,
                                        ByVal colMinWidth As Integer, ByVal fillMode As String, Optional toolTip As String = "", Optional sortCol As Boolean = True)
        ' Dates in this column are edited through the DateTimePicker-based types in CommonClass.
        Dim newCalendarCol As CommonClass.CalendarColumn = New CommonClass.CalendarColumn

        newCalendarCol.Name = colName
        newCalendarCol.DataPropertyName = colDataName
        newCalendarCol.ReadOnly = colReadOnly
        If UCase(fillMode) = "FILL" Then
            newCalendarCol.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        Else
            newCalendarCol.AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
        End If
        newCalendarCol.Visible = colVisible
        newCalendarCol.MinimumWidth = colMinWidth
        If Not String.IsNullOrEmpty(toolTip) Then
            newCalendarCol.ToolTipText = toolTip
        End If
        If sortCol Then
            newCalendarCol.SortMode = DataGridViewColumnSortMode.Automatic
        Else
            newCalendarCol.SortMode = DataGridViewColumnSortMode.NotSortable
        End If
        Grid.Columns.Insert(colIdx, newCalendarCol)

    End Sub

    ''' <summary>
    ''' Adds a New Column to the Grid Columns Collection
    ''' </summary>
    ''' <param name="Grid">
    ''' Grid (DataGridView) - (IN)
    ''' </param>
    ''' <param name="colNum">
    ''' Column Index Number - (IN)
    ''' </param>
    ''' <param name="colName">
    ''' Column Name - (IN)
    ''' </param>
    ''' <param name="colDataName">
    ''' Data Name - (IN)
    ''' </param>
    ''' <param name="colReadOnly">
    ''' Read Only Flag - (IN)
    ''' </param>
    ''' <param name="colVisible">
    ''' Visible Flag - (IN)
    ''' </param>
    ''' <param name="colMinWidth">
    ''' Minimum Width Value - (IN)
    ''' </param>
    ''' <param name="fillMode">
    ''' Column Width Mode (Fill or AllCells) - (IN)
    ''' </param>
    ''' <param name="toolTip">
    ''' ToolTip (optional) - (IN)
    ''' </param>
    ''' <param name="sortCol">
    ''' Sort Column when clicked (optional) - (IN)
    ''' </param>
    Public Sub AddGridColumn_OLD(ByVal Grid As DataGridView, ByVal colNum As Integer, ByVal colName As String, ByVal colDataName As String,
                                 ByVal colReadOnly As Boolean, ByVal colVisible As Boolean,
                                 ByVal colMinWidth As Integer, ByVal fillMode As String, Optional toolTip As String = "", Optional sortCol As Boolean = True)
        ' Changes an existing column rather than inserting one, so colNum must already be a valid
        ' index. It also turns on AllowUserToDeleteRows for the whole grid, not just this column.
        Grid.Columns(colNum).Name = colName
        Grid.Columns(colNum).DataPropertyName = colDataName
        Grid.Columns(colNum).ReadOnly = colReadOnly
        Grid.AllowUserToDeleteRows = True
        If UCase(fillMode) = "FILL" Then
            Grid.Columns(colNum).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        Else
            Grid.Columns(colNum).AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
        End If
        Grid.Columns(colNum).Visible = colVisible
        Grid.Columns(colNum).MinimumWidth = colMinWidth
        If Not String.IsNullOrEmpty(toolTip) Then
            Grid.Columns(colNum).ToolTipText = toolTip
        End If
        If sortCol Then
            Grid.Columns(colNum).SortMode = DataGridViewColumnSortMode.Automatic
        Else
            Grid.Columns(colNum).SortMode = DataGridViewColumnSortMode.NotSortable
        End If

    End Sub

    ''' <summary>
    ''' File Path and Filename field concatenation with delimiter logic
    ''' </summary>
    ''' <param name="filePath">
    ''' File Path - (IN)
    ''' </param>
    ''' <param name="fileName">
    ''' File Name - (IN)
    ''' </param>
    ''' <param name="delimiter">
    ''' File Path delimiter = "\" - (IN)
    ''' </param>
    Public Function BuildFullFilename(ByVal filePath As String, fileName As String, Optional delimiter As String = "\")

        ' Example: "C:\Data " and " x.csv" give "C:\Data\x.csv". "C:\Data\" and "x.csv" give the
        ' same result, since a trailing delimiter is not doubled.
        Dim myFile As String = Trim(filePath)
        If myFile.Length > 0 Then
            If myFile.Substring(myFile.Length - 1) = delimiter Then
                myFile += Trim(fileName)
            Else
                myFile += delimiter & Trim(fileName)
            End If
        Else
            ' An empty or blank path returns the trimmed file name alone.
            myFile = Trim(fileName)
        End If

        Return myFile

    End Function

    ''' <summary>
    ''' Add List Element for Settings List
    ''' </summary>
    ''' <param name="SettingsList">
    ''' Settings List (List of CommonClass.ConfigItem) - (IN)
    ''' </param>
    ''' <param name="cfgName">
    ''' Config Field Name (String) - (IN)
    ''' </param>
    ''' <param name="cfgDescription">
    ''' Config Field Description (String) - (IN)
    ''' </param>
    ''' <param name="cfgDataType">
    ''' Config Field Data Type (String) - (IN)
    ''' </param>
    ''' <param name="cfgDataMinLength">
    ''' Config Field Minimum Data Length (Integer) - (IN)
    ''' </param>
    ''' <param name="cfgDataMaxLength">
    ''' Config Field Maximum Data Length (Integer) - (IN)
    ''' </param>
    Public Sub AddListItem(ByVal SettingsList As List(Of CommonClass.ConfigItem), ByVal cfgName As String, ByVal cfgDescription As String,
                           ByVal cfgDataType As String,
                           Optional cfgDataMinLength As Integer = 0,
                           Optional cfgDataMaxLength As Integer = 0)

        ' Negative lengths are floored to 0, the same value the optional parameters default to.
        If cfgDataMinLength < 0 Then
            cfgDataMinLength = 0
        End If
        If cfgDataMaxLength < 0 Then
            cfgDataMaxLength = 0
        End If
        Dim newConfigItem As CommonClass.ConfigItem = New CommonClass.ConfigItem

        newConfigItem.ConfigName = cfgName
        newConfigItem.ConfigDescription = cfgDescription
        newConfigItem.ConfigDataType = cfgDataType
        newConfigItem.ConfigDataMinLength = cfgDataMinLength
        newConfigItem.ConfigDataMaxLength = cfgDataMaxLength
        ' Names are not checked for duplicates. A repeated cfgName adds a second item.
        SettingsList.Add(newConfigItem)

    End Sub

    ''' <summary>
    ''' Path and Filename field concatenation
    ''' </summary>
    Public Function BuildPathAndFileName(ByVal Path As String, ByVal File As String)

        Dim myPath As String = Trim(Path)

        ' Unlike BuildFullFilename, the path must not be empty or blank: Substring(-1) throws
        ' ArgumentOutOfRangeException. The delimiter here is always "\".
        If myPath.Substring(myPath.Length - 1) = "\" Then
            myPath += Trim(File)
        Else
            myPath += "\" & Trim(File)
        End If

        Return myPath

    End Function

    ''' <summary>
    ''' Returns User Name
    ''' </summary>
    Public Function GetUserName(Optional fullName As Boolean = False) As String

        If fullName Then
            ' The name is returned exactly as My.User gives it, domain part included.
            Return My.User.Name

        ElseIf TypeOf (My.User.CurrentPrincipal) Is System.Security.Principal.WindowsPrincipal Then

            ' A Windows principal name has the form "DOMAIN\login", so element 1 is the login. A
            ' name without a backslash has only element 0, and indexing throws
            ' IndexOutOfRangeException.
            Dim UserString() As String = Split(My.User.Name, "\")
            Dim UserLogin As String = UserString(1)
            Return UserLogin

        Else

            ' For other principals the name is returned unchanged.
            Return My.User.Name

        End If

    End Function

    ''' <summary>
    ''' Parse CSV Record (ex. Transaction record:  "ColName", "ColData"...)
    ''' </summary>
    ''' <param name="msetuprec">
    ''' CSV String - (IN)
    ''' </param>
    ''' <returns>
    ''' List of Column Data (String) - (OUT)
    ''' </returns>
    Public Function ParseCSVRec(ByVal msetuprec As String) As List(Of String)
        ' Splits a whole record into fields. Example: "\"a,b\",c" gives "a,b" and "c". An empty
        ' record gives an empty list.
        Dim dataList As List(Of String) = New List(Of String)
        Dim fieldVal As String = ""
        Dim myRec As String = msetuprec
        Dim QBOCtrl As Boolean = False

        ' Each SplitString call removes at least one character from myRec, so the loop ends. A
        ' trailing comma produces no empty last field.
        While myRec.Length > 0
            If QBOCtrl Then
                fieldVal = SplitString(myRec, "=", Chr(34), "~")
                QBOCtrl = False
            Else
                fieldVal = SplitString(myRec, ",", Chr(34), "~")
            End If
            dataList.Add(fieldVal)

        End While

        Return dataList

    End Function

    ''' <summary>
    ''' Handles the string parsing with respect to double-quotes
    ''' </summary>
    ''' <param name="fullString">
    ''' Entire string for parsing - (IN, OUT)
    ''' </param>
    ''' <param name="primaryDelim">
    ''' (optional) Field string delimiter - (IN)
    ''' </param>
    ''' <param name="secondaryDelim">
    ''' (optional) Field string delimiter secondary - (IN)
    ''' </param>
    ''' <param name="replaceDelim">
    ''' (optional) Replace string delimiter - (IN)
    ''' </param>
    ''' <returns>
    ''' Field string adjusted for delimiters and double-quotes - (OUT)
    ''' </returns>
    Public Function SplitString(ByRef fullString As String, Optional ByVal primaryDelim As String = ",", Optional secondaryDelim As String = Chr(34), Optional replaceDelim As String = "~") As String

        ' Returns the next field and removes it, with its delimiter, from fullString (ByRef).
        ' Example: "\"a,b\",c" returns "a,b" and leaves "c". Quoting is recognised only when the
        ' quote is the very first character of the remaining text.
        Dim leftString As String = ""
        ' With no delimiter left, the rest is the last field, returned as is with any quotes, and
        ' fullString becomes "".
        If fullString.IndexOf(primaryDelim) < 0 Then
            leftString = fullString
            fullString = ""
        Else
            ' A leading quote marks a quoted field. The opening quote is dropped, and each
            ' delimiter before the closing quote is swapped for replaceDelim so the Split below
            ' does not cut the field.
            If fullString.IndexOf(secondaryDelim) = 0 Then
                fullString = fullString.Substring(1)
                ' The closing quote must exist. Without it idx is -1, and IndexOf with a negative
                ' count throws ArgumentOutOfRangeException.
                Dim idx As Integer = fullString.IndexOf(secondaryDelim)
                While fullString.IndexOf(primaryDelim, 0, idx) >= 0
                    ' Start 1 and count 1 replace only the first delimiter in the string. While
                    ' the loop condition holds, that delimiter lies inside the quotes.
                    fullString = Replace(fullString, primaryDelim, replaceDelim, 1, 1)
                End While
                ' Drops the closing quote, so the delimiter after it now ends the field.
                fullString = fullString.Remove(fullString.IndexOf(secondaryDelim), 1)
            End If
            ' CChar uses only the first character of primaryDelim for the split.
            leftString = fullString.Split(CChar(primaryDelim))(0)
            If leftString.IndexOf(replaceDelim) >= 0 Then
                ' Every replaceDelim in the field turns back into primaryDelim, so replaceDelim
                ' must not occur in real data.
                leftString = Replace(leftString, replaceDelim, primaryDelim)
            End If
            ' Removes the field plus the one delimiter character after it; a last field with no
            ' delimiter after it leaves nothing.
            fullString = If(leftString.Length < fullString.Length, fullString.Substring(leftString.Length + 1), "")
        End If

        Return leftString

    End Function

    Public Function MakeSimpleElem(ByVal doc As XmlDocument, ByVal tagName As String, ByVal tagVal As String) As XmlElement
        ' The element is created but not attached; the caller must append it. InnerText escapes
        ' characters such as < and &.
        Dim newElem As XmlElement = doc.CreateElement(tagName)
        newElem.InnerText = tagVal
        Return newElem
    End Function

    ''' <summary>
    ''' Serializes Object to XML and writes to the configuration file located at the specified path.
    ''' </summary>
    ''' <typeparam name="T">Identifies the Class structure</typeparam>
    ''' <param name="obj">Object to be written to XML</param>
    ''' <param name="sConfigFilePath">Configuration file path and name</param>
    Public Sub Serialize(Of T)(ByVal obj As T, ByVal sConfigFilePath As String)
        ' XmlWriter.Create with a path creates or overwrites the file, so any earlier settings
        ' file is replaced.
        Dim serializer As XmlSerializer = New XmlSerializer(GetType(T))
        Dim settings As XmlWriterSettings = New XmlWriterSettings
        settings.Indent = True
        settings.CloseOutput = True
        Dim writer As XmlWriter = XmlWriter.Create(sConfigFilePath, settings)
        serializer.Serialize(writer, obj)
        writer.Flush()
        writer.Close()

    End Sub

    ''' <summary>
    ''' Deserializes XML to object from configuration file.
    ''' </summary>
    ''' <param name="xml">The full filename of the configuration file.</param>
    ''' <typeparam name="T">The type of object represented in XML.</typeparam>
    ''' <returns>Deserialized object, or Nothing if the file cannot be deserialized</returns>
    Public Function Deserialize(Of T)(ByVal xml As String) As T
        Dim serializer As XmlSerializer = New XmlSerializer(GetType(T))
        ' FileMode.Open throws FileNotFoundException for a missing file rather than returning
        ' Nothing.
        ' The file is closed however the read ends, a malformed file included.
        Using stream As FileStream = New FileStream(xml, FileMode.Open)
            Dim reader = New XmlTextReader(stream)
            ' A DTD in the file raises XmlException instead of being processed.
            reader.DtdProcessing = DtdProcessing.Prohibit
            ' CanDeserialize checks only that the root element matches T. Errors below the root still
            ' surface as exceptions from Deserialize.
            If serializer.CanDeserialize(reader) Then
                Dim obj As T = CType(serializer.Deserialize(reader), T)
                reader.Close()
                Return obj
            Else
                reader.Close()
                ' For a reference type this is a null reference. For a value type T it is that type's
                ' default.
                Return Nothing
            End If
        End Using
    End Function

    ''' <summary>
    ''' Handles the generic condition for Logging text into the logfile
    ''' </summary>
    ''' <param name="logFilename">
    ''' logFilename (String) - Full filename (Path & name) - (IN)
    ''' </param>
    ''' <param name="logMessage">
    ''' logMessage (String) - Message that you want to write in the logfile - (IN)
    ''' </param>
    ''' <param name="errorLog">
    ''' errorLog (Boolean) - (OPTIONAL) Flag to override function defaults for new log commence and end times - (IN)
    ''' </param>
    Public Sub LogEntry(ByVal logFilename As String, ByVal logMessage As String, Optional errorLog As Boolean = False)

        Dim newLogFile As Boolean = False
        ' Existence is checked before FileMode.Append, which creates a missing file. The start
        ' line goes only into a file that did not exist before this call.
        If Not File.Exists(logFilename) Then
            newLogFile = True
        End If
        ' The login is the part after "DOMAIN\", or the whole name when it has no domain part.
        Dim UserString() As String = Split(My.User.Name, "\")
        Dim UserLogin As String = UserString(UserString.Length - 1)
        If errorLog Then
            ' Line layout is "| login |  Error      |message". "Error" and "Processing" are padded
            ' to the same 11 characters so the columns line up.
            logMessage = "| " & UserLogin & " |  Error      |" & logMessage
        Else
            logMessage = "| " & UserLogin & " |  Processing |" & logMessage
        End If
        Using sw As StreamWriter = New StreamWriter(File.Open(logFilename, FileMode.Append))
            If newLogFile Then
                If errorLog Then
                    ' The Date.Now prefix follows the current culture, while the date in the start
                    ' line is fixed as MM/dd/yyyy.
                    sw.WriteLine(Date.Now & " -- Start Error Log for " & Date.Now.ToString("MM/dd/yyyy") & " --")
                Else
                    sw.WriteLine(Date.Now & " -- Start Log for " & Date.Now.ToString("MM/dd/yyyy") & " --")
                End If
            End If
            sw.WriteLine(Date.Now & " " & logMessage)
            sw.Close()
        End Using

    End Sub

    ''' <summary>
    ''' Handles the generic condition for Logging text into the logfile
    ''' </summary>
    ''' <param name="logFilename">
    ''' logFilename (String) - Full filename (Path & name) - (IN)
    ''' </param>
    ''' <param name="Headerline">
    ''' Headerline (String) - Header line written when the logfile is new - (IN)
    ''' </param>
    ''' <param name="LogLine">
    ''' LogLine (String) - Line that you want to write in the logfile - (IN)
    ''' </param>
    Public Sub TransactionLogEntry(ByVal logFilename As String, ByVal Headerline As String, ByVal LogLine As String)

        Dim newLogFile As Boolean = False
        ' Headerline is written only when the file did not exist before the call. A different
        ' header passed later never changes an existing file.
        If Not File.Exists(logFilename) Then
            newLogFile = True
        End If

        Using sw As StreamWriter = New StreamWriter(File.Open(logFilename, FileMode.Append))
            If newLogFile Then
                sw.WriteLine(Headerline)
            End If
            ' Each call appends exactly one line after the optional header.
            sw.WriteLine(LogLine)
            sw.Close()
        End Using

    End Sub


End Module
