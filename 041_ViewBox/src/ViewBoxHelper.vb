' Finds data source types in the dlls that sit beside the executing assembly, and models view
' classes whose column layouts, icons and editor tables come from a Datasource. It also keeps a
' shared in-memory registry of those classes, loaded from and saved to the ViewBox_Classes table
' as XML. ViewBoxList scans the dlls once, on first use of the class, and CreateDatabaseByTypename
' instantiates a registered type by its full name. A [Class] keeps three column sets; a pending
' ColumnAutorefresh flag defers building them until one is first read while the Datasource is
' usable. ClassList.Initialize fills the registry and calls RefreshStructured only after every
' class is in the list.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms

Public Class ViewBoxList
    ''' <summary>
    ''' Maps "Database." plus a type's full name to that type. Lookups ignore case under the current
    ''' culture, so two types whose names differ only in case share one key.
    ''' </summary>
    Private Shared ReadOnly List As New Dictionary(Of String, Type)(StringComparer.CurrentCultureIgnoreCase)
    Private Shared ReadOnly AssembliesDirectory As String
    ''' <summary>
    ''' Every discovered type is appended here, duplicates included, unlike the keyed dictionary.
    ''' </summary>
    Public Shared ReadOnly ListTypes As New List(Of Type)()

    ''' <summary>
    ''' Get the database object by a typename from a dll which is part of the executable ViewBox
    ''' </summary>
    Public Shared Function CreateDatabaseByTypename(ByVal typename As String) As IDatasource
        ' Callers pass the bare full type name; the prefix matches the form the keys are stored
        ' in. An unknown name gives Nothing, and so does a type that cannot be cast to
        ' IDatasource.
        Dim key = "Database." & typename
        If List.ContainsKey(key) Then
            Return TryCast(Activator.CreateInstance(List.Item(key)), IDatasource)
        Else
            Return Nothing
        End If
    End Function

    Private Shared Sub AddItemFromAssemblyPath(ByVal assemblyPath As String)
        Dim HasInterfaceIDatasource = True
        ' Any exception, such as a dll that is not a loadable .NET assembly, is swallowed, so such
        ' a file adds nothing and the scan goes on with the next file.
        Try
            ' load Assembly and get all Types which implement IDatasource and have a parameterless constructor
            Dim q = From t In Reflection.Assembly.Load(New Reflection.AssemblyName() With {
                .Name = System.IO.Path.GetFileNameWithoutExtension(assemblyPath),
                .CodeBase = assemblyPath}).GetExportedTypes() Where t.GetInterfaces().Contains(GetType(IDatasource)) AndAlso t.GetConstructor(Type.EmptyTypes) IsNot Nothing
            For Each p As Type In q
                Dim key As String = ""
                ListTypes.Add(p)
                ' Every type the query yields already implements IDatasource, so this comparison
                ' is True and each key gets the "Database." prefix.
                If HasInterfaceIDatasource = p.GetInterfaces().Contains(GetType(IDatasource)) Then key = "Database."
                key = key & p.FullName
                ' A full name already present, compared case-insensitively, keeps its first
                ' registration, while ListTypes already holds the repeated type.
                If Not List.ContainsKey(key) Then List.Add(key, p)
            Next p
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Runs once, before the first use of any shared member. It scans only the top level of the
    ''' executing assembly's directory, and does nothing if that directory does not exist.
    ''' </summary>
    Shared Sub New()
        ' Add the knwon Databases
        AssembliesDirectory = AssemblyHelper.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly())

        Dim di As New System.IO.DirectoryInfo(AssembliesDirectory)
        If di.Exists Then
            Dim dllFiles As System.IO.FileInfo() = di.GetFiles("*.dll")

            For Each fi In dllFiles
                ' look for types in all found dll files
                AddItemFromAssemblyPath(fi.FullName)
            Next fi
        End If
    End Sub

End Class

Public Class [Class]
    Implements IViewBox
    Implements ICloneable

    ''' <summary>
    ''' NotSpecified shares ClassArea's value and Tile shares DetailArea's, so GetEditorRead treats
    ''' each pair identically.
    ''' </summary>
    Public Enum ColumnOriginEnum
        ClassArea
        DetailArea
        LinkArea
        NotSpecified = ClassArea
        Tile = DetailArea
    End Enum

    Private _datasource As New Datasource
    Private ReadOnly _columnsClassArea As New Columns

    Private WithEvents _columnsDetailArea As New Columns
    Private WithEvents _columnsLinkArea As New Columns

    ''' <summary>
    ''' Runs when the Standard flag of the detail or link columns changes, unless a column refresh
    ''' is still pending.
    ''' </summary>
    Private Sub _columns_StandardChanged(sender As Object, e As EventArgs) Handles _columnsDetailArea.StandardChanged, _columnsLinkArea.StandardChanged
        If ColumnAutorefresh = True Then Return

        Dim senderColumns As Columns = TryCast(sender, Columns)
        ' Standard means the area reuses the class area's column list. Otherwise it gets its own
        ' list of clones, so later edits to those columns leave the class area's columns
        ' untouched.
        If senderColumns.Standard Then
            senderColumns.List = Me.ColumnsClassArea.List
        Else
            senderColumns.List = New List(Of Column)
            For Each col As Column In Me.ColumnsClassArea.List
                Dim clone As Column = DirectCast(col.Clone, Column)
                senderColumns.List.Add(clone)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Resets the class to empty content, but keeps Guid, Name and Description. The two default
    ''' hidden fields are restored after the Datasource reset, which also restores them.
    ''' </summary>
    Public Sub Clear()
        ConnectedClasses.Clear()
        StructuredClasses.Clear()
        ActionsClassArea.Clear()
        ActionsLinkArea.Clear()
        _columnsClassArea.Clear()
        _columnsDetailArea.Clear()
        _columnsLinkArea.Clear()
        ColumnAutorefresh = False
        Datasource = New Datasource
        NotVisibleFields.Clear()
        NotVisibleFields.AddRange({"SOLROTIAConnection", "SOLROTIAConnectedGUID"})
    End Sub
    Public Property Guid As String = "" Implements IViewBox.Guid
    Public Property Name As String = "" Implements IViewBox.Name
    Public Property Description As String = "" Implements IViewBox.Description

    <IgnoreSave()>
    <Browsable(False)>
    Public Property DoubleclickActionClassArea As Action

    <IgnoreSave()>
    <Browsable(False)>
    Public Property DoubleclickActionLinkArea As Action

    ''' <summary>
    ''' The three column getters share one lazy rule. While ColumnAutorefresh is set and the
    ''' Datasource reports Ok, the first read builds all column sets.
    ''' </summary>
    <IgnoreSave()>
    <Browsable(False)>
    Public ReadOnly Property ColumnsClassArea As Columns
        Get
            If ColumnAutorefresh = True Then
                If Datasource IsNot Nothing Then
                    If Datasource.Ok Then
                        ' The flag must be cleared before RefreshColumns runs. That method reads
                        ' ColumnsClassArea, and with the flag still set this getter would call
                        ' RefreshColumns again without end.
                        ColumnAutorefresh = False
                        RefreshColumns()
                    End If
                End If
            End If
            Return _columnsClassArea
        End Get
    End Property

    <IgnoreSave()>
    <Browsable(False)>
    Public ReadOnly Property ColumnsDetailArea As Columns
        Get
            If ColumnAutorefresh = True Then
                If Datasource IsNot Nothing Then
                    If Datasource.Ok Then
                        ColumnAutorefresh = False
                        RefreshColumns()
                    End If
                End If
            End If
            Return _columnsDetailArea
        End Get
    End Property

    <IgnoreSave()>
    <Browsable(False)>
    Public ReadOnly Property ColumnsLinkArea As Columns
        Get
            If ColumnAutorefresh = True Then
                If Datasource IsNot Nothing Then
                    If Datasource.Ok Then
                        ColumnAutorefresh = False
                        RefreshColumns()
                    End If
                End If
            End If
            Return _columnsLinkArea
        End Get
    End Property

    ''' <summary>
    ''' Returns Nothing when no icon is assigned or the stored GUID no longer matches an icon in
    ''' IconList.
    ''' </summary>
    Public Function GetPicture(ByVal width As Integer, ByVal height As Integer) As Bitmap
        Dim bmp As Bitmap = Nothing
        If Not String.IsNullOrEmpty(_iconGuid) Then
            Dim iconItem = IconList.GetIconByGuid(_iconGuid)
            If iconItem IsNot Nothing Then bmp = iconItem.Picture(width, height)
        End If
        Return bmp
    End Function

    Private _iconGuid As String = ""
    <Browsable(False)>
    Public Property IconGuid As String
        Get
            Return _iconGuid
        End Get
        Set(ByVal value As String)
            _iconGuid = value
        End Set
    End Property

    ''' <summary>
    ''' Exposes the icon by name for display and edit, while only the GUID is stored. An empty name
    ''' clears the icon, and so does a name IconList does not know.
    ''' </summary>
    <Category("Global_Category_Appearance")>
    <DisplayName("Class_Icon_DisplayName")>
    <Description("Class_Icon_Description")>
    <IgnoreSave()>
    <ListIcons()>
    Public Property Icon As String
        Get
            If Not String.IsNullOrEmpty(_iconGuid) Then
                Dim iconItem = IconList.GetIconByGuid(_iconGuid)
                If iconItem IsNot Nothing Then Return iconItem.Name
            End If
            Return ""
        End Get
        Set(value As String)
            If String.IsNullOrEmpty(value) Then
                _iconGuid = ""
                Return
            End If
            Dim iconItem = IconList.GetIconByName(value)
            If iconItem Is Nothing Then
                _iconGuid = ""
                Return
            End If
            _iconGuid = iconItem.Guid
        End Set
    End Property

    <Browsable(False)>
    <IgnoreSave()>
    Public Property Datasource As Datasource
        Get
            Return _datasource
        End Get
        Set(ByVal value As Datasource)
            _datasource = value

            NotVisibleFields.Clear()
            NotVisibleFields.AddRange({"SOLROTIAConnection", "SOLROTIAConnectedGUID"})
        End Set
    End Property

    <Browsable(False)>
    Public ReadOnly ConnectedClasses As New List(Of ConnectedClass)

    <Browsable(False)>
    Public ReadOnly StructuredClasses As New List(Of StructuredClass)

    <Browsable(False)>
    Public ReadOnly NotVisibleFields As New List(Of String)

    <Browsable(False)>
    Public ReadOnly ActionsClassArea As New List(Of ActionItem)

    <Browsable(False)>
    Public ReadOnly ActionsLinkArea As New List(Of ActionItem)

    <Browsable(False)>
    Public ColumnAutorefresh As Boolean = False

    ''' <summary>
    ''' Refreshes the columns and adds new columns if there in new views
    ''' </summary>
    Public Sub RefreshColumns()
        If Datasource Is Nothing Then Return

        Dim fields As List(Of IField) = Datasource.Fields(Datasource.ViewOriginEnum.ViewRead)
        _columnsClassArea.RefreshColumns(fields, NotVisibleFields, False)
        If _columnsDetailArea.Standard Then
            _columnsDetailArea.List = ColumnsClassArea.List
        Else
            _columnsDetailArea.RefreshColumns(fields, NotVisibleFields, False)
        End If
        If _columnsLinkArea.Standard Then
            _columnsLinkArea.List = ColumnsClassArea.List
        Else
            _columnsLinkArea.RefreshColumns(fields, NotVisibleFields, False)
        End If
    End Sub

    ''' <summary>
    ''' Refreshes the structured classes
    ''' This has to be done after converting XML to ClassList.List. In this state List(0) is valid and can be accessed
    ''' </summary>
    Public Sub RefreshStructured()
        For Each [structure] As StructuredClass In StructuredClasses
            [structure].RefreshStructured()
        Next
    End Sub

    ''' <summary>
    ''' MemberwiseClone is a shallow copy, so the clone and the original share the same column,
    ''' action and class lists.
    ''' </summary>
    Private Function CloneIntern() As Object Implements ICloneable.Clone
        Return MemberwiseClone()
    End Function

    Public Function Clone() As IViewBox Implements IViewBox.Clone
        Return TryCast(CloneIntern(), IViewBox)
    End Function

    ''' <summary>
    ''' The copy gets all settings of this class through an XML round trip, but keeps the fresh GUID
    ''' from NewClass and takes the given name.
    ''' </summary>
    Public Function Copy(ByVal nameClass As String) As [Class]
        Dim cls As [Class] = ClassList.NewClass()
        cls.ColumnAutorefresh = False
        ' Despite its name, oldGuid holds the newly generated GUID of the copy. The XML load
        ' overwrites Guid, so the line after the load restores it.
        Dim oldGuid As String = cls.Guid
        XmlUtils.XmlToClass(XmlUtils.ClassToXml(Me), cls)
        cls.Guid = oldGuid
        cls.Name = nameClass
        ' change guid of class id in structuredclasses
        For Each [structure] As StructuredClass In cls.StructuredClasses
            For Each cl As StructuredClassItem In [structure].Classes
                ' Structured-class entries that pointed at this source class are redirected to the
                ' copy's own GUID.
                If cl.Guid.Equals(Guid) Then cl.ChangeGuid(oldGuid)
            Next
        Next
        Return cls
    End Function

    ''' <summary>
    ''' Returns Nothing without a data source. Otherwise it reads at most Datasource.MaxRows rows,
    ''' filtered by the caller's where text and ordered by the class area's sort columns, and logs
    ''' the elapsed time at Trace level.
    ''' </summary>
    Public Function GetData(Optional ByVal where As String = "") As DataTable
        If Datasource Is Nothing Then Return Nothing

        Dim begin = Now

        Dim sort As String = GetSort()

        Dim dt = Datasource.Read(Datasource.MaxRows, where, sort)

        LogHelper.Log(LogHelper.LogLevel.Trace, $"Class({Name}).GetData", Now.Subtract(begin))

        Return dt
    End Function

    Private Function GetSort() As String
        Dim sort As String = ""

        ' Only visible columns with SortOrder above zero take part, in ascending SortOrder.
        ' Example: attribute 5 with SortOrder 1 Descending and "Name" with SortOrder 2 Ascending
        ' give "[SOLROTIAAttribute5] DESC, [Name] ASC". With no such column the result is "".
        Dim list As IEnumerable(Of Column) = ColumnsClassArea.List.Where(Function(c) c.SortOrder > 0 AndAlso c.Visible).OrderBy(Function(c) c.SortOrder)
        For Each col As Column In list
            Dim item As String
            ' A column bound to an attribute number is sorted by its generated attribute column,
            ' whatever its Name is.
            If col.Attribute > 0 Then
                item = "[SOLROTIAAttribute" & col.Attribute.ToString & "]" + IIf(col.SortType = Column.SortTypeEnum.Descending, " DESC", " ASC")
            Else
                item = "[" & col.Name & "]" + IIf(col.SortType = Column.SortTypeEnum.Descending, " DESC", " ASC")
            End If

            If sort.Length > 0 Then sort += ", "
            sort += item
        Next
        Return sort
    End Function

    Public Function GetDataFieldsRead() As List(Of IField)
        Return Datasource.Fields(Datasource.ViewOriginEnum.ViewRead)
    End Function

    ''' <summary>
    ''' Builds a property-grid style table with one row per column to show, holding its display
    ''' name, the Column object and the value from the record whose index equals solrotiaGuid.
    ''' </summary>
    Public Function GetEditorRead(ByVal solrotiaGuid As String, ByVal columnOrigin As ColumnOriginEnum) As DataTable
        Dim begin = Now
        Dim dt As New DataTable()

        dt.Columns.Add("DisplayName", GetType(String))
        dt.Columns.Add("Value", GetType(Object))
        dt.Columns.Add("Column", GetType(Column))

        Dim guidEscaped As String = Replace(solrotiaGuid, "'", "''")
        Dim dtClass As DataTable
        ' Single quotes in the GUID are doubled before it goes into the filter. A non-string index
        ' is cast to VarChar(max) so it can be compared with the text GUID.
        If Datasource.IndexType = GetType(String) Then
            dtClass = Datasource.Read(0, $"WHERE [{Datasource.Index}]='{guidEscaped}'", "")
        Else
            dtClass = Datasource.Read(0, $"WHERE CAST([{Datasource.Index}] As VarChar(max))='{guidEscaped}'", "")
        End If

        Dim columnList As New List(Of Column)
        ' An enum value outside the three areas leaves the list empty, which gives a table with no
        ' rows.
        Select Case columnOrigin
            Case ColumnOriginEnum.ClassArea
                columnList = Me.ColumnsClassArea.List
            Case ColumnOriginEnum.DetailArea
                columnList = Me.ColumnsDetailArea.List
            Case ColumnOriginEnum.LinkArea
                columnList = Me.ColumnsLinkArea.List
        End Select

        For Each col As Column In columnList
            ' Hidden columns never appear. Example: an invisible column with Editable No is left
            ' out, while an invisible column with any other non-hidden Editable value is shown so
            ' it can be edited.
            If (col.Visible AndAlso col.Editable <> Column.EditableEnum.Hidden) OrElse (col.Editable <> Column.EditableEnum.No AndAlso col.Editable <> Column.EditableEnum.Hidden) Then
                Dim dr As DataRow = dt.Rows.Add()
                dr("DisplayName") = If(col.AliasName.Length > 0, col.AliasName, col.Name)
                dr("Column") = col
                ' Value stays DBNull when no record matched or the record has no column of that
                ' name. Only the first matching record is used.
                If dtClass IsNot Nothing AndAlso dtClass.Rows.Count > 0 Then
                    If dtClass.Columns.Contains(col.Name) Then
                        dr("Value") = dtClass(0)(col.Name)
                    End If
                End If
            End If
        Next

        ' Marks every row Unchanged, so later edits by the caller can be told apart through each
        ' row's RowState.
        dt.AcceptChanges()
        LogHelper.Log(LogHelper.LogLevel.Trace, $"Class({Name}).GetEditorRead", Now.Subtract(begin))
        Return dt
    End Function

    ''' <summary>
    ''' Reads the matching record directly from the write view, with the same quoting and cast rules
    ''' as GetEditorRead. It tags the table with the write view's name under the "TABLE" extended
    ''' property.
    ''' </summary>
    Public Function GetEditorWrite(ByVal solrotiaGuid As String) As DataTable
        Dim begin = Now
        Dim dt As DataTable = Nothing
        Try
            Dim guidEscaped As String = Replace(solrotiaGuid, "'", "''")
            Dim sql As String
            If Datasource.IndexType = GetType(String) Then
                sql = $"SELECT * FROM {Datasource.ViewWrite} WHERE [{Datasource.Index}]='{guidEscaped}'"
            Else
                sql = $"SELECT * FROM {Datasource.ViewWrite} WHERE CAST([{Datasource.Index}] AS VarChar(max))='{guidEscaped}'"
            End If
            dt = Datasource.Read(sql, False)
            dt.ExtendedProperties.Add("TABLE", Datasource.ViewWrite)

        Catch ex As Exception

        End Try
        LogHelper.Log(LogHelper.LogLevel.Trace, $"Class({Name}).GetEditorWrite", Now.Subtract(begin))
        Return dt
    End Function
End Class

Public Class ClassList

    ''' <summary>
    ''' Shared registry of loaded classes. The lookups below match GUID and name ordinally, ignoring
    ''' case.
    ''' </summary>
    Public Shared List As New List(Of [Class])
    Friend Shared ListGuids As New List(Of String)

    ''' <summary>
    ''' Initializes the setting from database
    ''' </summary>
    Friend Shared Function Initialize() As Boolean
        ' Clears the class list, then returns False when no settings data source exists or the
        ' read returns Nothing.
        ClassList.List.Clear()

        If ViewBoxSettings.Datasource Is Nothing Then Return False

        ' read the datasets
        Dim sql = "SELECT "
        ' Outside full license mode only the first two classes by name are loaded.
        If ViewBoxSettings.LicenseMode <> ViewBoxSettings.LicenseModeEnum.Full Then
            sql += "TOP 2 "
        End If
        sql += "* FROM ViewBox_Classes ORDER BY Name"
        Dim dt As DataTable = ViewBoxSettings.Datasource.Read(sql, True)
        If dt Is Nothing Then
            Return False
        End If

        ' Add GUID's fist to show boxes
        For Each dr As DataRow In dt.Rows
            ' All GUIDs are registered before any XML is parsed. A row whose XML fails to parse is
            ' removed again below, so the GUID list ends up matching the loaded classes.
            ClassList.ListGuids.Add(CStr(dr("GUID")))
        Next
        ' than add the workbooks
        For Each dr As DataRow In dt.Rows
            Dim cls As [Class] = Nothing
            Dim success = XmlUtils.XmlToClass(CStr(dr("Data")), cls)
            If success Then
                ' The table's GUID, Name and Description columns take precedence over whatever the
                ' XML held.
                cls.Guid = dr("GUID")
                cls.Name = dr("Name")
                cls.Description = dr("Description")
                ClassList.List.Add(cls)
            Else
                ClassList.ListGuids.Remove(CStr(dr("GUID")))
            End If
        Next

        ' This runs only after every class is loaded, because refreshing structured classes relies
        ' on the complete list.
        For Each cls As [Class] In ClassList.List
            cls.RefreshStructured()
        Next

        Return True
    End Function

    ''' <summary>
    ''' Returns the first class whose GUID matches, ignoring case, or Nothing.
    ''' </summary>
    Public Shared Function GetClassByGuid(ByVal classGuid As String) As [Class]
        Dim cls As [Class] = Nothing
        If ClassList.List IsNot Nothing Then
            Dim found As IEnumerable(Of [Class]) = ClassList.List.Where(Function(t) t.Guid.Equals(classGuid, StringComparison.OrdinalIgnoreCase))
            If found.Count > 0 Then cls = found(0)
        End If
        Return cls
    End Function

    Public Shared Function GetClassByName(ByVal className As String) As [Class]
        Dim cls As [Class] = Nothing
        If ClassList.List IsNot Nothing Then
            Dim found As IEnumerable(Of [Class]) = ClassList.List.Where(Function(t) t.Name.Equals(className, StringComparison.OrdinalIgnoreCase))
            If found.Count > 0 Then cls = found(0)
        End If
        Return cls
    End Function

    ''' <summary>
    ''' The GUID is wrapped in braces and upper-cased. ColumnAutorefresh is set, so columns are
    ''' built on first access once a data source is Ok.
    ''' </summary>
    Public Shared Function NewClass() As [Class]
        Dim cls As New [Class] With {
            .Guid = "{" & Guid.NewGuid().ToString.ToUpper & "}",
            .Name = "New",
            .Description = "",
            .ColumnAutorefresh = True
        }
        Return cls
    End Function

    ''' <summary>
    ''' An XML serialization failure shows an error box and returns False before anything changes.
    ''' Otherwise the in-memory list is updated first, so it holds the class even if the database
    ''' write then fails.
    ''' </summary>
    Public Shared Function SaveToDb(ByVal cls As [Class]) As Boolean
        Dim xml = XmlUtils.ClassToXml(cls)
        If String.IsNullOrEmpty(xml) Then
            MsgBox(My.Resources.Language.Msg_ErrorCreateClassXml, vbCritical, My.Resources.Language.Global_Title)
            Return False
        End If

        Dim idx As Integer = ClassList.List.FindIndex(Function(t) t.Guid.Equals(cls.Guid, StringComparison.OrdinalIgnoreCase))
        If idx < 0 Then ClassList.List.Add(cls) Else ClassList.List(idx) = cls

        Dim sql As String
        ' An existing GUID row is updated and a new one inserted. Apostrophes in every text value
        ' are doubled for the SQL literal.
        If ExistsInDb(cls) Then
            sql = "UPDATE ViewBox_Classes SET Name='" & Datasource.Apo2DblApo(cls.Name) & "', Description='" & Datasource.Apo2DblApo(cls.Description) & "', Data='" & Datasource.Apo2DblApo(xml) & "' WHERE GUID='" & Replace(cls.Guid, "'", "''") & "'"
        Else
            sql = "INSERT INTO ViewBox_Classes (GUID, Name, Description, Data) VALUES ('" & Replace(cls.Guid, "'", "''") & "','" & Datasource.Apo2DblApo(cls.Name) & "','" & Datasource.Apo2DblApo(cls.Description) & "','" & Datasource.Apo2DblApo(xml) & "')"
        End If

        ' Success means the statement affected at least one row.
        Return ViewBoxSettings.Datasource.Execute(sql, True) > 0
    End Function

    ''' <summary>
    ''' Removes every in-memory class with that GUID. When the database has no such row, the call
    ''' counts as successful without running a delete.
    ''' </summary>
    Public Shared Function DeleteFromDb(ByVal cls As [Class]) As Boolean
        If Exists(cls) Then ClassList.List.RemoveAll(Function(t) t.Guid.Equals(cls.Guid, StringComparison.OrdinalIgnoreCase))

        If ExistsInDb(cls) Then
            Dim sql = "DELETE FROM ViewBox_Classes WHERE GUID='" & Replace(cls.Guid, "'", "''") & "'"
            Return ViewBoxSettings.Datasource.Execute(sql, True) > 0
        Else
            Return True
        End If
    End Function

    Private Shared Function ExistsInDb(ByVal cls As [Class]) As Boolean
        ' Counts ViewBox_Classes rows with the class's GUID.
        Return ViewBoxSettings.Datasource.Count("ViewBox_Classes", "WHERE GUID='" & Replace(cls.Guid, "'", "''") & "'") > 0
    End Function

    Public Shared Function Exists(ByVal cls As [Class]) As Boolean
        Return ClassList.List.Where(Function(t) t.Guid.Equals(cls.Guid, StringComparison.OrdinalIgnoreCase)).Any
    End Function

    Public Shared Function Exists(ByVal guid As String) As Boolean
        Return ClassList.List.Where(Function(t) t.Guid.Equals(guid, StringComparison.OrdinalIgnoreCase)).Any
    End Function

End Class
