' A WinForms user control that shows a nested list of parameter values, or the named entries of a
' Variable, as an AdvTree and lets the user edit, add and delete list elements in place. Setting
' DataSource stores the object in the field that matches the current ParameterStyle and rebuilds
' the tree through BuildTree or BuildTreeVariables, so the style has to be set first. Nested
' collections are not built eagerly: a hidden placeholder child with a ToExpand tag is added, and
' BeforeExpand swaps it for real rows when the node is first opened. Each row's text is its
' 1-based position in its parent list. Cell edits, new elements and deletions use that number to
' write back into the list held in the parent node's Tag.
Imports DevComponents.AdvTree
Imports QuateTor.Interfaces

Public Class ParameterTree

    ''' <summary>
    ''' Decides both the column layout applied by ParameterStyle and which backing field DataSource
    ''' uses. Parameter allows value edits, ParameterReadonly shows the same kind of list without
    ''' edits, and VariableList shows a Variable's named entries.
    ''' </summary>
    Public Enum ParameterStyleEnum
        Parameter = 0
        VariableList = 1
        ParameterReadonly = 3
    End Enum

    ''' <summary>
    ''' Types offered in a row's type combo. GetParameterType maps runtime values to this enum, and
    ''' ParameterTypeToType maps it back to a CLR type for conversion.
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
    ''' Tag of the placeholder child put under a collection row, so the row shows an expand sign
    ''' without its elements being built. It keeps the collection and the editable and variable
    ''' flags that BuildTree needs once the node is expanded.
    ''' </summary>
    Private Class ToExpand
        Public Sub New()
            _Value = Nothing
            _Editable = Nothing
            _Variable = Nothing
        End Sub
        Private _Value As Object
        Private _Editable As Boolean
        Public Property Value As Object
            Get
                Return _Value
            End Get
            Set(value As Object)
                _Value = value
            End Set
        End Property

        Public Property Editable As Boolean
            Get
                Return _Editable
            End Get
            Set(value As Boolean)
                _Editable = value
            End Set
        End Property

        Private _Variable As Boolean
        Public Property Variable As Boolean
            Get
                Return _Variable
            End Get
            Set(value As Boolean)
                _Variable = value
            End Set
        End Property
    End Class


    Public Sub New()

        InitializeComponent()

        ' Columns are looked up by designer key, so these names have to stay in step with the
        ' designer.
        Me.atParameter.Columns("colVariable").Text = My.Resources.Language.ParameterTree_Variable
        Me.atParameter.Columns("colValue").Text = My.Resources.Language.ParameterTree_Value
        Me.atParameter.Columns("colType").Text = My.Resources.Language.ParameterTree_Type


        ' Cached once so handlers can address cells by position. The builders append cells in the
        ' order node text, variable, preview, value and type, so these indexes only hit the right
        ' cell while the columns keep that order.
        _ColVariableIndex = Me.atParameter.Columns.IndexOf("colVariable")
        _ColPreviewIndex = Me.atParameter.Columns.IndexOf("colPreview")
        _ColValueIndex = Me.atParameter.Columns.IndexOf("colValue")
        _ColTypeIndex = Me.atParameter.Columns.IndexOf("colType")
        Me.tsmNewValue.Text = My.Resources.Language.ParameterTree_NewValue
        Me.tsmNewList.Text = My.Resources.Language.ParameterTree_NewList
        Me.tsmDelete.Text = My.Resources.Language.ParameterTree_Delete

    End Sub

    ''' <summary>
    ''' After DataSource is set, at most one of _parameter and _variables is non-Nothing, depending
    ''' on the style at that moment.
    ''' </summary>
    Private _parameter As List(Of Object) = Nothing
    Private _variables As Variable = Nothing
    ''' <summary>
    ''' Defaults to VariableList until a caller sets ParameterStyle.
    ''' </summary>
    Private _parameterStyle As ParameterStyleEnum = ParameterStyleEnum.VariableList

    Public Property ParameterStyle As ParameterStyleEnum
        Get
            Return _parameterStyle
        End Get
        Set(value As ParameterStyleEnum)
            _parameterStyle = value
            ' Each branch sets column visibility, editability and sorting, and whether the
            ' add/delete context menu is attached. VariableList gets no menu, so entries there can
            ' be neither added nor deleted.
            Select Case value
                Case ParameterStyleEnum.Parameter
                    Me.atParameter.Columns("colNodes").Editable = False
                    Me.atParameter.Columns("colVariable").Editable = False
                    Me.atParameter.Columns("colVariable").Visible = False
                    Me.atParameter.Columns("colVariable").SortingEnabled = False
                    Me.atParameter.Columns("colPreview").SortingEnabled = False
                    Me.atParameter.Columns("colPreview").Visible = False
                    Me.atParameter.Columns("colValue").SortingEnabled = False
                    Me.atParameter.Columns("colValue").Editable = True
                    Me.atParameter.Columns("colType").Visible = True
                    Me.atParameter.Columns("colType").SortingEnabled = False
                    Me.atParameter.ContextMenuStrip = Me.cmsParameter
                Case ParameterStyleEnum.VariableList
                    Me.atParameter.Columns("colNodes").Editable = False
                    Me.atParameter.Columns("colVariable").Editable = False
                    Me.atParameter.Columns("colVariable").Visible = True
                    Me.atParameter.Columns("colVariable").SortingEnabled = True
                    Me.atParameter.Columns("colPreview").SortingEnabled = False
                    Me.atParameter.Columns("colPreview").Visible = True
                    Me.atParameter.Columns("colValue").SortingEnabled = True
                    Me.atParameter.Columns("colValue").Editable = False
                    Me.atParameter.Columns("colType").Visible = True
                    Me.atParameter.Columns("colType").SortingEnabled = False
                    Me.atParameter.ContextMenuStrip = Nothing
                Case ParameterStyleEnum.ParameterReadonly
                    Me.atParameter.Columns("colNodes").Editable = False
                    Me.atParameter.Columns("colVariable").Editable = False
                    Me.atParameter.Columns("colVariable").Visible = False
                    Me.atParameter.Columns("colVariable").SortingEnabled = False
                    Me.atParameter.Columns("colPreview").SortingEnabled = False
                    Me.atParameter.Columns("colPreview").Visible = True
                    Me.atParameter.Columns("colValue").SortingEnabled = False
                    Me.atParameter.Columns("colValue").Editable = False
                    Me.atParameter.Columns("colType").Visible = True
                    Me.atParameter.Columns("colType").Editable = False
                    Me.atParameter.Columns("colType").SortingEnabled = False
                    ' The menu is attached, but cmsParameter_Opening cancels it in this style, so
                    ' it never opens.
                    Me.atParameter.ContextMenuStrip = Me.cmsParameter
                Case Else

            End Select

        End Set
    End Property

    ''' <summary>
    ''' The getter returns the field that matches the current style. Changing ParameterStyle after
    ''' setting data can therefore make it return Nothing.
    ''' </summary>
    <ComponentModel.Browsable(False)> _
    Public Property DataSource As Object
        Get
            Select Case _parameterStyle
                Case ParameterStyleEnum.Parameter, ParameterStyleEnum.ParameterReadonly
                    Return _parameter
                Case ParameterStyleEnum.VariableList
                    Return _variables
                Case Else
                    Return Nothing
            End Select
        End Get
        Set(value As Object)
            If value Is Nothing Then
                _parameter = Nothing
                _variables = Nothing
            Else
                ' TryCast leaves the field Nothing when the value is not the type the style
                ' expects.
                Select Case _parameterStyle
                    Case ParameterStyleEnum.Parameter, ParameterStyleEnum.ParameterReadonly
                        _parameter = TryCast(value, List(Of Object))
                        _variables = Nothing
                    Case ParameterStyleEnum.VariableList
                        _parameter = Nothing
                        _variables = TryCast(value, Variable)
                End Select
            End If

            ' The tree is always cleared, so assigning Nothing simply empties the control.
            Me.atParameter.Nodes.Clear()
            If value IsNot Nothing Then
                Select Case _parameterStyle
                    Case ParameterStyleEnum.Parameter, ParameterStyleEnum.ParameterReadonly
                        ' The Parameter styles get a single root row whose Tag is the list itself.
                        ' Add and edit handlers reach the list through this Tag, and because the
                        ' root has no Parent, Delete stays disabled for it.
                        Dim Node As Node = New Node(My.Resources.Language.ParameterForm_lblParameter)
                        Me.atParameter.Nodes.Add(Node)
                        Node.Name = "Parameter"
                        Node.Tag = value

                        ' The first level is built eagerly with editable set to True, and the root
                        ' is expanded so those rows are visible at once.
                        BuildTree(Node, _parameter, True, False)
                        Node.Expand()

                    Case ParameterStyleEnum.VariableList
                        ' The tree control itself is passed as the container, because
                        ' BuildTreeVariables reaches Nodes through late binding and accepts either
                        ' a tree or a Node.
                        BuildTreeVariables(Me.atParameter, _variables)

                End Select
            End If
        End Set
    End Property

    ''' <summary>
    ''' Finishes any open cell editor, with the action marked as coming from code, so a caller can
    ''' end an edit before reading DataSource.
    ''' </summary>
    Public Sub EndEdit()
        Me.atParameter.EndCellEditing(eTreeAction.Code)
    End Sub

    Private Sub atParameter_BeforeExpand(sender As Object, e As DevComponents.AdvTree.AdvTreeNodeCancelEventArgs) Handles atParameter.BeforeExpand
        ' Only a node that still has its placeholder is built. After the first expansion the
        ' placeholder is gone, and later expansions do nothing here.
        If HasPlaceholder(e.Node) Then
            Dim tex As ToExpand = e.Node.Nodes(0).Tag
            Dim c As Integer = 0
            ' Arrays are counted through Length and other collections through a late-bound Count.
            If tex.Value.GetType.IsArray Then
                c = tex.Value.Length
            Else
                c = tex.Value.Count
            End If
            ' A collection with more than 100 elements asks the user first; 250 elements prompts
            ' with 250, while exactly 100 does not prompt. Answering No cancels the expansion and
            ' keeps the placeholder, so the question comes again next time.
            If c > 100 AndAlso MsgBox(String.Format(My.Resources.Language.ParameterTree_Msg_ManyElements, c), MsgBoxStyle.YesNo + MsgBoxStyle.Question, "") = MsgBoxResult.No Then
                e.Cancel = True
            Else
                ' The placeholder is removed before building, so HasPlaceholder turns false and
                ' Nodes(0) becomes the first real element.
                e.Node.Nodes.RemoveAt(0)
                BuildTree(e.Node, tex.Value, tex.Editable, tex.Variable)

            End If
        End If
    End Sub

    ''' <summary>
    ''' Adds one row per entry of var.List, named by its key. Collections become list rows and
    ''' everything else becomes a value row with a read-only type cell.
    ''' </summary>
    Private Sub BuildTreeVariables(nodeOrTree As Object, var As Variable)


        For Each Value As KeyValuePair(Of String, Object) In var.List

            ' Strings are not ICollection, so they fall through to the scalar branch.
            If TypeOf Value.Value Is ICollection Then
                Dim subNode As New Node

                subNode.Editable = False

                subNode.Text = ""
                subNode.Cells.Add(New Cell(Value.Key))
                subNode.Cells.Add(New Cell())
                ' The value column shows the localized list label with the element count, for
                ' example the label followed by "(3)" for a three-element list.
                subNode.Cells.Add(New Cell(String.Format("{0} ({1})", My.Resources.Language.ParameterTree_List, TryCast(Value.Value, ICollection)?.Count)))
                subNode.Tag = Value.Value
                nodeOrTree.Nodes.Add(subNode)

                ' The entry named "PARAMETER" is built immediately with isVariable set to True.
                ' Other collections get a placeholder and are built on expansion.
                If Value.Key.Equals("PARAMETER") Then
                    BuildTree(subNode, Value.Value, False, True)
                Else
                    Dim toExp As New ToExpand With {.Value = Value.Value, .Editable = False, .Variable = True}
                    Dim tmpnode As New Node With {.Tag = toExp}
                    subNode.Nodes.Add(tmpnode)
                End If
            Else
                Dim subNode As New Node
                subNode.Text = ""
                subNode.Cells.Add(New Cell(Value.Key))
                Dim subCell As New Cell()
                subNode.Cells.Add(subCell)
                ' A Nothing value shows "NULL", and its type cell shows Object because
                ' GetParameterType sends Nothing to Case Else.
                If Value.Value Is Nothing Then
                    subNode.Cells.Add(New Cell("NULL"))
                ElseIf GetParameterType(Value.Value) = ParameterTypeEnum.Object Then
                    subNode.Cells.Add(New Cell(Value.Value.ToString()))
                Else
                    ' Converted with the UI culture, so a Double 1.5 shows as "1,5" under a
                    ' culture that uses a comma as decimal separator.
                    subNode.Cells.Add(New Cell(CStr(Convert.ChangeType(Value.Value, GetType(String), System.Globalization.CultureInfo.CurrentUICulture))))
                    If ParameterStyle = ParameterStyleEnum.VariableList Then
                        ' A magnifier button is hosted in the preview cell. Its Tag is the row, so
                        ' PreviewButton_Click can read that row's name and value cells.
                        Dim btn As New DevComponents.DotNetBar.ButtonItem With {.Image = My.Resources.Resources.Search_8x}
                        btn.Tag = subNode
                        btn.ImageFixedSize = New Size(8, 8)
                        AddHandler btn.Click, AddressOf PreviewButton_Click
                        subCell.HostedItem = btn
                    End If
                End If
                ' The "Typ" passed to the constructor is overwritten at once by the type name.
                Dim [cType] As Cell = New Cell("Typ") With {.Text = GetParameterType(Value.Value).ToString, .Editable = False}
                subNode.Cells.Add([cType])
                nodeOrTree.Nodes.Add(subNode)

            End If
        Next
    End Sub

    ''' <summary>
    ''' Adds one row per element of lst under nodeOrTree, numbered 1..n. That number minus one is
    ''' the index used by AfterCellEdit and tsmDelete_Click. Collection elements get a placeholder
    ''' child. Scalars get a value cell and, when editable or isVariable is set, a type cell.
    ''' </summary>
    Private Sub BuildTree(nodeOrTree As Object, lst As Object, editable As Boolean, isVariable As Boolean)
        Dim count As Integer = 0
        Dim total As Integer = 0
        If lst.GetType.IsArray Then
            total = lst.Length
        Else
            total = lst.count
        End If
        ' Progress is reported only when the control sits on a JobForm.
        Dim ownerForm As JobForm = TryCast(ParentForm, JobForm)
        For Each item As Object In lst
            ' For more than 100 elements a status message goes out every 100 elements. With 250
            ' elements, messages come at count 0, 100 and 200, showing 0%, 40% and 80%. DoEvents
            ' lets the UI repaint, and other queued events can run during the build.
            If total > 100 AndAlso ownerForm IsNot Nothing AndAlso count Mod 100 = 0 Then
                ownerForm.SendMessage(String.Format("{0} / {1}  ({2}%)", count, total, CInt(100 / total * count)))
                Application.DoEvents()
            End If
            ' Incremented before use, so row texts start at 1.
            count += 1
            Dim Nd As Node = New Node With {.Text = count.ToString}
            ' This empty cell fills the variable column.
            Nd.Cells.Add(New Cell(""))
            nodeOrTree.nodes.add(Nd)

            If TypeOf item Is ICollection Then
                ' For non-variable rows the Tag is the sub-list. New elements are added to it, and
                ' its child rows write into it through AfterCellEdit.
                If Not isVariable Then Nd.Tag = item
                ' The list label and count are shown only in variable mode; otherwise this cell
                ' stays empty.
                Nd.Cells.Add(New Cell(IIf(isVariable, String.Format("{0} ({1})", My.Resources.Language.ParameterTree_List, TryCast(item, ICollection)?.Count), "")))
                ' Every cell of a list row is locked; BeforeCellEdit also refuses rows that have
                ' children.
                For Each nodeCell As Cell In Nd.Cells
                    nodeCell.Editable = False

                Next

                Nd.Editable = False
                Nd.ImageKey = "List"
                Nd.ImageAlignment = DevComponents.AdvTree.eCellPartAlignment.NearCenter


                ' The placeholder carries this level's flags, so nested levels are built with the
                ' same editability and mode.
                Dim toExp As New ToExpand With {.Value = item, .Editable = editable, .Variable = isVariable}
                Dim tmpnode As New Node With {.Tag = toExp}
                Nd.Nodes.Add(tmpnode)

            Else
                ' Preview-column cell; in VariableList style it may host the magnifier button.
                Dim subCell As New Cell()
                Nd.Cells.Add(subCell)
                If item Is Nothing Then
                    Nd.Cells.Add(New Cell("NULL"))
                ElseIf GetParameterType(item) = ParameterTypeEnum.Object Then
                    Nd.Cells.Add(New Cell(item.ToString))
                Else
                    Nd.Cells.Add(New Cell(CStr(Convert.ChangeType(item, GetType(String), System.Globalization.CultureInfo.CurrentUICulture))))
                    If ParameterStyle = ParameterStyleEnum.VariableList Then
                        Dim btn As New DevComponents.DotNetBar.ButtonItem With {.Image = My.Resources.Resources.Search_8x}
                        btn.Tag = Nd
                        btn.ImageFixedSize = New Size(8, 8)
                        AddHandler btn.Click, AddressOf PreviewButton_Click
                        subCell.HostedItem = btn
                    End If
                End If

                ' Row editability follows the flag, but an Object-typed row is locked again below.
                Nd.Editable = editable
                ' The type cell exists only for editable or variable rows. Top-level rows in both
                ' Parameter styles are built with editable set to True, so ParameterReadonly rows
                ' get one too.
                If editable OrElse isVariable Then
                    Dim [cType] As Cell = New Cell("Typ")
                    ' Variable and read-only rows show the type as fixed text; editable Parameter
                    ' rows get a combo instead.
                    If isVariable OrElse _parameterStyle = ParameterStyleEnum.ParameterReadonly Then
                        [cType].Text = GetParameterType(item).ToString
                        [cType].Editable = False
                    Else
                        ' The combo's Tag is its row, which cbo_SelectedIndexChanged uses, and
                        ' AfterCellEdit reads its SelectedItem to pick the target type.
                        Dim cbo As New Windows.Forms.ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .FlatStyle = FlatStyle.Flat}
                        cbo.Items.AddRange(ParameterTypes)
                        cbo.Tag = Nd
                        Dim pt = GetParameterType(item)
                        ' The selection is set before AddHandler, so the initial choice does not
                        ' run the validation handler.
                        cbo.SelectedItem = pt
                        [cType].HostedControl = cbo
                        AddHandler cbo.SelectedIndexChanged, AddressOf cbo_SelectedIndexChanged
                        ' Object values have no text conversion, so their text cannot be edited.
                        If pt = ParameterTypeEnum.Object Then Nd.Editable = False
                    End If
                    Nd.Cells.Add([cType])

                End If

            End If

        Next
        ' Clears the status text, but only when progress was shown.
        If total > 100 AndAlso ownerForm IsNot Nothing Then
            ownerForm.SendMessage("")
            Application.DoEvents()
        End If

    End Sub

    ''' <summary>
    ''' A new array is built on every call, in a fixed order that gives the combo's item order.
    ''' </summary>
    Private Function ParameterTypes() As Object()
        Return New Object() {ParameterTypeEnum.Object, ParameterTypeEnum.String, ParameterTypeEnum.Integer, ParameterTypeEnum.Long, ParameterTypeEnum.Double, ParameterTypeEnum.Date}
    End Function

    ''' <summary>
    ''' Integer is Int32 and Long is Int64. Char counts as String and Single as Double, while
    ''' Nothing and any other type, such as Decimal or Byte, map to Object.
    ''' </summary>
    Private Function GetParameterType(o As Object) As ParameterTypeEnum

        Select Case True
            Case TypeOf o Is Int16, TypeOf o Is Int32, TypeOf o Is Integer
                Return ParameterTypeEnum.Integer
            Case TypeOf o Is Int64, TypeOf o Is Long
                Return ParameterTypeEnum.Long
            Case TypeOf o Is String, TypeOf o Is Char
                Return ParameterTypeEnum.String
            Case TypeOf o Is [Single], TypeOf o Is Double
                Return ParameterTypeEnum.Double
            Case TypeOf o Is DateTime
                Return ParameterTypeEnum.Date
            Case Else
                Return ParameterTypeEnum.Object
        End Select

    End Function

    ''' <summary>
    ''' Object falls through to Case Else and returns Object.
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
    ''' Opens an EditorWindow showing the clicked row's variable name and full value text. Its owner
    ''' is the first open JobForm, or none when there is none.
    ''' </summary>
    Private Sub PreviewButton_Click(sender As Object, e As EventArgs)
        Dim btn As DevComponents.DotNetBar.ButtonItem = TryCast(sender, DevComponents.DotNetBar.ButtonItem)
        If btn IsNot Nothing AndAlso btn.Tag IsNot Nothing Then
            Dim Node As Node = TryCast(btn.Tag, Node)
            If Node IsNot Nothing Then
                Dim frm As New EditorWindow(SyntaxEditorAttribute.SyntaxType.None, SyntaxEditorAttribute.IoType.Output, String.Format("{0}: {1}", My.Resources.Language.ParameterTree_Variable, Node.Cells(ColVariableIndex).Text), Node.Cells(ColValueIndex).Text, New List(Of String), "", "", "", "", True)
                Dim ownerForm As Form = Nothing
                For Each f As Form In Application.OpenForms
                    If TypeOf f Is JobForm Then
                        ownerForm = f
                        Exit For
                    End If
                Next
                frm.ShowDialog(ownerForm)
                ' ShowDialog does not dispose the form, so it is disposed here.
                frm.Dispose()
            End If
        End If

    End Sub

    Private Sub atParameter_KeyUp(sender As Object, e As KeyEventArgs) Handles atParameter.KeyUp
        ' Ctrl+C, with neither Alt nor Shift held, copies the text of the selected cell.
        If Not e.Alt AndAlso Not e.Shift AndAlso e.Control AndAlso e.KeyCode = Keys.C Then
            If atParameter.SelectedNode Is Nothing OrElse atParameter.SelectedNode.SelectedCell Is Nothing Then Return
            Windows.Forms.Clipboard.SetText(atParameter.SelectedNode.SelectedCell.Text)

        End If
    End Sub
    ''' <summary>
    ''' These index properties are assigned only in the constructor, through their backing fields.
    ''' </summary>
    Private ReadOnly Property ColVariableIndex As Integer
    Private ReadOnly Property ColPreviewIndex As Integer
    Private ReadOnly Property ColValueIndex As Integer
    Private ReadOnly Property ColTypeIndex As Integer
    ''' <summary>
    ''' In Parameter style, converts the typed text to the type chosen in the row's combo and stores
    ''' it in the parent list at row number minus one. For example, row "3" with Integer selected
    ''' and text "42" sets element 2 to 42. A failed conversion or store beeps and cancels the edit,
    ''' so the cell keeps its old text.
    ''' </summary>
    Private Sub atParameter_AfterCellEdit(sender As Object, e As DevComponents.AdvTree.CellEditEventArgs) Handles atParameter.AfterCellEdit
        Select Case _parameterStyle
            Case ParameterStyleEnum.Parameter
                Dim subNode As Node = e.Cell.Parent
                Dim Node As Node = subNode.Parent
                ' Val parses the row number text, so row "3" gives index 2.
                Dim index As Integer = Val(subNode.Text) - 1
                ' The parent's Tag is used through late binding, so either a list or an array can
                ' be indexed.
                Dim col As Object = Node.Tag
                Dim newValue As Object = Nothing
                ' Only editable Parameter rows get a combo, and BeforeCellEdit blocks the others.
                Dim typ = CType(CInt(TryCast(subNode.Cells(ColTypeIndex).HostedControl, ComboBox).SelectedItem), ParameterTypeEnum)
                Select Case typ
                    Case ParameterTypeEnum.Object
                        e.Cancel = True
                        Return
                    Case ParameterTypeEnum.String
                        newValue = e.NewText
                    ' For non-String types, empty text stores Nothing, while a String row stores
                    ' the text as typed, even when empty.
                    Case Else
                        Try
                            If String.IsNullOrEmpty(e.NewText) Then
                                newValue = Nothing
                            Else
                                newValue = Convert.ChangeType(e.NewText, ParameterTypeToType(typ), System.Globalization.CultureInfo.CurrentUICulture)
                            End If
                        Catch ex As Exception
                            Beep()
                            e.Cancel = True
                            Return
                        End Try
                End Select

                Try
                    col(index) = newValue
                Catch ex As Exception
                    Beep()
                    e.Cancel = True
                End Try
            Case ParameterStyleEnum.ParameterReadonly
                e.Cancel = True
                Return
            Case ParameterStyleEnum.VariableList
                ' Variable values are display-only, so any edit is rejected.
                e.Cancel = True
            Case Else

        End Select
    End Sub

    Private Sub atParameter_BeforeCellEdit(sender As Object, e As DevComponents.AdvTree.CellEditEventArgs) Handles atParameter.BeforeCellEdit
        ' Rows with children, meaning list rows with or without a placeholder, are never edited,
        ' and neither is any row in ParameterReadonly style.
        e.Cancel = e.Cell.Parent.HasChildNodes Or Me._parameterStyle = ParameterStyleEnum.ParameterReadonly
    End Sub
    ''' <summary>
    ''' Does not change the stored element. It only checks that the current value text converts to
    ''' the newly chosen type and clears the text if it does not. It acts on the row that hosts the
    ''' combo, which is kept in the combo's Tag.
    ''' </summary>
    Private Sub cbo_SelectedIndexChanged(sender As Object, e As EventArgs)
        Dim Node As Node = DirectCast(DirectCast(sender, ComboBox).Tag, Node)
        Dim valueText As String = Node.Cells(ColValueIndex).Text
        ' Blank text returns early, so changing the type of an empty row never beeps.
        If String.IsNullOrEmpty(valueText) Then Return
        Try
            Dim typ As ParameterTypeEnum = CType(CInt(TryCast(sender, ComboBox).SelectedItem), ParameterTypeEnum)
            Convert.ChangeType(valueText, ParameterTypeToType(typ), System.Globalization.CultureInfo.CurrentUICulture)
        Catch ex As Exception
            Beep()
            Node.Cells(ColValueIndex).Text = ""
        End Try
    End Sub

    Private Sub cmsParameter_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles cmsParameter.Opening
        ' Without a selection, or in read-only style, the menu is suppressed. With several rows
        ' selected only Delete is offered.
        If Me.atParameter.SelectedNodes.Count = 0 OrElse Me._parameterStyle = ParameterStyleEnum.ParameterReadonly Then
            e.Cancel = True
        ElseIf Me.atParameter.SelectedNodes.Count > 1 Then
            Me.tsmDelete.Enabled = True
            Me.tsmNewValue.Enabled = False
            Me.tsmNewList.Enabled = False
        Else
            ' Delete needs a parent list, so the root row cannot be deleted.
            Me.tsmDelete.Enabled = Me.atParameter.SelectedNode.Parent IsNot Nothing
            ' Adding needs a Tag that holds a collection, which is true for the root row and for
            ' list rows built outside variable mode.
            If TypeOf Me.atParameter.SelectedNode.Tag Is ICollection Then
                Me.tsmNewValue.Enabled = True
                Me.tsmNewList.Enabled = True
            Else
                Me.tsmNewValue.Enabled = False
                Me.tsmNewList.Enabled = False
            End If

        End If
    End Sub

    ''' <summary>
    ''' Appends Nothing to the selected list and adds a matching row whose type combo is preset to
    ''' String.
    ''' </summary>
    Private Sub tsmNewValue_Click(sender As Object, e As EventArgs) Handles tsmNewValue.Click
        Dim Node = Me.atParameter.SelectedNode
        ' A placeholder is expanded first so the existing elements exist before the new row is
        ' appended. If the user declines a large expansion, the add is abandoned so numbering
        ' stays in step.
        If HasPlaceholder(Node) Then Node.Expand()
        If HasPlaceholder(Node) Then Return
        Dim id = Node.Tag
        Dim elem As Object = Nothing
        id.add(elem)

        ' The row text is the new count: a list of 3 grows to 4, giving row "4", which maps to
        ' index 3.
        Dim subNode As New Node(id.count.ToString)
        ' These empty cells fill the variable, preview and value columns in that order.
        subNode.Cells.Add(New Cell(""))
        subNode.Cells.Add(New Cell(""))
        subNode.Cells.Add(New Cell(""))
        Dim [cType] As Cell = New Cell("Typ")
        Dim cbo As New Windows.Forms.ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .FlatStyle = FlatStyle.Flat}
        cbo.Items.AddRange(ParameterTypes)
        ' Preset before the handler is attached, so no validation runs for this selection.
        cbo.SelectedItem = ParameterTypeEnum.String
        cbo.Tag = subNode
        AddHandler cbo.SelectedIndexChanged, AddressOf cbo_SelectedIndexChanged
        [cType].HostedControl = cbo
        subNode.Cells.Add([cType])

        Node.Nodes.Add(subNode)
    End Sub

    ''' <summary>
    ''' Appends a new empty List(Of Object) and a list row whose Tag is that list, so later adds go
    ''' into it. No placeholder is needed because it starts empty.
    ''' </summary>
    Private Sub tsmNewList_Click(sender As Object, e As EventArgs) Handles tsmNewList.Click
        Dim Node = Me.atParameter.SelectedNode
        If HasPlaceholder(Node) Then Node.Expand()
        If HasPlaceholder(Node) Then Return
        Dim id = Node.Tag
        Dim elem As New List(Of Object)
        id.add(elem)

        Dim subNode As New Node(id.count.ToString)
        subNode.Tag = elem

        subNode.Cells.Add(New Cell(""))
        subNode.Cells.Add(New Cell(""))
        subNode.Cells.Add(New Cell(""))
        subNode.Cells.Add(New Cell(""))

        For Each c As Cell In subNode.Cells
            c.Editable = False
        Next

        subNode.Editable = False
        subNode.ImageKey = "List"
        subNode.ImageAlignment = DevComponents.AdvTree.eCellPartAlignment.NearCenter

        Node.Nodes.Add(subNode)
        ' Expanded so values added under it show at once.
        subNode.Expand()

    End Sub

    ''' <summary>
    ''' Removes the element at each selected row's 1-based number, then renumbers every sibling 1..n
    ''' so row texts keep matching list positions after the shift.
    ''' </summary>
    Private Sub tsmDelete_Click(sender As Object, e As EventArgs) Handles tsmDelete.Click
        Dim targets As New List(Of Node)
        For Each sel As Node In Me.atParameter.SelectedNodes
            ' The root row has no parent list and is skipped.
            If sel.Parent IsNot Nothing Then targets.Add(sel)
        Next
        ' Deleting from the highest number down keeps the lower positions valid. Deleting rows 2
        ' and 5 removes index 4 first, then index 1.
        targets.Sort(Function(a, b) Val(b.Text).CompareTo(Val(a.Text)))
        Dim parents As New List(Of Node)
        For Each nd As Node In targets
            Dim parentNode = nd.Parent
            Dim id As Object = parentNode.Tag
            Dim index As Double = Val(nd.Text) - 1
            id.RemoveAt(index)
            nd.Remove()
            ' Each affected parent is recorded once so its children can be renumbered after all
            ' removals.
            If Not parents.Contains(parentNode) Then parents.Add(parentNode)
        Next
        For Each parentNode As Node In parents
            Dim index As Integer = 0
            For Each n As Node In parentNode.Nodes
                index += 1
                n.Text = index.ToString
            Next
        Next
    End Sub

    ''' <summary>
    ''' Only placeholder nodes carry a ToExpand tag, so checking the first child is enough to tell
    ''' an unbuilt collection.
    ''' </summary>
    Private Function HasPlaceholder(nd As Node) As Boolean
        Return nd.HasChildNodes AndAlso TypeOf nd.Nodes(0).Tag Is ToExpand
    End Function
End Class
