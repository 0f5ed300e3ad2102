' Wraps one row of a structured class tree as a dynamic view-model node. DataRow columns and a few
' fixed properties are exposed through DynamicObject member binding and a string indexer, with
' change notification. Nodes are normally built by CreateNodeFromData. It copies the key, index,
' preview, configured columns and icon from a source row into a new row of the parent view model's
' StructureDataTable, and resolves attribute-origin fields through the connected class's column
' list. Child nodes load one level ahead: expanding a node fills Connected for each of its
' children whose Connected is still Nothing, so those children can already report IsEmpty.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Dynamic
Imports System.Runtime.CompilerServices
Imports System.Windows
Imports System.Windows.Input
Imports ViewBox.Commands

Namespace ViewModels
  Public Class StructuredClassNodeViewModel
    Inherits DynamicObject
    Implements DPS.FrameWork.MVVM.ViewModelBase.IViewModel
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' With a StructuredClassItem, the node takes the class-area actions the current Windows user
    ''' may execute and wraps the class's double-click action as a command. Its Row is then left for
    ''' the caller to set, as CreateNodeFromData does. Without one, the node builds its own table
    ''' with the four SOLROTIA string columns, only the key marked visible, and starts on a fresh
    ''' detached row of it.
    ''' </summary>
    Public Sub New(sci As StructuredClassItem, scnvm As StructuredClassViewModel, mwvm As MainWindowViewModel)
      _Structured = sci
      _Main = scnvm
      _mwViewModel = mwvm
      If sci IsNot Nothing Then
        Dim cls As [Class] = sci.Class
        For Each ai As ActionItem In cls.ActionsClassArea.Where(Function(a1) a1.CanExecute(Environment.UserName))
          Actions.Add(New ActionViewModel(ai, ActionInformation.CallingEnum.NotSet))
        Next
        If cls.DoubleclickActionClassArea IsNot Nothing Then
          RowDoubleClickCommand = New ActionCommand(cls.DoubleclickActionClassArea, ActionInformation.CallingEnum.NotSet)
        End If
      Else
        Dim dtStructure As New DataTable
        dtStructure.Columns.Add("SOLROTIAStructuredKey", GetType(String)).ExtendedProperties.Add("Visible", True)
        dtStructure.Columns.Add("SOLROTIAStructuredIndex", GetType(String)).ExtendedProperties.Add("Visible", False)
        dtStructure.Columns.Add("SOLROTIAPreview", GetType(String)).ExtendedProperties.Add("Visible", False)
        dtStructure.Columns.Add("SOLROTIAConnectedGUID", GetType(String)).ExtendedProperties.Add("Visible", False)
        ' Assigning Row also caches the table's Columns, which the indexer, Count and the dynamic
        ' members read.
        Row = dtStructure.NewRow()
      End If
    End Sub

    Private _Parent As StructuredClassNodeViewModel = Nothing
    Public Property Parent As StructuredClassNodeViewModel
      Get
        Return _Parent
      End Get
      Set(value As StructuredClassNodeViewModel)
        _Parent = value
      End Set
    End Property
    Private _Structured As StructuredClassItem
    Public ReadOnly Property Structured As StructuredClassItem
      Get
        Return _Structured
      End Get
    End Property
    ''' <summary>
    ''' Nothing for nodes built without a StructuredClassItem, in which case TryGetMember returns
    ''' Nothing for ClassName and ClassGuid.
    ''' </summary>
    Public ReadOnly Property [Class] As [Class]
      Get
        Return Structured?.Class
      End Get
    End Property
    Private _Main As StructuredClassViewModel
    Public ReadOnly Property Main As StructuredClassViewModel
      Get
        Return _Main
      End Get
    End Property
    Private _row As DataRow = Nothing
    Public Property Row As DataRow
      Get
        Return _row
      End Get
      Set(value As DataRow)
        ' Columns is re-cached from the new row's table only when the row actually changes;
        ' assigning the same row again does nothing.
        If value IsNot _row Then
          _row = value
          _columns = _row.Table.Columns
        End If
      End Set
    End Property
    Private _columns As DataColumnCollection
    Public ReadOnly Property Columns As DataColumnCollection
      Get
        Return _columns
      End Get
    End Property
    ''' <summary>
    ''' Reads return Nothing for a name that is not a column instead of throwing. Writes raise
    ''' PropertyChanged under the column name only when the value differs, compared with the shared
    ''' Object.Equals so boxed values such as 5 and 5 count as equal.
    ''' </summary>
    Default Public Property Item(ByVal name As String) As Object
      Get
        If Columns.Contains(name) Then
          Return Row(name)
        Else
          Return Nothing
        End If
      End Get
      Set(ByVal value As Object)
        If Not Equals(Row(name), value) Then
          Row(name) = value
          OnPropertyChanged(name)
        End If
      End Set
    End Property
    Public ReadOnly Property Count As Integer
      Get
        Return Columns.Count
      End Get
    End Property

    Private _mwViewModel As MainWindowViewModel
    ''' <summary>
    ''' Set to True by the parent's LoadConnected when none of this node's connected classes
    ''' produced a kept row.
    ''' </summary>
    Private _isEmpty As Boolean = False
    Public Property IsEmpty As Boolean
      Get
        Return _isEmpty
      End Get
      Set(value As Boolean)
        If value <> _isEmpty Then
          _isEmpty = value
          OnPropertyChanged("IsEmpty")
        End If
      End Set
    End Property

    Private _isExpanded As Boolean
    Public Property IsExpanded As Boolean
      Get
        Return _isExpanded
      End Get
      Set(value As Boolean)
        ' Expanding loads the grandchildren before the flag flips and the change is raised, so
        ' listeners see filled child lists. Collapsing keeps loaded data. When Connected is
        ' Nothing, this node's own children were never loaded and nothing is loaded.
        If value <> _isExpanded Then
          If value AndAlso _connected IsNot Nothing Then
            LoadConnected()
          End If
          _isExpanded = value
          OnPropertyChanged("IsExpanded")
        End If
      End Set
    End Property

    Private _IconGuid As String
    Public Property IconGuid As String
      Get
        Return _IconGuid
      End Get
      Set(value As String)
        ' Raises no change notification, so the value has to be in place before a binding reads
        ' it, as CreateNodeFromData does at creation.
        _IconGuid = value
      End Set
    End Property

    Private _connected As ObservableCollection(Of StructuredClassNodeViewModel)
    Public Property Connected As ObservableCollection(Of StructuredClassNodeViewModel)
      Get
        Return _connected
      End Get
      Set(value As ObservableCollection(Of StructuredClassNodeViewModel))
        If value IsNot _connected Then
          _connected = value
          OnPropertyChanged("Connected")
        End If
      End Set
    End Property

    Private _actions As List(Of ActionViewModel)
    Public Property Actions As List(Of ActionViewModel)
      Get
        ' Created on first read, so the constructor can add actions through this getter.
        If _actions Is Nothing Then _actions = New List(Of ActionViewModel)
        Return _actions
      End Get
      Set(value As List(Of ActionViewModel))
        _actions = value
        OnPropertyChanged("Actions")
      End Set
    End Property

    Private _RowDoubleClickCommand As ICommand = Nothing
    Public Property RowDoubleClickCommand As ICommand
      Get
        Return _RowDoubleClickCommand
      End Get
      Set(value As ICommand)
        _RowDoubleClickCommand = value
      End Set
    End Property

    Private _connectedClasses As ObservableCollection(Of ConnectedClassViewModel)
    ''' <summary>
    ''' Returns the structured index column, stored as a string by CreateNodeFromData. LoadConnected
    ''' passes it to ConnectedClass.GetData as the key. It is empty when no row is set.
    ''' </summary>
    Public ReadOnly Property DpsGuid As String
      Get
        If Row IsNot Nothing Then
          Return Row("SOLROTIAStructuredIndex").ToString
        Else
          Return String.Empty
        End If
      End Get
    End Property
    Public Property ConnectedClasses As ObservableCollection(Of ConnectedClassViewModel)
      Get
        ' Built once, on first read. The first entry is a built-in detail entry made from an empty
        ' ConnectedClass captioned "Detailbereich", with its detail view visible and the flag
        ' True. Then comes one entry per connected class of this node's class, with the flag
        ' False. Later reads return the same collection until the setter replaces it.
        If _connectedClasses Is Nothing Then
          Dim ccvm As New ObservableCollection(Of ConnectedClassViewModel)

          Dim internalDetail = New ConnectedClassViewModel(New ConnectedClass("", "", "", "Detailbereich"), [Class], _mwViewModel, True, Main, Me) With {.DetailViewVisibility = Visibility.Visible}
          ccvm.Add(internalDetail)

          For Each cc As ConnectedClass In [Class].ConnectedClasses
            Dim connectedViewModel = New ConnectedClassViewModel(cc, [Class], _mwViewModel, False, Main, Me)
            ccvm.Add(connectedViewModel)
          Next
          _connectedClasses = ccvm
        End If

        Return _connectedClasses
      End Get
      Set(value As ObservableCollection(Of ConnectedClassViewModel))
        _connectedClasses = value
        OnPropertyChanged("ConnectedClasses")
      End Set
    End Property

    Public Overrides Function GetDynamicMemberNames() As IEnumerable(Of String)
      ' The six fixed names come first, followed by every column name of the row's table;
      ' TryGetMember answers all of them.
      Dim memberNames As New List(Of String)(New String() {"Connected", "IsEmpty", "IsExpanded", "Columns", "ClassName", "ClassGuid"})

      For Each c As DataColumn In Columns
        memberNames.Add(c.ColumnName)
      Next

      Return memberNames
    End Function

    Public Overrides Function TryGetMember(ByVal binder As GetMemberBinder, ByRef result As Object) As Boolean
      ' Lowercasing lets the fixed members match any casing. The column lookup also uses the
      ' lowercased name and relies on DataColumnCollection name lookups being case-insensitive
      ' when names are unique.
      Dim membername As String = binder.Name.ToLower()
      Select Case membername
        Case "Connected".ToLower
          result = Connected
        Case "IsEmpty".ToLower
          result = IsEmpty
        Case "IsExpanded".ToLower
          result = IsExpanded
        Case "Columns".ToLower
          result = Columns
        Case "ClassName".ToLower
          result = [Class]?.Name
        Case "ClassGuid".ToLower
          result = [Class]?.Guid
        Case Else
          If Columns.Contains(membername) Then
            ' DBNull is turned into Nothing so bindings see an empty value.
            If IsDBNull(Row(membername)) Then
              result = Nothing
            Else
              result = Row(membername)
            End If
          Else
            result = Nothing
          End If
      End Select
      ' Always reports success, so an unknown member yields Nothing rather than a binder
      ' exception.
      Return True
    End Function

    Public Overrides Function TrySetMember(ByVal binder As SetMemberBinder, ByVal value As Object) As Boolean
      Dim membername As String = binder.Name.ToLower
      ' Only Connected, IsEmpty and IsExpanded are settable by name; ClassName, ClassGuid and
      ' Columns fall through to the column branch. Setting IsExpanded this way triggers the same
      ' loading as the property.
      Select Case membername
        Case "Connected".ToLower
          Connected = CType(value, ObservableCollection(Of StructuredClassNodeViewModel))
        Case "IsEmpty".ToLower
          IsEmpty = value
        Case "IsExpanded".ToLower
          IsExpanded = value
        Case Else
          ' Column writes keep the caller's casing and always raise PropertyChanged, unlike the
          ' indexer. A name that is not a column goes to DynamicObject, whose default returns
          ' False, so the dynamic assignment raises a binder error.
          If Columns.Contains(binder.Name) Then
            Row(binder.Name) = value
            OnPropertyChanged(binder.Name)
          Else
            Return MyBase.TrySetMember(binder, value)
          End If
      End Select
      Return True
    End Function

    Public Overrides Function TryConvert(ByVal binder As ConvertBinder, ByRef result As Object) As Boolean
      ' A cast to INotifyPropertyChanged returns the node itself, and a cast to any type the
      ' column collection can be assigned to returns Columns. Anything else is left to
      ' DynamicObject.
      If binder.Type = GetType(INotifyPropertyChanged) Then
        result = Me
        Return True
      ElseIf Columns IsNot Nothing AndAlso binder.Type.IsAssignableFrom(Columns.GetType) Then
        result = Columns
        Return True
      Else
        Return MyBase.TryConvert(binder, result)
      End If
    End Function

    ''' <summary>
    ''' For each child still unloaded (Connected is Nothing), the method gives it an empty list,
    ''' then walks the structured class's enabled non-main classes ordered by Order and then Name. A
    ''' class contributes only if the child's class has a connected class with the same Guid,
    ''' compared case-insensitively. That connected class's rows for the child's index are queried,
    ''' and kept rows become nodes in that order.
    ''' </summary>
    Private Sub LoadConnected()
      Dim connectedAdded As Boolean = False
      For Each c As StructuredClassNodeViewModel In Connected
        If c.Connected Is Nothing Then
          c.Connected = New ObservableCollection(Of StructuredClassNodeViewModel)
          Dim rowAdded As Boolean = False
          For Each ci In Main.StructuredClass.Classes _
                            .Where(Function(c1) c1.Enabled AndAlso Not c1.IsMainClass) _
                            .OrderBy(Function(c1) c1.Order).ThenBy(Function(c1) c1.Name)
            Dim cc As ConnectedClass = c.Class.ConnectedClasses _
                            .Where(Function(c1) c1.Class.Guid.Equals(ci.Guid, StringComparison.OrdinalIgnoreCase)).FirstOrDefault
            If cc IsNot Nothing Then
              Dim dt As DataTable = cc.GetData(c.DpsGuid)
              For Each connectedRow As DataRow In dt.Rows
                Dim isConnected = False
                ' For example, a row of kind Subordinated is kept only when Connections includes
                ' the Subordinated bit; a kind not listed here leaves isConnected False and the
                ' row is skipped.
                Select Case connectedRow("SOLROTIAConnection")
                  Case ConnectionEnum.Source
                    isConnected = (Main.StructuredClass.Connections And StructuredClassItem.ConnectionEnum.Source) > 0
                  Case ConnectionEnum.Subordinated
                    isConnected = (Main.StructuredClass.Connections And StructuredClassItem.ConnectionEnum.Subordinated) > 0
                  Case ConnectionEnum.Amounting
                    isConnected = (Main.StructuredClass.Connections And StructuredClassItem.ConnectionEnum.Amounting) > 0
                End Select

                If isConnected Then
                  Dim nvm As StructuredClassNodeViewModel = CreateNodeFromData(Main, _mwViewModel, ci, cc, connectedRow)
                  c.Connected.Add(nvm)
                  rowAdded = True
                End If
              Next
            End If
          Next
          ' IsEmpty reflects whether anything was kept, before the child itself is ever expanded.
          c.IsEmpty = Not rowAdded
          connectedAdded = True
        End If
      Next
      ' A single notification for Connected is raised after all children are processed, and only
      ' if at least one child was loaded.
      If connectedAdded Then OnPropertyChanged("Connected")
    End Sub

    ''' <summary>
    ''' Builds a node for one source row. The key, index and preview are stored as strings, while
    ''' configured columns copy the raw value. Each of these is written only when its source field
    ''' exists in the row's table; configured columns also need their target column in
    ''' StructureDataTable. The Datasource index field must be present. The new row has
    ''' StructureDataTable's schema but is not added to that table.
    ''' </summary>
    Public Shared Function CreateNodeFromData(scvm As StructuredClassViewModel, mwvm As MainWindowViewModel, sci As StructuredClassItem, cc As ConnectedClass, row As DataRow) As StructuredClassNodeViewModel
      Dim dt As DataTable = row.Table
      Dim newNodeVM As New StructuredClassNodeViewModel(sci, scvm, mwvm)

      Dim structureRow As DataRow = scvm.StructureDataTable.NewRow
      If Not String.IsNullOrEmpty(sci.KeyColumn) Then
        Dim fld As String = sci.KeyColumn
        ' Attribute-origin names resolve to a SOLROTIAAttributeN column of the source table; an
        ' unresolved name gives an empty string and the key stays unset.
        If sci.KeyColumnOrigin = StructuredClassColumn.OriginEnum.Attribute Then
          fld = GetAttributeFieldForAliasAttribute(cc, dt, sci.KeyColumn)
        End If
        If Not String.IsNullOrEmpty(fld) AndAlso dt.Columns.Contains(fld) Then
          structureRow("SOLROTIAStructuredKey") = row(fld).ToString
        End If
      End If
      structureRow("SOLROTIAStructuredIndex") = row(sci.Class.Datasource.Index).ToString
      If (Not String.IsNullOrEmpty(sci.Class.Datasource.Preview)) AndAlso dt.Columns.Contains(sci.Class.Datasource.Preview) Then
        structureRow("SOLROTIAPreview") = row(sci.Class.Datasource.Preview).ToString
      End If
      ' When cc is given, row must carry SOLROTIAConnectedGUID.
      If cc IsNot Nothing Then structureRow("SOLROTIAConnectedGUID") = row("SOLROTIAConnectedGUID").ToString

      For Each col As StructuredClassColumn In sci.Columns
        Dim fld As String = col.Field
        If col.Origin = StructuredClassColumn.OriginEnum.Attribute Then
          fld = GetAttributeFieldForAliasAttribute(cc, dt, col.Field)
        End If
        If Not String.IsNullOrEmpty(fld) AndAlso dt.Columns.Contains(fld) AndAlso scvm.StructureDataTable.Columns.Contains(col.FieldnameStructure) Then
          structureRow(col.FieldnameStructure) = row(fld)
        End If
      Next

      ' Assigning Row caches its Columns. IsExpanded False loads nothing. Connected set to Nothing
      ' marks this node's children as not yet loaded, so expanding this node's parent fills them.
      newNodeVM.Row = structureRow
      newNodeVM.IsEmpty = False
      newNodeVM.IsExpanded = False
      newNodeVM.Connected = Nothing

      ' The icon field's value is looked up in IconList by identification. The node keeps the
      ' icon's Guid only when the value is non-empty and an icon is found; otherwise IconGuid
      ' stays Nothing.
      If Not String.IsNullOrEmpty(sci.IconColumn) Then
        Dim fld As String = sci.IconColumn
        If sci.IconColumnOrigin = StructuredClassColumn.OriginEnum.Attribute Then fld = GetAttributeFieldForAliasAttribute(cc, dt, fld)

        If Not String.IsNullOrEmpty(fld) AndAlso dt.Columns.Contains(fld) Then
          Dim iconIdentification = row(fld).ToString
          If Not String.IsNullOrEmpty(iconIdentification) Then
            Dim eventIcon = IconList.GetIconByIdentification(iconIdentification)
            If eventIcon IsNot Nothing Then
              newNodeVM.IconGuid = eventIcon.Guid
            End If
          End If
        End If
      End If

      Return newNodeVM
    End Function

    ''' <summary>
    ''' Maps a field name to the attribute column that holds it. For example, a column with
    ''' Attribute 3 whose AliasName or Name equals colScField, compared case-sensitively, gives
    ''' "SOLROTIAAttribute3". The first match present in dtConnected wins, and no match returns an empty
    ''' string, which callers treat as no field. cc must not be Nothing.
    ''' </summary>
    Private Shared Function GetAttributeFieldForAliasAttribute(cc As ConnectedClass, dtConnected As DataTable, colScField As String) As String
      For Each c As Column In cc.Columns.List
        If c.Attribute > 0 Then
          If c.AliasName.Equals(colScField) OrElse c.Name.Equals(colScField) Then
            Dim fldName As String = $"SOLROTIAAttribute{c.Attribute}"
            If dtConnected.Columns.Contains(fldName) Then
              Return fldName
            End If
          End If
        End If
      Next
      Return String.Empty
    End Function

    ''' <summary>
    ''' CallerMemberName would supply the caller's name when no argument is given; every call in
    ''' this class passes the name explicitly.
    ''' </summary>
    Private Sub OnPropertyChanged(<CallerMemberName> Optional ByVal propertyName As String = "") Implements DPS.FrameWork.MVVM.ViewModelBase.IViewModel.OnPropertyChanged
      RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
  End Class

End Namespace
