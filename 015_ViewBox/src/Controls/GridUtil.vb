' Stores and restores the display order of a DataGrid's visible columns under a view name, in one
' shared XML document that is kept in a file in the user's application data folder. Load first
' records the grid's current order as that name's standard order, then applies any saved order.
' Save overwrites the saved order for the name. Delete drops the saved entry and reapplies the
' standard order. Every path goes through the lazily built XmlDoc property, which also sets
' _xmlFile, so the file path is known before any save.
Imports ViewBox.Controls
Imports System.Windows.Controls
Imports System.Xml
Imports System.IO

Namespace Controls
Public Class GridUtil
    ''' <summary>
    ''' Cached document shared by all grids and names; it stays Nothing until XmlDoc is first read.
    ''' </summary>
    Private Shared _xml As XmlDocument
    Private Const CRootNode As String = "ViewBoxGrid"
    Private Const CVersion As String = "1"
    ''' <summary>
    ''' Per name, the column order seen at the first Load in this process; an entry is added once
    ''' and never replaced.
    ''' </summary>
    Private Shared ReadOnly ListStandard As Dictionary(Of String, List(Of ColumnOrder)) = New Dictionary(Of String, List(Of ColumnOrder))
    ''' <summary>
    ''' Stays empty until the XmlDoc getter has run.
    ''' </summary>
    Private Shared _xmlFile As String = ""

    ''' <summary>
    ''' Hidden columns are left out. For example, visible columns A (index 2) and B (index 0) are
    ''' stored as B,0 then A,2.
    ''' </summary>
    Public Shared Sub Save(ByVal grid As DataGrid, ByVal name As String)
        Dim list = New List(Of ColumnOrder)()
        Dim query = From c In grid.Columns
                    Where c.Visibility = Windows.Visibility.Visible
                    Select cdi = New ColumnOrder(DataGridColumnUtil.GetName(c), c.DisplayIndex)
                    Order By cdi.DisplayIndex
        list.AddRange(query)
        SaveToXml(name, list)
    End Sub


    ''' <summary>
    ''' GetDefault must run before the saved order is applied, so the standard order reflects the
    ''' grid's own layout. If nothing valid is saved, the grid is left as it is.
    ''' </summary>
    Public Shared Sub Load(ByVal grid As DataGrid, ByVal name As String)
        GetDefault(grid, name)

        Dim list As List(Of ColumnOrder) = LoadFromXml(name)
        If list.Count > 0 Then
            SetGridColumnsDisplayindex(grid, list)
        End If
    End Sub

    ''' <summary>
    ''' A failed file write is ignored, so the file may keep the entry while memory does not. The
    ''' standard order is reapplied even when no saved entry existed.
    ''' </summary>
    Public Shared Sub Delete(ByVal grid As DataGrid, ByVal name As String)
        Dim root = XmlDoc.SelectSingleNode("/" & CRootNode)
        Dim oldView = root.SelectSingleNode("Grid[@Name='" + name + "']")
        If oldView IsNot Nothing Then
            root.RemoveChild(oldView)
            Try
                XmlDoc.Save(_xmlFile)
            Catch ex As Exception

            End Try
        End If

        ' This has an effect only if Load ran earlier for this name.
        Standard(grid, name)
    End Sub

    Public Shared Sub Standard(ByVal grid As DataGrid, ByVal name As String)
        If ListStandard.ContainsKey(name) Then
            SetGridColumnsDisplayindex(grid, ListStandard(name))
        End If
    End Sub

    ''' <summary>
    ''' Runs its capture only the first time a name is seen.
    ''' </summary>
    Private Shared Sub GetDefault(ByVal grid As DataGrid, ByVal name As String)
        Dim list = New List(Of ColumnOrder)()

        If Not ListStandard.ContainsKey(name) Then
            Dim query = From c In grid.Columns
                Where c.Visibility = Windows.Visibility.Visible
                Select c
                Order By c.DisplayIndex
            For Each c In query
                list.Add(New ColumnOrder(DataGridColumnUtil.GetName(c), c.DisplayIndex))
            Next

            ListStandard.Add(name, list)
        End If
    End Sub

    ''' <summary>
    ''' Starts from an empty document whose root carries culture and version. It swaps in the file's
    ''' content only if the file loads and has the expected root element. Otherwise the empty
    ''' document stays and overwrites the file on the next save.
    ''' </summary>
    Private Shared ReadOnly Property XmlDoc As XmlDocument
        Get
            If (_xml Is Nothing) Then
                _xml = New XmlDocument()
                Dim xmlDeclaration = _xml.CreateXmlDeclaration("1.0", "UTF-8", Nothing)
                Dim rootElement As XmlElement = _xml.CreateElement(CRootNode)
                rootElement.SetAttribute("Culture", Threading.Thread.CurrentThread.CurrentUICulture.Name)
                rootElement.SetAttribute("Version", CVersion)
                _xml.InsertBefore(xmlDeclaration, _xml.DocumentElement)
                _xml.AppendChild(rootElement)

                ' Check path for storing xml
                Dim folder As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "SOLROTIA Software\ViewBox")
                If Not Directory.Exists(folder) Then Directory.CreateDirectory(folder)
                Try
                    ' The path is set before loading, so later saves still have a target even if
                    ' loading throws.
                    _xmlFile = Path.Combine(folder, "ViewBox.Grid.xml")
                    If File.Exists(_xmlFile) Then
                        Dim xmlFromFile As New XmlDocument
                        xmlFromFile.Load(_xmlFile)
                        If xmlFromFile.SelectSingleNode("/" & CRootNode) IsNot Nothing Then
                            _xml = xmlFromFile
                        End If
                    End If
                Catch ex As Exception

                End Try
            End If
            Return _xml
        End Get
    End Property

    ''' <summary>
    ''' Pairs a column name with its display position.
    ''' </summary>
    Private Class ColumnOrder
        Public Sub New(ByVal columnname As String, ByVal displayIndex As Integer)
            Me.DisplayIndex = displayIndex
            Me.ColumnName = columnname
        End Sub
        Public Property ColumnName As String
        Public Property DisplayIndex As Integer
    End Class


    Private Shared Function LoadFromXml(ByVal name As Object) As List(Of ColumnOrder)
        Dim listCol = New List(Of ColumnOrder)()

        ' Returns an empty list when no Grid element has this name.
        Dim xmlViews = XmlDoc.SelectSingleNode("/" + CRootNode + "/Grid[@Name='" + name + "']")
        If xmlViews IsNot Nothing Then
            listCol = XmlNodeToListColumnOrder(xmlViews)
        End If

        Return listCol
    End Function

    Private Shared Sub SaveToXml(ByVal name As String, ByVal listCol As List(Of ColumnOrder))
        Dim xmlView As XmlElement = XmlDoc.SelectSingleNode("/" & CRootNode & "/Grid[@Name='" & name & "']")

        If xmlView Is Nothing Then
            ' View not available in xml
            Dim root = XmlDoc.SelectSingleNode("/" & CRootNode)
            xmlView = XmlDoc.CreateElement("Grid")
            root.AppendChild(xmlView)
        Else
            ' RemoveAll also clears attributes, which is why Name is set again below.
            xmlView.RemoveAll()
        End If

        xmlView.SetAttribute("Name", name)
        For Each col As ColumnOrder In listCol
            Dim xmlCol = XmlDoc.CreateElement("Column")
            xmlCol.SetAttribute("Name", col.ColumnName)
            xmlCol.SetAttribute("Index", col.DisplayIndex.ToString)
            xmlView.AppendChild(xmlCol)
        Next

        Try
            XmlDoc.Save(_xmlFile)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Skips entries with a missing Name or a non-numeric Index, then sorts the rest ascending;
    ''' Index values "2" and "0" come out as 0, 2.
    ''' </summary>
    Private Shared Function XmlNodeToListColumnOrder(ByVal xmlNode As XmlElement) As List(Of ColumnOrder)
        Dim list = New List(Of ColumnOrder)()

        For Each node As Xml.XmlElement In xmlNode.SelectNodes("Column")
            Dim name = node.GetAttribute("Name")
            Dim index = node.GetAttribute("Index")
            If Not String.IsNullOrEmpty(name) AndAlso Not String.IsNullOrEmpty(index) AndAlso IsNumeric(index) Then
                list.Add(New ColumnOrder(name, Val(index)))
            End If
        Next

        If list.Count > 0 Then
            list.Sort(Function(x, y) x.DisplayIndex.CompareTo(y.DisplayIndex))
        End If

        Return list
    End Function

    ''' <summary>
    ''' Stored indices only fix the order. Positions are renumbered from 0, skipping names the grid
    ''' lacks or that are hidden. For example, saved B, X, A with no column X gives B 0 and A 1.
    ''' Single throws if two columns share a name.
    ''' </summary>
    Private Shared Sub SetGridColumnsDisplayindex(ByVal grid As DataGrid, ByVal listCol As List(Of ColumnOrder))
        Dim displayIndex = 0
        For Each cdi As ColumnOrder In listCol
            If CheckDataGridContains(grid, cdi.ColumnName) Then
                Dim col As DataGridColumn = grid.Columns.Single(Function(c) DataGridColumnUtil.GetName(c) = cdi.ColumnName)
                If col IsNot Nothing AndAlso col.Visibility = Windows.Visibility.Visible Then
                    grid.Columns.Single(Function(c) DataGridColumnUtil.GetName(c) = cdi.ColumnName).DisplayIndex = displayIndex
                    displayIndex += 1
                End If
            End If
        Next
    End Sub


    ''' <summary>
    ''' Linear search with case-sensitive comparison.
    ''' </summary>
    Private Shared Function CheckDataGridContains(ByVal grid As DataGrid, ByVal columnName As String) As Boolean
        For Each col As DataGridColumn In grid.Columns
            If DataGridColumnUtil.GetName(col).Equals(columnName) Then
                Return True
            End If
        Next
        Return False
    End Function

End Class
End Namespace
