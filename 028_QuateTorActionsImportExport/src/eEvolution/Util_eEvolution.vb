' Builds an XML tree from slash-separated paths held in alias names, using an XmlElement subclass
' that carries an Id and three state flags. WriteRow walks each path of one data row from a given
' root node. It reuses a child with the same name and Id or appends a new one, then writes the
' column value as the leaf's text or as an attribute, optionally preceded by debug comments. The
' IsValue, IsNull and IsCollection flags set during that walk are what
' TraverseCheckForEmptyCollections reads to drop valueless elements and empty collections.
' GetRootNode checks that all alias paths start with the same first segment and returns it.
Imports System.Text.RegularExpressions
Imports System.Xml

Namespace eEvolution
    ''' <summary>
    ''' Basis Node 
    ''' </summary>
    Public Class DpsNode
        Inherits XmlElement

        ''' <summary>
        ''' Keeps the owning document so that WriteRow can create sibling nodes and comments through
        ''' Document.
        ''' </summary>
        Protected Friend Sub New(ByVal prefix As String, ByVal localName As String, ByVal namespaceURI As String, ByVal doc As XmlDocument)
            MyBase.New(prefix, localName, namespaceURI, doc)
            _Document = doc
        End Sub

        ''' <summary>
        ''' Text and comment children are filtered out, and each element child is cast to DpsNode.
        ''' An element child of another type makes the cast throw. A new list is returned on every
        ''' call.
        ''' </summary>
        ReadOnly Property DpsChildNodes As List(Of DpsNode)
            Get
                Return (From n In Me.ChildNodes
                        Where TypeOf (n) Is XmlNode AndAlso DirectCast(n, XmlNode).NodeType = XmlNodeType.Element
                       ).Cast(Of DpsNode).ToList()
            End Get
        End Property

        Private _Document As XmlDocument

        Public ReadOnly Property Document As XmlDocument
            Get
                Return _Document
            End Get
        End Property

        ''' <summary>
        ''' Together with the element name, this decides in WriteRow whether an existing child is
        ''' reused. The empty default matches path segments that have no bracket id.
        ''' </summary>
        Private _Id As String = String.Empty

        Public Property Id As String
            Get
                Return _Id
            End Get
            Set(ByVal value As String)
                _Id = value
            End Set
        End Property

        ''' <summary>
        ''' Set only for segments with an explicit id such as "Pos[5]". Such a node is emptied
        ''' during pruning when none of its children carries content.
        ''' </summary>
        Private _IsCollection As Boolean = False

        Public Property IsCollection As Boolean
            Get
                Return _IsCollection
            End Get
            Set(ByVal value As Boolean)
                _IsCollection = value
            End Set
        End Property

        ''' <summary>
        ''' Marks a leaf whose text holds a column value. Pruning neither recurses into it nor
        ''' removes it.
        ''' </summary>
        Private _IsValue As Boolean = False

        Public Property IsValue As Boolean
            Get
                Return _IsValue
            End Get
            Set(ByVal value As Boolean)
                _IsValue = value
            End Set
        End Property

        ''' <summary>
        ''' Starts True and is cleared only when WriteRow writes a non-null value as text or as an
        ''' attribute.
        ''' </summary>
        Private _IsNull As Boolean = True

        Public Property IsNull As Boolean
            Get
                Return _IsNull
            End Get
            Set(ByVal value As Boolean)
                _IsNull = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Hilfsklasse. Rekursive Methode um Collection Nodes zu entfernen, welche keine Inhalte enthalten 
    ''' </summary>
    Friend Class Util


        ''' <summary>
        ''' Example: a collection whose only child is a value leaf with a null value. The leaf stays
        ''' because of IsValue, but no child clears EmptyCollections, so the collection is emptied.
        ''' In the grandparent's pass it then has no children, is not a value and is null, so it is
        ''' removed.
        ''' </summary>
        Public Shared Sub TraverseCheckForEmptyCollections(nodeParent As DpsNode)

            Dim EmptyCollections As Boolean = True
            Dim removeCollections As New List(Of DpsNode)

            For Each node As DpsNode In nodeParent.DpsChildNodes
                ' Recursion runs before the checks below, so a child emptied by its own pass is
                ' already childless when it is judged.
                If (node.HasChildNodes AndAlso Not node.IsValue) Then
                    TraverseCheckForEmptyCollections(node)
                End If
                ' A sibling counts as content if it still has children and is not a value, or if
                ' it received any value.
                If (node.HasChildNodes AndAlso Not node.IsValue) OrElse Not node.IsNull Then
                    EmptyCollections = False
                End If
                If Not node.IsValue AndAlso Not node.HasChildNodes AndAlso node.IsNull Then
                    removeCollections.Add(node)
                End If
            Next

            ' Removal happens after the scan over the child list, once all siblings have been
            ' judged.
            For Each item In removeCollections
                nodeParent.RemoveChild(item)
            Next

            ' RemoveAll clears attributes as well as children, so attribute values on the
            ' collection node itself are dropped too.
            If EmptyCollections AndAlso nodeParent.IsCollection Then
                nodeParent.RemoveAll()
            End If

        End Sub

        ''' <summary>
        ''' Example: "Root/A" and "Root/B|Root/C" give "Root", while adding "Other/D" throws. Only
        ''' the text before the first "/" of the whole name is compared, and no names returns an
        ''' empty string.
        ''' </summary>
        Public Shared Function GetRootNode(ByVal aliasSet As AliasSetsUtil.AliasSet) As String

            Dim rootNodeNames As String = String.Empty
            For Each item As String In aliasSet.Names
                Dim rootNodename = item.Split("/"c).First
                If String.IsNullOrEmpty(rootNodeNames) Then
                    rootNodeNames = rootNodename
                Else
                    If Not rootNodeNames.Equals(rootNodename) Then
                        Throw New ApplicationException(String.Format(My.Resources.Language.eEvolutionExport_Msg_RootNodenameIsNotUnique, rootNodeNames, rootNodename))
                    End If
                End If
            Next

            Return rootNodeNames

        End Function
        ''' <summary>
        ''' Each alias name can hold several "|"-separated paths that all receive the same column
        ''' value. The first segment of every path is skipped because rootNode stands for it.
        ''' </summary>
        Public Shared Sub WriteRow(ByVal row As DataRow, ByVal tableName As String, ByVal dpsguids As List(Of String), ByVal aliasSet As AliasSetsUtil.AliasSet, ByVal rootNode As DpsNode, ByVal debugOutput As Boolean)

            For Each item As String In aliasSet.Names
                For Each dpspath In item.Split(New String() {"|"}, StringSplitOptions.RemoveEmptyEntries).ToList()

                    Dim currentParentNodes As DpsNode = rootNode

                    ' Aktueller Node und übergeordneter Node des letzen Elements
                    Dim currentNewNode As DpsNode = Nothing

                    ' Liste der Koten getrennt
                    Dim nodes = (dpspath.Split("/"c)).ToList().Skip(1).ToList()

                    ' Index into dpsguids for empty brackets. It restarts for every path, so the
                    ' first "[]" takes dpsguids(0) and the second takes dpsguids(1).
                    Dim counter As Integer = -1
                    ' Only the last segment can set this, so it affects only that segment and the
                    ' leaf write after the loop.
                    Dim isValue As Boolean = False

                    Dim count As Integer = nodes.Count - 1
                    For index As Integer = 0 To count

                        Dim nodename As String = nodes(index)
                        Dim newNode As DpsNode = Nothing
                        Dim dpsguid As String = String.Empty
                        Dim isCollection As Boolean = False
                        ' Testen ob es Kinder gibt, welche auf diesen Namen passen

                        '  Extrahiert die DPSGUID aus dem Pfad
                        If nodename.EndsWith("]") Then
                            ' "Pos[abc]" yields id "abc" and makes the node a collection. "Pos[]"
                            ' yields nothing and takes the next dpsguids entry instead. Past the
                            ' end of that list the id stays empty.
                            Dim guidRegex As New Regex("(?<=\[)(.*?)(?=\]$)")
                            dpsguid = guidRegex.Match(nodename)?.Value
                            If String.IsNullOrEmpty(dpsguid) Then
                                counter += 1
                                If counter < dpsguids.Count Then
                                    dpsguid = dpsguids(counter)
                                End If
                            Else
                                isCollection = True
                            End If
                            ' The name is cut at its last "[", so "Pos[abc]" becomes "Pos".
                            nodename = nodename.Substring(0, nodename.LastIndexOf("["))

                        ElseIf index = count AndAlso nodename.StartsWith("@") Then
                            isValue = True
                            nodename = nodename.Substring(1)
                        End If

                        If Not isValue Then
                            For Each n In currentParentNodes.DpsChildNodes()
                                If n.NodeType = XmlNodeType.Element Then
                                    ' Vergleich mit Name und Id 
                                    If n.Name.Equals(nodename) AndAlso dpsguid.Equals(n.Id) Then
                                        newNode = n
                                        Exit For
                                    End If
                                End If
                            Next

                            If newNode Is Nothing Then
                                ' The new node keeps IsNull True until a value reaches it.
                                newNode = New DpsNode("", nodename, "", rootNode.Document) With {.Id = dpsguid,
                                                                                                 .IsCollection = isCollection}
                                currentParentNodes.AppendChild(newNode)

                                ' Debug comments are written only for ids taken from dpsguids.
                                ' Index 0 documents DPSGUID and index 1 documents the parent and
                                ' child pair, while other positions add nothing.
                                If debugOutput AndAlso dpsguids.Contains(dpsguid) Then
                                    Dim comment As String = String.Empty

                                    Select Case dpsguids.IndexOf(dpsguid)
                                        Case 0
                                            comment = String.Format("{0}.DPSGUID={1}", tableName, dpsguids(0))
                                            Exit Select
                                        Case 1
                                            comment = String.Format("{0}.DPSGUIDParent={1} {2}.DPSGUIDChild={3}", tableName, dpsguids(0), tableName, dpsguids(1))
                                            Exit Select
                                    End Select

                                    If Not String.IsNullOrEmpty(comment) Then
                                        ' An existing comment right before the node is extended
                                        ' instead of adding a second one.
                                        Dim commentOld = newNode.PreviousSibling
                                        If commentOld IsNot Nothing AndAlso commentOld.NodeType = XmlNodeType.Comment Then
                                            Dim DpsCommentOld = TryCast(newNode.PreviousSibling, XmlComment)

                                            DpsCommentOld.Value = DpsCommentOld.Value & " " & comment
                                        Else
                                            Dim comment_DpsGuiD As XmlComment = rootNode.Document.CreateComment(comment)
                                            newNode.ParentNode.InsertBefore(comment_DpsGuiD, newNode)
                                        End If
                                    End If
                                End If
                            End If

                            currentParentNodes = newNode

                            ' Stays Nothing when the last segment is an attribute, so the leaf
                            ' write below is skipped.
                            If index = count Then
                                currentNewNode = newNode
                            End If
                        ElseIf Not IsDBNull(row(aliasSet.Attribute(item))) Then
                            Dim value As String = row(aliasSet.Attribute(item)).ToString()
                            currentParentNodes.IsNull = False
                            currentParentNodes.SetAttribute(nodename, value)
                        End If

                    Next

                    ' Write Value of Last Subnode
                    If Not isValue AndAlso currentNewNode IsNot Nothing Then
                        ' The flag is set even for null values, so pruning keeps the leaf itself
                        ' and decides only about its collection parent.
                        currentNewNode.IsValue = True
                        If debugOutput Then
                            Dim comment As String = String.Format("{0}.{1}", tableName, aliasSet.Attribute(item))
                            Dim commentOld = currentNewNode.PreviousSibling
                            If commentOld IsNot Nothing AndAlso commentOld.NodeType = XmlNodeType.Comment Then
                                Dim commentDps = TryCast(currentNewNode.PreviousSibling, XmlComment)

                                commentDps.Value = commentDps.Value & " " & comment
                            Else
                                Dim comment_DpsGuiD As XmlComment = rootNode.Document.CreateComment(comment)
                                currentNewNode.ParentNode.InsertBefore(comment_DpsGuiD, currentNewNode)
                            End If
                        End If
                        If IsDBNull(row(aliasSet.Attribute(item))) Then
                            ' A DBNull value leaves an empty element in the output and IsNull
                            ' stays True.
                            currentNewNode.IsEmpty = True
                        Else
                            Dim value As String = row(aliasSet.Attribute(item)).ToString()
                            ' InnerText replaces earlier content, so a later path that resolves to
                            ' this same node overwrites the value.
                            currentNewNode.InnerText = value
                            currentNewNode.IsNull = False
                        End If


                    End If

                Next

            Next

        End Sub

    End Class

End Namespace
