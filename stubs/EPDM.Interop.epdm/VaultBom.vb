' Stand-in for a computed bill of materials of the PDM vault (EPDM.Interop.epdm IEdmBomView2,
' IEdmBomCell): the file and the files it references, level by level (the file itself is level 0),
' each as built (the referenced version) or in its latest version. Every layout shows the file name
' and the card variables that the listed versions hold, in the order of their names.
Namespace EPDM.Interop.epdm

    Friend Class VaultBom
        Implements IEdmBomView2

        Private ReadOnly _rows As New List(Of Object)
        Private ReadOnly _store As VaultStore

        Public Sub New(file As VaultFile, version As Integer, configuration As String, asBuilt As Boolean)
            _store = file.Vault.Session
            Add(file.Rec, version, 0, asBuilt, New HashSet(Of Integer))
        End Sub

        Private Sub Add(f As FileRec, version As Integer, level As Integer, asBuilt As Boolean, path As HashSet(Of Integer))
            If version <= 0 OrElse version > f.Versions.Count Then version = f.Versions.Count
            _rows.Add(New VaultBomRow With {.Store = _store, .File = f, .Version = version, .Level = level})
            If Not path.Add(f.ID) Then Return
            For Each r In f.Refs
                Dim c = _store.GetFile(r.Child)
                If c IsNot Nothing Then Add(c, If(asBuilt, r.Version, 0), level + 1, asBuilt, path)
            Next
            path.Remove(f.ID)
        End Sub

        Public Sub GetRows(ByRef rows As Object()) Implements IEdmBomView.GetRows
            rows = _rows.ToArray
        End Sub

        Public Sub GetColumns(ByRef columns As EdmBomColumn()) Implements IEdmBomView.GetColumns
            Dim cols As New List(Of EdmBomColumn) From {New EdmBomColumn With {.mbsCaption = "Name", .meType = EdmBomColumnType.EdmBomCol_FileName}}
            For Each n In _rows.Cast(Of VaultBomRow).SelectMany(Function(r) r.Vars.Keys.Select(Function(k) k.Split(vbTab(0))(1))).Distinct.OrderBy(Function(x) x)
                Dim id As Integer = _store.VariableId(n)
                cols.Add(New EdmBomColumn With {.mbsCaption = _store.Data.Variables(id - 1), .mlVariableID = id, .meType = EdmBomColumnType.EdmBomCol_Variable})
            Next
            columns = cols.ToArray
        End Sub

    End Class

    Friend Class VaultBomRow
        Implements IEdmBomCell

        Public Store As VaultStore, File As FileRec, Version As Integer, Level As Integer

        Public ReadOnly Property Vars As Dictionary(Of String, String)
            Get
                Return File.Versions(Version - 1).Vars
            End Get
        End Property

        Public Function GetTreeLevel() As Integer Implements IEdmBomCell.GetTreeLevel
            Return Level
        End Function

        Public Sub GetVar(variableId As Integer, columnType As EdmBomColumnType, configuration As String, ByRef value As Object, ByRef computedValue As Object, ByRef isReadOnly As Boolean) Implements IEdmBomCell.GetVar
            If columnType = EdmBomColumnType.EdmBomCol_FileName Then
                value = File.Name
            Else
                value = VaultStore.GetVar(Vars, configuration, Store.Data.Variables(variableId - 1))
            End If
            computedValue = value
            isReadOnly = True
        End Sub

    End Class

End Namespace
