''' <summary>
''' Builds one flat DataTable that interleaves rows copied from a metadata table and a parent-child
''' link table, and a tree of Node objects that point at those rows. The constructor finds the root
''' identifiers, then the recursive BuildHierarchie walks the links depth first, adding rows and
''' numbering each with a shared running Order counter. Node properties read and write the Level,
''' Order, Visible and Tree columns of their rows, so folding through SetNodeCollapsed edits the
''' table directly. The Data view, filtered on Visible=True, then shows only the unfolded part, and
''' GetColumnHeader builds header text from the alias sets kept by the constructor.
''' </summary>
Public Class MetaDataParentChildData
    ''' <summary>
    ''' Glyphs written into the Tree column by Node.Collapsed: hidden marks a folded node with
    ''' children, shown an unfolded one, and shown-no-child a leaf.
    ''' </summary>
    Private Const CStateHidden As String = "▷"
    Private Const CStateShown As String = "◢"
    Private Const CStateShownNoChild As String = "◿"
    ''' <summary>
    ''' Marks a GUID when no metadata row exists, and is the default for every attribute column.
    ''' </summary>
    Private Const CNotAvailable As String = "~N/A~"

    Public Sub New(ByVal metadata As DataTable, ByVal parentchild As DataTable, ByVal collapsed As Boolean, ByVal onlyNamedColumns As Boolean, ByVal aliasSetsMetaData As List(Of AliasSetsUtil.AliasSet), ByVal aliasSetsParentChild As List(Of AliasSetsUtil.AliasSet))
        ' -1 tells BuildDataTableFromMetaDataAndParentChild to size the attribute columns from the
        ' source tables. With onlyNamedColumns it becomes the largest Names count over both
        ' alias-set lists, so sets with 3 and 5 names give 5 columns. It stays -1 when both lists
        ' are empty.
        Dim metaColumns As Integer = -1

        If onlyNamedColumns Then
            For Each aliasSet As AliasSetsUtil.AliasSet In aliasSetsMetaData
                If aliasSet.Names.Count > metaColumns Then
                    metaColumns = aliasSet.Names.Count
                End If
            Next

            For Each aliasSet As AliasSetsUtil.AliasSet In aliasSetsParentChild
                If aliasSet.Names.Count > metaColumns Then
                    metaColumns = aliasSet.Names.Count
                End If
            Next
        End If

        Dim table As DataTable = BuildDataTableFromMetaDataAndParentChild(metadata, parentchild, metaColumns)

        ' Build Root Row
        Dim rowRoot = table.NewRow()
        ' The root node is created with no rows, and assigning this row gives it Level 0 and Order
        ' 0. It also gives Collapsed a row to write its glyph into.
        Me.Tree.MetaData = rowRoot
        rowRoot("Origin") = "Tree"
        rowRoot("Level") = 0
        rowRoot("Order") = 0
        rowRoot("GUID") = CNotAvailable
        table.Rows.Add(rowRoot)
        Me.Tree.Visible = True

        ' Build Hierarchie from metadata
        Dim rootdpsguids = (From rowMd As DataRow In metadata.Rows Where Not (From rowPc As DataRow In parentchild.Rows Where rowPc("DPSGUIDChild").Equals(rowMd("DPSGUID"))).Any() Select dpsguid = rowMd("DPSGUID").ToString()).Distinct().ToList()

        ' Add the others who only occur as parent
        Dim dpsguidsParent = (From rowPc1 As DataRow In parentchild.Rows Where Not (From rowPc As DataRow In parentchild.Rows Where rowPc("DPSGUIDChild").Equals(rowPc1("DPSGUIDParent"))).Any() Select dpsguid = rowPc1("DPSGUIDParent").ToString()).Distinct().ToList()
        ' The first list holds metadata DPSGUIDs that never appear as a child. The second holds
        ' parents that never appear as a child, even if they have no metadata row. Distinct below
        ' removes the overlap, so each root is built once.
        rootdpsguids.AddRange(dpsguidsParent)

        rootdpsguids = rootdpsguids.Distinct().ToList()

        If rootdpsguids.Count > 0 Then
            Dim level As Integer = 0
            Dim order As Integer = 0
            ' level stays 0, so each root goes through BuildHierarchie's root branch. order is
            ' passed ByRef and keeps counting across roots, so Order values are unique across the
            ' whole table.
            For Each parentDpsGuid As String In rootdpsguids
                BuildHierarchie(Me.Tree, table, metadata, parentchild, collapsed, parentDpsGuid, level, order)
            Next
        End If

        ' The root has child nodes whenever a root identifier was found, so it gets the shown
        ' glyph; with no roots it gets the no-child glyph.
        Me.Tree.Collapsed = False ' First level should be visible

        Dim visibleView = New DataView(table)
        ' A DataView follows later edits to the table, so rows hidden through Node.Visible drop
        ' out of Data without rebuilding it.
        visibleView.RowFilter = "Visible=True"
        ' Kept only for GetColumnHeader.
        _MetaDataAliasSets = aliasSetsMetaData
        _ParentChildAliasSets = aliasSetsParentChild
        _Data = visibleView
    End Sub

    Public ReadOnly Property Data As DataView

    Public Property MaxAttribMedaData As String

    Public Property MaxAttribParentchild As String

    Public Property Title As String

    Private ReadOnly Property MetaDataAliasSets As List(Of AliasSetsUtil.AliasSet)

    Private ReadOnly Property ParentChildAliasSets As List(Of AliasSetsUtil.AliasSet)

    Public Enum GetColumnHeaderEnum
        ''' <summary>
        ''' Evaluates to 3, both flag bits.
        ''' </summary>
        All = MetaData Or ParentChild
        MetaData = 1
        ParentChild = 2
    End Enum

    ''' <summary>
    ''' Returns the attribute name followed by one line for each alias set that has names, prefixed
    ''' MD: or PC:. If no set qualifies, the line is "MD: -" or "PC: -". For "Alias Set" the line
    ''' holds the set's own name; otherwise it holds what GetAliasnameOfAttribute gives for the
    ''' attribute. For example, with which = MetaData and two metadata sets returning "Width" and
    ''' "W", "Attribute01" becomes "Attribute01", "MD: Width" and "MD: W" on separate lines.
    ''' </summary>
    Public Function GetColumnHeader(ByVal attribute As String, Optional ByVal which As GetColumnHeaderEnum = GetColumnHeaderEnum.All)
        Dim result As String = attribute
        Dim strMd As String = String.Empty
        Dim strPc As String = String.Empty

        If attribute.Equals("Alias Set", StringComparison.OrdinalIgnoreCase) Then
            If ((which And GetColumnHeaderEnum.MetaData) > 0) Then
                For Each aliasSet As AliasSetsUtil.AliasSet In MetaDataAliasSets
                    If aliasSet.Names.Count > 0 Then
                        Dim aliasname As String = aliasSet.NameAliasSet

                        If Not String.IsNullOrEmpty(strMd) Then
                            strMd &= vbCrLf
                        End If

                        strMd &= String.Format("MD: {0}", aliasname)
                    End If
                Next
                If String.IsNullOrEmpty(strMd) Then
                    strMd = "MD: -"
                End If
            End If

            If ((which And GetColumnHeaderEnum.ParentChild) > 0) Then
                For Each aliasSet As AliasSetsUtil.AliasSet In ParentChildAliasSets
                    If aliasSet.Names.Count > 0 Then
                        Dim aliasname As String = aliasSet.NameAliasSet

                        If Not String.IsNullOrEmpty(strPc) Then
                            strPc &= vbCrLf
                        End If

                        strPc &= String.Format("PC: {0}", aliasname)
                    End If
                Next
                If String.IsNullOrEmpty(strPc) Then
                    strPc = "PC: -"
                End If
            End If
        Else
            If ((which And GetColumnHeaderEnum.MetaData) > 0) Then
                For Each aliasSet As AliasSetsUtil.AliasSet In MetaDataAliasSets
                    If aliasSet.Names.Count > 0 Then
                        Dim aliasname As String = aliasSet.GetAliasnameOfAttribute(attribute)

                        If Not String.IsNullOrEmpty(strMd) Then
                            strMd &= vbCrLf
                        End If

                        strMd &= String.Format("MD: {0}", aliasname)
                    End If
                Next
                If String.IsNullOrEmpty(strMd) Then
                    strMd = "MD: -"
                End If
            End If

            If ((which And GetColumnHeaderEnum.ParentChild) > 0) Then
                For Each aliasSet As AliasSetsUtil.AliasSet In ParentChildAliasSets
                    If aliasSet.Names.Count > 0 Then
                        Dim aliasname As String = aliasSet.GetAliasnameOfAttribute(attribute)

                        If Not String.IsNullOrEmpty(strPc) Then
                            strPc &= vbCrLf
                        End If

                        strPc &= String.Format("PC: {0}", aliasname)
                    End If
                Next
                If String.IsNullOrEmpty(strPc) Then
                    strPc = "PC: -"
                End If

            End If
        End If

        ' Each selected flag leaves its string at least "-", so text is appended for any flag
        ' combination. When which is 0, the attribute comes back unchanged.
        If Not String.IsNullOrEmpty(strMd) OrElse Not String.IsNullOrEmpty(strPc) Then
            If ((which And GetColumnHeaderEnum.MetaData) > 0) Then
                result &= vbCrLf & strMd
            End If
            If ((which And GetColumnHeaderEnum.ParentChild) > 0) Then
                result &= vbCrLf & strPc
            End If
        End If

        Return result
    End Function

    ''' <summary>
    ''' Wraps up to two rows of the flat table. The MetaData row carries Level, Order and the Tree
    ''' glyph, while the ParentChild row only has its Visible flag kept in step.
    ''' </summary>
    Public Class Node
        Public Sub New(ByVal rowMetaData As DataRow, ByVal rowParentChild As DataRow)
            MetaData = rowMetaData
            ParentChild = rowParentChild
        End Sub

        Public ReadOnly Property Nodes As List(Of Node) = New List(Of Node)()

        Public Property MetaData As DataRow

        Public Property ParentChild As DataRow

        ''' <summary>
        ''' Level and Order come from the MetaData row, so a node without one reports 0.
        ''' </summary>
        Public ReadOnly Property Level As Integer
            Get
                If (Not MetaData Is Nothing) Then
                    Return MetaData("Level")
                End If
                Return 0
            End Get
        End Property

        Public ReadOnly Property Order As Integer
            Get
                If Not MetaData Is Nothing Then
                    Return MetaData("Order")
                End If
                Return 0
            End Get
        End Property

        Public Property Visible As Boolean
            Get
                If Not MetaData Is Nothing Then
                    Return MetaData("Visible")
                End If
                Return True
            End Get
            Set(value As Boolean)
                ' Both rows are written so that a link row hides and shows together with its
                ' metadata row.
                If Not MetaData Is Nothing Then
                    MetaData("Visible") = value
                End If
                If Not ParentChild Is Nothing Then
                    ParentChild("Visible") = value
                End If
            End Set
        End Property

        ' We need the state to know how to fold
        Private _collapsed As Boolean = False
        ''' <summary>
        ''' Stores the fold state and rewrites the Tree cell as Level*4 spaces plus a glyph. For
        ''' example, a Level 2 folded node with children gets 8 spaces and the hidden glyph. The
        ''' glyph depends on Nodes.Count, so it must be set after the children are added.
        ''' </summary>
        Public Property Collapsed As Boolean
            Get
                Return _collapsed
            End Get
            Set(value As Boolean)
                _collapsed = value

                If (Not MetaData Is Nothing) Then
                    If (Me.Nodes.Count > 0) Then
                        MetaData("Tree") = Space(Level * 4) + If(value, MetaDataParentChildData.CStateHidden, MetaDataParentChildData.CStateShown)
                    Else
                        MetaData("Tree") = Space(Level * 4) + MetaDataParentChildData.CStateShownNoChild
                    End If
                End If
            End Set
        End Property
    End Class

    Public ReadOnly Property Tree As Node = New Node(Nothing, Nothing)

    ''' <summary>
    ''' Maps an Order value, such as one read from a row of Data, back to its node by a depth-first
    ''' search. An Order that belongs to a ParentChild row matches no node's Order, so the result is
    ''' Nothing.
    ''' </summary>
    Public Function GetNodeFromOrder(ByVal order As Integer) As Node
        If Me.Tree.Order.Equals(order) Then
            Return Me.Tree
        Else
            Return TraverseNodes(Me.Tree, order)
        End If
    End Function

    ''' <summary>
    ''' Pre-order search that returns the first node whose MetaData Order matches, or Nothing after
    ''' the whole subtree is checked.
    ''' </summary>
    Private Function TraverseNodes(ByVal parentNode As Node, ByVal order As Integer) As Node
        For Each n As Node In parentNode.Nodes
            If n.Order.Equals(order) Then
                Return n
            Else
                Dim found As Node = TraverseNodes(n, order)
                If Not found Is Nothing Then
                    Return found
                End If
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Updates the node's own flag and glyph, then fixes the visibility of its descendants; the
    ''' node itself stays visible.
    ''' </summary>
    Public Sub SetNodeCollapsed(ByVal node As Node, ByVal collapsed As Boolean)
        node.Collapsed = collapsed
        TraverseNodeCollapsed(node, collapsed, Not collapsed)
    End Sub

    Public Property HideParentChild As Boolean

    ''' <summary>
    ''' When collapsed is True, the whole subtree is hidden no matter what its stored flags are.
    ''' Otherwise each child takes the visible value (pcVisible is always True), and its own
    ''' children are shown only if it is visible and not folded. Stored Collapsed flags are never
    ''' changed here, so unfolding A restores B's earlier fold: B becomes visible while B's children
    ''' stay hidden.
    ''' </summary>
    Private Sub TraverseNodeCollapsed(ByVal parentNode As Node, ByVal collapsed As Boolean, ByVal visible As Boolean)
        Dim pcVisible = True

        For Each n As Node In parentNode.Nodes
            Dim isCollapsed = collapsed
            Dim isVisible As Boolean

            If collapsed Then
                isVisible = False
                n.Visible = False
            Else
                isCollapsed = n.Collapsed
                n.Visible = pcVisible And visible
                isVisible = visible And Not isCollapsed
            End If

            TraverseNodeCollapsed(n, isCollapsed, isVisible)
        Next
    End Sub

    ''' <summary>
    ''' The schema is the fixed columns, then Attribute01..N, then Visible.
    ''' </summary>
    Private Function BuildDataTableFromMetaDataAndParentChild(ByVal metadata As DataTable, ByVal parentchild As DataTable, ByVal maxColumns As Integer) As DataTable
        Dim table As New DataTable()
        table.Columns.Add("Tree", GetType(String))
        table.Columns.Add("GUID", GetType(String))
        table.Columns.Add("DPSGUID", GetType(String))
        table.Columns.Add("DPSGUIDParent", GetType(String))
        table.Columns.Add("DPSGUIDChild", GetType(String))
        table.Columns.Add("Origin", GetType(String))
        table.Columns.Add("Level", GetType(Integer))
        table.Columns.Add("Order", GetType(Integer))
        table.Columns.Add("Alias Set", GetType(String)).DefaultValue = String.Empty

        ' Reads the number after the 9-character "Attribute" prefix, so "Attribute12" gives 12.
        ' Max throws on an empty sequence, so both source tables need at least one such column.
        Dim maxMeta As Integer = (From c As DataColumn In metadata.Columns Where c.ColumnName.StartsWith("Attribute", StringComparison.OrdinalIgnoreCase) Select CInt(c.ColumnName.Substring(9))).Max()
        Dim maxPc As Integer = (From c As DataColumn In parentchild.Columns Where c.ColumnName.StartsWith("Attribute", StringComparison.OrdinalIgnoreCase) Select CInt(c.ColumnName.Substring(9))).Max()

        ' A limit from alias sets replaces both source counts, even if it is smaller.
        If (maxColumns > -1) Then
            maxMeta = maxColumns
            maxPc = maxColumns
        End If

        For i As Integer = 1 To Math.Max(maxMeta, maxPc)
            ' The name is padded to two digits, so 1 becomes "Attribute01". Source columns are
            ' copied only under matching names.
            Dim col As DataColumn = New DataColumn("Attribute" & i.ToString("00"), GetType(String)) With {.AllowDBNull = True, .DefaultValue = CNotAvailable}
            table.Columns.Add(col)
        Next

        ' Defaults to True so that each new row starts visible.
        Dim colVisible As DataColumn = New DataColumn("Visible", GetType(Boolean)) With {.DefaultValue = True}
        table.Columns.Add(colVisible)

        Return table
    End Function

    ''' <summary>
    ''' Adds rows and nodes under parentNode and advances order for each row. It returns False when
    ''' the parent has no link rows, a result the callers ignore.
    ''' </summary>
    Private Function BuildHierarchie(ByVal parentNode As Node,
                                     ByVal table As DataTable,
                                     ByVal metadata As DataTable,
                                     ByVal parentchild As DataTable,
                                     ByVal collapsed As Boolean,
                                     ByVal parentDpsGuid As String,
                                     ByVal level As Integer,
                                     ByRef order As Integer) As Boolean
        Dim viewPc As DataView = New DataView(parentchild)
        Dim filter As String = String.Format("DPSGUIDParent='{0}'", parentDpsGuid)

        ' An empty parent identifier also matches links whose parent is NULL.
        If String.IsNullOrEmpty(parentDpsGuid) Then
            filter &= " OR DPSGUIDParent IS NULL"
        End If

        ' Only columns that exist in both the source table and the flat table are copied. Other
        ' cells keep their defaults.
        Dim colMdDv As New List(Of String)
        For Each col As DataColumn In metadata.Columns
            If table.Columns.Contains(col.ColumnName) Then
                colMdDv.Add(col.ColumnName)
            End If
        Next

        Dim colPcDv As New List(Of String)
        For Each col As DataColumn In parentchild.Columns
            If table.Columns.Contains(col.ColumnName) Then
                colPcDv.Add(col.ColumnName)
            End If
        Next

        ' Root branch: adds a single Level 1 MetaData row for the root identifier, then recurses
        ' at Level 2 to add its linked children.
        If (level = 0) Then
            level += 1
            Dim rowMd As DataRow = table.NewRow()
            rowMd("Origin") = "MetaData"
            rowMd("Level") = level
            order += 1
            rowMd("Order") = order

            Dim viewMd As DataView = New DataView(metadata)
            viewMd.RowFilter = String.Format("DPSGUID='{0}'", parentDpsGuid)
            If (viewMd.Count > 0) Then
                Dim rowView = viewMd(0)
                If (viewMd.Count > 0) Then
                    For Each col In colMdDv
                        rowMd(col) = rowView(col)
                    Next
                End If
            Else
                rowMd("GUID") = CNotAvailable
                rowMd("DPSGuid") = parentDpsGuid
            End If
            table.Rows.Add(rowMd)

            Dim mdNode As Node = New Node(rowMd, Nothing)
            mdNode.MetaData = rowMd
            parentNode.Nodes.Add(mdNode)

            ' Recursing before setting Collapsed lets the glyph see the real child count. The
            ' root-level node is never hidden here; only its glyph shows the fold.
            BuildHierarchie(mdNode, table, metadata, parentchild, collapsed, parentDpsGuid, level + 1, order)
            mdNode.Collapsed = collapsed

            ' Marks the row as Unchanged in the table's change tracking.
            rowMd.AcceptChanges()
        Else
            viewPc.RowFilter = filter
            If viewPc.Count > 0 Then
                For Each rowView As DataRowView In viewPc
                    ' Each link adds a pair of rows with consecutive Order values: a MetaData row
                    ' for the child, filled from its metadata if present, and a ParentChild row
                    ' for the link. If the order count is 1, the child's rows take 2 and 3, and
                    ' its own children start at 4.
                    Dim dpsguid As String = rowView("DPSGUIDChild").ToString()
                    Dim viewMd As DataView = New DataView(metadata) With {.RowFilter = String.Format("DPSGUID='{0}'", dpsguid)}
                    Dim rowMdView As DataRowView = If(viewMd.Count > 0, viewMd(0), Nothing)

                    Dim rowMd As DataRow = table.NewRow()
                    ' Placeholder indentation; Collapsed overwrites it with indentation plus a
                    ' glyph once the children are built.
                    rowMd("Tree") = Space(level * 4)
                    rowMd("Origin") = "MetaData"
                    rowMd("Level") = level
                    order += 1
                    rowMd("Order") = order
                    If (viewMd.Count > 0) Then
                        For Each col In colMdDv
                            rowMd(col) = rowMdView(col)
                        Next
                    End If
                    table.Rows.Add(rowMd)

                    Dim rowPc As DataRow = table.NewRow()
                    rowPc("Origin") = "ParentChild"
                    rowPc("Level") = level
                    order += 1
                    rowPc("Order") = order
                    For Each col In colPcDv
                        rowPc(col) = rowView(col)
                    Next
                    table.Rows.Add(rowPc)

                    Dim pcNode As Node = New Node(rowMd, rowPc)
                    parentNode.Nodes.Add(pcNode)

                    BuildHierarchie(pcNode, table, metadata, parentchild, collapsed, dpsguid, level + 1, order)
                    pcNode.Collapsed = collapsed
                    ' When collapsed, every node below the root level is hidden on both its rows,
                    ' because each recursive call hides its own pair.
                    pcNode.Visible = Not collapsed

                    rowMd.AcceptChanges()
                    rowPc.AcceptChanges()
                Next
            Else
                ' No links under this parent, so the node becomes a leaf.
                Return False
            End If
        End If

        Return True
    End Function
End Class
