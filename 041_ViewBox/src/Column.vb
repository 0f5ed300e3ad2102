''' <summary>
''' Column holds the saved settings of one table column, and Columns keeps the ordered list of them.
''' RefreshColumns matches that list against a list of IField objects. It drops columns that have no
''' field, reuses or creates one column per field, renumbers Order to 0..n-1, optionally restores
''' and completes the attribute columns, and appends fields hidden via notVisibleFields last with
''' Order -1. Clone is shallow, so a clone shares the same IField.
''' </summary>
Public Class Column
    Implements ICloneable

    ''' <summary>
    ''' Later members are aliases: [False], Full and List reuse the values of No, Yes and OnlyList
    ''' (0, 1, 2), so Date is 4.
    ''' </summary>
    Public Enum EditableEnum
        No
        Yes
        OnlyList
        Hidden
        [Date]
        [False] = No
        Full = Yes
        List = OnlyList
    End Enum

    Public Enum SortTypeEnum
        None
        Ascending
        Descending
        desc = Descending
    End Enum

    Public Enum SelectionListEnum
        None
        SelectionList
        DynamicSelectionList
        Q1 = SelectionList
        Q2 = DynamicSelectionList
        All = SelectionList
        Distinct = DynamicSelectionList
    End Enum

    Sub New()
        MyBase.New()

    End Sub

    'Tabelle column
    Property Name As String = ""
    Property Visible As Boolean = True
    Property Editable As EditableEnum = EditableEnum.No
    Property EditListSql As String = ""

    ''' <summary>
    ''' -1 marks a column with no position; RefreshColumns moves such a column behind all others, or
    ''' keeps it at -1 and appends it last when its field is hidden.
    ''' </summary>
    Property Order As Integer = -1

    Property AliasName As String = ""
    Property Attribute As Integer = 0
    Property Attributetype As String = ""
    Property SortType As SortTypeEnum = SortTypeEnum.None
    Property SortOrder As Integer = 0   'für die Sortierung
    Property Icon As Boolean = False
    Property SelectionList As SelectionListEnum = SelectionListEnum.None

    <IgnoreSaveAttribute()>
    ReadOnly Property Caption As String
        Get
            If String.IsNullOrEmpty(AliasName) Then
                Return Name
            Else
                Return AliasName
            End If
        End Get
    End Property

    <IgnoreSaveAttribute()>
    Property Field As IField = Nothing
    Function Clone() As Object Implements ICloneable.Clone
        Return Me.MemberwiseClone()
    End Function


End Class


Public Class Columns
    Private _standard As Boolean = True
    Private _list As New List(Of Column)

    Friend Event StandardChanged(sender As Object, e As EventArgs)

    <System.ComponentModel.Browsable(False)>
    <IgnoreSaveAttribute()>
    Property List() As List(Of Column)
        Get
            Return _list
        End Get
        Friend Set(value As List(Of Column))
            _list = value
        End Set
    End Property

    Property Standard As Boolean
        Get
            Return _standard
        End Get
        Set(value As Boolean)
            ' StandardChanged is raised only on an actual change; Clear resets the flag to True
            ' without raising it.
            If value <> _standard Then
                _standard = value
                RaiseEvent StandardChanged(Me, New EventArgs)
            Else
                _standard = value
            End If
        End Set
    End Property

    Sub Clear()
        List.Clear()
        _standard = True
    End Sub


    ''' <summary>
    ''' If fields is Nothing, the list stays untouched; otherwise notVisibleFields must not be
    ''' Nothing, because Contains is called on it for each field.
    ''' </summary>
    Friend Sub RefreshColumns(fields As List(Of IField), notVisibleFields As List(Of String), withAttributes As Boolean)

        If fields Is Nothing Then Return

        If withAttributes Then
            ' Drops columns whose name matches no field (case-insensitive) and attribute columns
            ' beyond ConnectedClass.AttributeCount; without attributes, every attribute column is
            ' dropped.
            List.RemoveAll(Function(col) (col.Attribute = 0 AndAlso Not fields.Exists(Function(ff) col.Name.ToLower = ff.Name.ToLower)) Or col.Attribute > ConnectedClass.AttributeCount)
        Else
            List.RemoveAll(Function(col) (col.Attribute = 0 AndAlso Not fields.Exists(Function(ff) col.Name.ToLower = ff.Name.ToLower)) Or col.Attribute > 0)
        End If

        Dim attributeColumns As New List(Of Column)
        Dim _neuecolumns As New List(Of Column)

        If withAttributes Then
            ' Attribute columns are parked, sorted by Order, so only field columns are renumbered
            ' below and they can be reinserted at their old positions afterwards.
            attributeColumns.AddRange(List.Where(Function(c) c.Attribute > 0).OrderBy(Function(c) c.Order).ToList)

            List.RemoveAll(Function(col) col.Attribute > 0)
        End If


        For Each ff In fields
            Dim _cache As Column
            _cache = List.Find(Function(col) col.Name.Equals(ff.Name, StringComparison.OrdinalIgnoreCase) And col.Attribute = 0)

            If _cache Is Nothing Then
                _cache = New Column
                _cache.Name = ff.Name

                _cache.Visible = Not notVisibleFields.Contains(ff.Name, StringComparer.OrdinalIgnoreCase)

                _cache.Attribute = 0
                _cache.AliasName = ""
                _cache.Order = List.Count

                List.Add(_cache)
            Else
                If _cache.Order = -1 Then
                    ' An unplaced column is pushed behind every positioned one, e.g. the field at
                    ' index 5 gets 10004, until renumbering compacts it.
                    _cache.Order = 9999 + fields.IndexOf(ff)
                End If

                Dim matchingColumns As List(Of Column)
                ' FindAll keeps list order, so the first entry is the column found above and only
                ' later duplicates are removed.
                matchingColumns = List.FindAll(Function(col) col.Name.Equals(ff.Name, StringComparison.OrdinalIgnoreCase) And col.Attribute = 0)
                If matchingColumns.Count > 1 Then
                    For counter As Integer = 1 To matchingColumns.Count - 1
                        List.Remove(matchingColumns(counter))
                    Next
                End If
            End If
            _cache.Field = ff

            If notVisibleFields.Contains(ff.Name, StringComparer.OrdinalIgnoreCase) Then
                _cache.Visible = False
                _cache.Order = -1
            End If

            ' Hidden field columns leave List here and are appended after renumbering, still with
            ' Order -1.
            If _cache.Order = -1 Then
                _neuecolumns.Add(_cache)
                List.Remove(_cache)
            End If


        Next


        Dim sortedColumns As List(Of Column)
        sortedColumns = List.OrderBy(Function(c) c.Order).ToList

        For Each col In sortedColumns
            ' Column has no Equals override, so IndexOf matches by reference; orders 0, 3 and
            ' 10004 become 0, 1 and 2.
            col.Order = sortedColumns.IndexOf(col)
        Next


        List = List.OrderBy(Function(c) c.Order).ToList

        If withAttributes Then
            For Each col In attributeColumns
                If String.IsNullOrEmpty(col.Attributetype) Then col.Visible = False
                Dim _order As Integer = col.Order
                ' Each attribute column goes back to its old index, or to the end when that index
                ' is past the list; it is hidden when it has no Attributetype.
                If _order >= List.Count Then List.Add(col) Else List.Insert(_order, col)
            Next


            For _index As Integer = 1 To ConnectedClass.AttributeCount
                ' Keeps exactly one column per attribute index: a missing one is added hidden with
                ' a localized name, and duplicates after the first are removed.
                If List.Find(Function(col) col.Attribute = _index) Is Nothing Then
                    Dim col As New Column
                    col.Name = My.Resources.Language.Attribute & " " & _index.ToString
                    col.Visible = False
                    col.Attribute = _index
                    col.AliasName = ""
                    col.Order = List.Count
                    List.Add(col)
                End If

                Dim matchingColumns As List(Of Column)
                matchingColumns = List.FindAll(Function(col) col.Attribute = _index)

                If matchingColumns.Count > 1 Then
                    For counter As Integer = 1 To matchingColumns.Count - 1
                        List.Remove(matchingColumns(counter))
                    Next
                End If

            Next
        End If

        Dim placedColumns As List(Of Column)
        placedColumns = List.Where(Function(c) c.Order >= 0).ToList

        For Each col In placedColumns
            ' Final Order equals the column's position among placed columns, so field and
            ' attribute columns end up numbered 0..n-1 in list order.
            col.Order = placedColumns.IndexOf(col)
        Next

        For Each col In _neuecolumns

            List.Add(col)
        Next


    End Sub


End Class
