' A user control shows either a nested parameter list or a variable list in a DevComponents
' AdvTree grid, with columns for position or name, value and type. Setting DataSource clears and
' rebuilds the whole tree according to the current ParameterStyle, so the style (and, for type
' combo boxes, Editable) must be set before the data. In Parameter style each list node's Tag
' holds the list itself, and the node text holds the 1-based position that edit and delete
' handlers turn back into a list index. The edit handlers read the value text from Cells(2) and
' the type combo box from Cells(3).
Imports DevComponents.AdvTree
Imports System.Globalization
Imports QuateTor.Interfaces

Public Class ParameterTree

    ''' <summary>
    ''' Parameter shows an editable positional list, and VariableList shows named variables
    ''' read-only.
    ''' </summary>
    Public Enum ParameterStyleEnum
        Parameter
        VariableList
    End Enum

    ''' <summary>
    ''' Coarse type categories used both as combo box items and as the text of the type column.
    ''' </summary>
    Private Enum ParameterTypeEnum
        [Object]
        [String]
        [Integer]
        [Long]
        [Double]
        [Date]
    End Enum

    ''' <summary>
    ''' DataSource keeps at most one of these two fields set, matching the current style.
    ''' </summary>
    Private _parameter As List(Of Object) = Nothing
    Private _variables As IVariable = Nothing
    Private _editable As Boolean = False
    Private _parameterStyle As ParameterStyleEnum = ParameterStyleEnum.VariableList

    Public Sub New()
        InitializeComponent()
        ' Tree columns
        Me.atParameter.Columns("colVariable").Text = My.Resources.Language.ParameterTree_Variable
        Me.atParameter.Columns("colValue").Text = My.Resources.Language.ParameterTree_Value
        Me.atParameter.Columns("colType").Text = My.Resources.Language.ParameterTree_Type
    End Sub


    ''' <summary>
    ''' Sorting stays off in Parameter style, where node order mirrors list order and the node
    ''' numbers serve as indices.
    ''' </summary>
    Public Property ParameterStyle() As ParameterStyleEnum
        Get
            Return Me._parameterStyle
        End Get
        Set(ByVal value As ParameterStyleEnum)
            Me._parameterStyle = value
            Select Case value
                Case ParameterStyleEnum.Parameter
                    Me.atParameter.Columns("colNodes").Editable = False
                    Me.atParameter.Columns("colVariable").Editable = False
                    Me.atParameter.Columns("colVariable").Visible = False
                    Me.atParameter.Columns("colVariable").SortingEnabled = False
                    Me.atParameter.Columns("colValue").SortingEnabled = False
                    Me.atParameter.Columns("colType").Visible = True
                    Me.atParameter.Columns("colType").SortingEnabled = False
                    ' The menu depends on Editable here and the Editable setter repeats the same
                    ' check, so the two properties may be set in either order.
                    Me.atParameter.ContextMenuStrip = If(Me.Editable, Me.cmsParameter, Nothing)

                Case ParameterStyleEnum.VariableList
                    Me.atParameter.Columns("colNodes").Editable = False
                    Me.atParameter.Columns("colVariable").Editable = False
                    Me.atParameter.Columns("colVariable").Visible = True
                    Me.atParameter.Columns("colVariable").SortingEnabled = True
                    Me.atParameter.Columns("colValue").SortingEnabled = True
                    Me.atParameter.Columns("colType").Visible = True
                    Me.atParameter.Columns("colType").SortingEnabled = False
                    Me.atParameter.ContextMenuStrip = Nothing

            End Select
        End Set
    End Property


    Public Property Editable() As Boolean
        Get
            Return Me._editable
        End Get
        Set(ByVal value As Boolean)
            ' The context menu is attached only when both Parameter style and Editable hold, and
            ' is detached in every other combination.
            Me._editable = value
            If Me.ParameterStyle = ParameterStyleEnum.Parameter AndAlso Me.Editable Then
                Me.atParameter.ContextMenuStrip = Me.cmsParameter
            Else
                Me.atParameter.ContextMenuStrip = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Hidden from the designer's property grid, since the value is only meaningful at run time.
    ''' </summary>
    <System.ComponentModel.Browsable(False)>
    Public Property DataSource() As Object
        Get
            Select Case Me._parameterStyle
                Case ParameterStyleEnum.Parameter
                    Return Me._parameter
                Case ParameterStyleEnum.VariableList
                    Return Me._variables
                Case Else
                    Return Nothing
            End Select
        End Get
        Set(ByVal value As Object)

            ' TryCast turns a value of the wrong type into Nothing for the matching field rather
            ' than throwing.
            If value Is Nothing Then
                Me._parameter = Nothing
                Me._variables = Nothing
            Else
                Select Case Me._parameterStyle
                    Case ParameterStyleEnum.Parameter
                        Me._parameter = TryCast(value, List(Of Object))
                        Me._variables = Nothing
                    Case ParameterStyleEnum.VariableList
                        Me._parameter = Nothing
                        Me._variables = TryCast(value, IVariable)
                End Select

            End If
            ' Nodes are cleared on every assignment, so assigning Nothing simply empties the tree.
            Me.atParameter.Nodes.Clear()
            If value IsNot Nothing Then
                Select Case Me._parameterStyle
                    Case ParameterStyleEnum.Parameter
                        ' The single root node carries the whole list in its Tag, so the context
                        ' menu can add to it but never delete it, because it has no parent.
                        Dim n As New Node(My.Resources.Language.ParameterTree_Parameter)
                        Me.atParameter.Nodes.Add(n)
                        n.Name = "Parameter"
                        n.Tag = value
                        ' Editable is read at build time, so type combo boxes appear only if it
                        ' was already True when the data was assigned.
                        BuildTree(n, Me._parameter, Editable, False)
                        n.Expand()
                    Case ParameterStyleEnum.VariableList
                        BuildTreeVariables(Me.atParameter, Me._variables)
                End Select
            End If
        End Set
    End Property

    Public Sub EndEdit()
        Me.atParameter.EndInit()
    End Sub

    ''' <summary>
    ''' Walks the variable dictionary: collection values get a read-only "list" row with their items
    ''' built beneath in variable mode, and other values get name, value text and type name cells.
    ''' </summary>
    Private Sub BuildTreeVariables(nodeOrTree As Object, [var] As IVariable)
        For Each kvp As KeyValuePair(Of String, Object) In [var].List
            If TypeOf (kvp.Value) Is ICollection Then
                Dim n As New Node With {.Editable = False, .Text = ""}
                n.Cells.Add(New Cell(kvp.Key))
                n.Cells.Add(New Cell(My.Resources.Language.ParameterTree_List))
                nodeOrTree.Nodes.Add(n)
                BuildTree(n, kvp.Value, False, True)

            Else
                Dim n As New Node With {.Text = ""}
                n.Cells.Add(New Cell(kvp.Key))
                If kvp.Value Is Nothing Then
                    n.Cells.Add(New Cell("NULL"))
                ElseIf GetParameterType(kvp.Value) = ParameterTypeEnum.Object Then
                    n.Cells.Add(New Cell(kvp.Value.ToString))
                Else
                    ' Conversion to String uses the current UI culture, so a Double 1.5 shows as
                    ' "1,5" under a culture with a decimal comma.
                    n.Cells.Add(New Cell(CStr(Convert.ChangeType(kvp.Value, GetType(String), CultureInfo.CurrentUICulture))))
                End If
                ' The "Typ" text passed to the constructor is replaced at once by the category
                ' name.
                Dim c As New Cell("Typ") With {.Text = GetParameterType(kvp.Value).ToString, .Editable = False}

                n.Cells.Add(c)
                nodeOrTree.Nodes.Add(n)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Adds one numbered node per item, recursing into nested collections; isEditable controls
    ''' value editing and type combos, while variable marks read-only variable content.
    ''' </summary>
    Private Sub BuildTree(nodeOrTree As Object, lst As Object, isEditable As Boolean, variable As Boolean)
        Dim cnt As Integer = 0
        For Each item As Object In CType(lst, IEnumerable)
            cnt += 1
            ' Numbering starts at 1, so the third item shows "3", which the edit handler maps back
            ' to index 2.
            Dim n As New Node With {.Text = cnt.ToString}
            n.Cells.Add(New Cell(""))
            nodeOrTree.nodes.add(n)
            If TypeOf (item) Is ICollection Then
                ' Leaving Tag empty in variable mode keeps the context menu from offering to add
                ' items to these lists.
                If Not variable Then
                    n.Tag = item
                End If
                ' The "list" label appears only in variable mode; in Parameter style the type cell
                ' of a list row stays blank.
                n.Cells.Add(New Cell(CStr(IIf(variable, My.Resources.Language.ParameterTree_List, ""))))
                ' All cells of a list row are locked so only leaf values can be edited.
                For Each c As Cell In n.Cells
                    c.Editable = False
                Next
                n.Editable = False
                n.ImageKey = "List"
                n.ImageAlignment = eCellPartAlignment.NearCenter
                BuildTree(n, item, isEditable, variable)

            Else
                If item Is Nothing Then
                    n.Cells.Add(New Cell("NULL"))
                ElseIf GetParameterType(item) = ParameterTypeEnum.Object Then
                    n.Cells.Add(New Cell(item.ToString))
                Else
                    n.Cells.Add(New Cell(CStr(Convert.ChangeType(item, GetType(String), CultureInfo.CurrentUICulture))))
                End If
                n.Editable = isEditable
                ' In read-only Parameter style no type cell is added, so such nodes have no
                ' Cells(3).
                If isEditable OrElse variable Then
                    Dim c As New Cell("Typ")
                    If variable Then
                        c.Text = GetParameterType(item).ToString
                        c.Editable = False
                    Else
                        ' A drop-down list combo limits the choice to the ParameterTypeEnum
                        ' values, and changing it triggers the conversion check in
                        ' cbo_SelectedIndexChanged.
                        Dim cbo As New ComboBox() With {.DropDownStyle = ComboBoxStyle.DropDownList, .FlatStyle = FlatStyle.Flat}
                        cbo.Items.AddRange(ParameterTypes())
                        Dim v As ParameterTypeEnum = GetParameterType(item)
                        cbo.SelectedItem = v
                        c.HostedControl = cbo
                        AddHandler cbo.SelectedIndexChanged, AddressOf cbo_SelectedIndexChanged
                        ' ReSharper disable once InvertIf
                        If v = ParameterTypeEnum.Object Then
                            n.Editable = False
                        End If
                    End If
                    n.Cells.Add(c)
                End If
            End If
        Next
    End Sub

    Private Function ParameterTypes() As Object()
        Return {ParameterTypeEnum.Object,
        ParameterTypeEnum.String,
        ParameterTypeEnum.Integer,
        ParameterTypeEnum.Long,
        ParameterTypeEnum.Double,
        ParameterTypeEnum.Date}
    End Function

    ''' <summary>
    ''' Short maps to Integer, Single to Double and Char to String; Nothing and any other type, such
    ''' as Decimal or Byte, fall to Object and are shown with ToString.
    ''' </summary>
    Private Function GetParameterType(o As Object) As ParameterTypeEnum
        Select Case True
            Case TypeOf (o) Is Short, TypeOf (o) Is Integer, TypeOf (o) Is Int32
                Return ParameterTypeEnum.Integer
            Case TypeOf (o) Is Int64, TypeOf (o) Is Long
                Return ParameterTypeEnum.Long
            Case TypeOf (o) Is String, TypeOf (o) Is Char
                Return ParameterTypeEnum.String
            Case TypeOf (o) Is Single, TypeOf (o) Is Double
                Return ParameterTypeEnum.Double
            Case TypeOf (o) Is DateTime
                Return ParameterTypeEnum.Date
            Case Else
                Return ParameterTypeEnum.Object
        End Select
    End Function

    ''' <summary>
    ''' Turns a category back into the target type for Convert.ChangeType; Object maps to
    ''' GetType(Object).
    ''' </summary>
    Private Function ParameterTypeToType(parameterType As ParameterTypeEnum) As Type
        Select Case parameterType
            Case ParameterTypeEnum.String
                Return GetType(String)
            Case ParameterTypeEnum.Integer
                Return GetType(Integer)
            Case ParameterTypeEnum.Long
                Return GetType(Long)
            Case ParameterTypeEnum.Double
                Return GetType(Double)
            Case ParameterTypeEnum.Date
                Return GetType(DateTime)
            Case Else
                Return GetType(Object)
        End Select
    End Function

    ''' <summary>
    ''' Writes an edited value back into the list held by the parent node's Tag; in VariableList
    ''' style, or when not editable, every edit is cancelled.
    ''' </summary>
    Private Sub atParameter_AfterCellEdit(sender As Object, e As CellEditEventArgs) Handles atParameter.AfterCellEdit
        Select Case Me._parameterStyle
            Case ParameterStyleEnum.Parameter
                If Me.Editable Then
                    Dim editNode As Node = e.Cell.Parent, parentNode As Node = editNode.Parent
                    ' Node text "3" gives Val 3 and index 2.
                    Dim index = CInt(Val(editNode.Text) - 1)
                    Dim parentList As Object = parentNode.Tag
                    Dim o As Object = Nothing
                    ' The type chosen in the row's combo box decides how the new text is
                    ' converted.
                    Dim t As ParameterTypeEnum = CType(CType(editNode.Cells(3).HostedControl, ComboBox).SelectedItem, ParameterTypeEnum)
                    Select Case t
                        Case ParameterTypeEnum.Object
                            ' Object rows are rejected outright since their text cannot be turned
                            ' back into a value.
                            e.Cancel = True
                            Return
                        Case ParameterTypeEnum.String
                            o = e.NewText
                        Case Else
                            Try
                                ' Empty text stores Nothing for numeric and date types, while the
                                ' String case keeps an empty string as typed.
                                If String.IsNullOrEmpty(e.NewText) Then
                                    o = Nothing
                                Else
                                    o = Convert.ChangeType(e.NewText, ParameterTypeToType(t), CultureInfo.CurrentUICulture)
                                End If
                            Catch ex As Exception
                                ' A failed conversion, e.g. "abc" as Integer, beeps and cancels
                                ' the edit so the cell keeps its old text.
                                Beep()
                                e.Cancel = True
                                Return
                            End Try
                    End Select
                    Try
                        ' Late-bound indexer assignment on the Tag; any failure there also cancels
                        ' the edit.
                        parentList(index) = o
                    Catch ex As Exception
                        Beep()
                        e.Cancel = True
                    End Try
                Else
                    e.Cancel = True
                End If
            Case ParameterStyleEnum.VariableList
                e.Cancel = True
        End Select
    End Sub

    Private Sub atParameter_BeforeCellEdit(sender As Object, e As CellEditEventArgs) Handles atParameter.BeforeCellEdit
        ' Rows that already have child nodes are lists and cannot be edited directly.
        e.Cancel = e.Cell.Parent.HasChildNodes
    End Sub

    ''' <summary>
    ''' Checks the value text of the selected node against the newly chosen type and clears it when
    ''' it does not convert; only the displayed text changes here, not the list entry.
    ''' </summary>
    Private Sub cbo_SelectedIndexChanged(sender As Object, e As EventArgs)
        Dim n As Node = Me.atParameter.SelectedNode, o As String = n.Cells(2).Text
        If Not String.IsNullOrEmpty(o) Then
            Try
                Dim t = CType(TryCast(sender, ComboBox).SelectedItem, ParameterTypeEnum)
                Convert.ChangeType(o, ParameterTypeToType(t), CultureInfo.CurrentUICulture)
            Catch ex As Exception
                Beep()
                n.Cells(2).Text = ""
            End Try
        End If
    End Sub

    ''' <summary>
    ''' With nothing selected the menu does not open; with several nodes selected only Delete can be
    ''' enabled.
    ''' </summary>
    Private Sub cmsParameter_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles cmsParameter.Opening
        If Me.atParameter.SelectedNodes.Count = 0 Then
            e.Cancel = True
            Return
        ElseIf Me.atParameter.SelectedNodes.Count > 1 Then
            Me.tsmDelete.Enabled = Me.Editable
            Me.tsmNewValue.Enabled = False
            Me.tsmNewList.Enabled = False
            Return
        ElseIf Me.atParameter.SelectedNode.Parent Is Nothing Then
            Me.tsmDelete.Enabled = False
        Else
            Me.tsmDelete.Enabled = Me.Editable
        End If
        ' Adding is offered only on nodes whose Tag is a collection, that is list rows built in
        ' Parameter style or added through New List.
        If TypeOf (Me.atParameter.SelectedNode.Tag) Is ICollection Then
            Me.tsmNewValue.Enabled = Me.Editable
            Me.tsmNewList.Enabled = Me.Editable
        Else
            Me.tsmNewValue.Enabled = False
            Me.tsmNewList.Enabled = False
        End If
    End Sub

    Private Sub tsmNewValue_Click(sender As Object, e As EventArgs) Handles tsmNewValue.Click
        Dim n As Node = Me.atParameter.SelectedNode, parentList As Object = n.Tag, o As Object = Nothing

        ' A new entry starts as Nothing in the list, and the value cell stays empty until edited.
        parentList.add(o)

        ' The new count is the new item's 1-based number: a list of two grows to three and the
        ' node is labeled "3".
        Dim newNode As New Node(parentList.count.ToString)
        newNode.Cells.Add(New Cell(""))
        newNode.Cells.Add(New Cell(""))
        Dim t As New Cell("Typ")
        Dim cbo As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .FlatStyle = FlatStyle.Flat}
        cbo.Items.AddRange(ParameterTypes)
        ' New values default to String, so whatever text is typed is accepted.
        cbo.SelectedItem = ParameterTypeEnum.String
        AddHandler cbo.SelectedIndexChanged, AddressOf cbo_SelectedIndexChanged
        t.HostedControl = cbo

        newNode.Cells.Add(t)
        n.Nodes.Add(newNode)
    End Sub

    Private Sub tsmNewList_Click(sender As Object, e As EventArgs) Handles tsmNewList.Click
        ' Appends an empty nested list and stores it in the new node's Tag so later additions
        ' under that node go into the nested list.
        Dim n As Node = Me.atParameter.SelectedNode, parentList As Object = n.Tag, o As New List(Of Object)

        parentList.add(o)

        Dim newNode As New Node(parentList.count.ToString) With {.Tag = o}
        newNode.Cells.Add(New Cell(""))
        newNode.Cells.Add(New Cell(""))
        newNode.Cells.Add(New Cell(""))
        For Each c As Cell In newNode.Cells
            c.Editable = False
        Next
        newNode.Editable = False
        newNode.ImageKey = "List"
        newNode.ImageAlignment = eCellPartAlignment.NearCenter

        n.Nodes.Add(newNode)
        newNode.Expand()
    End Sub

    ''' <summary>
    ''' Removes the selected entry by the index taken from its text, then renumbers the remaining
    ''' siblings 1..n so their texts match list indices again; deleting "2" of four leaves 1, 3, 4
    ''' relabeled 1, 2, 3.
    ''' </summary>
    Private Sub tsmDelete_Click(sender As Object, e As EventArgs) Handles tsmDelete.Click
        Dim n As Node = Me.atParameter.SelectedNode, parentNode As Node = n.Parent, parentList = n.Parent.Tag, i As Double = Val(n.Text) - 1

        parentList.RemoveAt(i)
        n.Remove()
        i = 0
        For Each childNode As Node In parentNode.Nodes
            i += 1
            childNode.Text = CStr(i)
        Next
    End Sub

End Class
