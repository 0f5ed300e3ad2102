' Saves, restores and resets the visible column order of DataGridView controls under a layout
' name, keeping the saved layouts in an XML file in the user's application data folder. Save
' snapshots the order into the shared XmlDoc and writes the file. Load records the grid's current
' order in memory as the standard layout for that name the first time, then applies any stored
' layout. Standard and Delete fall back to that in-memory snapshot, so they only change the grid
' after Load has run for the same name.
Imports System.Threading

Public Class GridUtil
  ''' <summary>
  ''' Pairs a column name with a display position; used for the saved entries and for the in-memory
  ''' standard layouts.
  ''' </summary>
  Private Class ColumnOrder
    Sub New(columnName As String, displayIndex As Integer)
      Me.ColumnName = columnName
      Me.DisplayIndex = displayIndex
    End Sub

    Public Property ColumnName As String
    Public Property DisplayIndex As Integer
  End Class

  ''' <summary>
  ''' Hidden columns are left out, so applying this layout later never moves them.
  ''' </summary>
  Public Shared Sub Save(grid As DataGridView, name As String)
    Dim listColumnOrder As New List(Of ColumnOrder)
    listColumnOrder.AddRange((From c As DataGridViewColumn In grid.Columns
                             Where c.Visible
                             Select New ColumnOrder(c.Name, c.DisplayIndex)).OrderBy(Function(cdi) cdi.DisplayIndex))
    SaveToXml(name, listColumnOrder)
  End Sub

  Public Shared Sub Load(grid As DataGridView, name As String)
    Dim listColumnOrder As New List(Of ColumnOrder)
    ' Only the first Load for a name captures the grid's order, before any saved layout is
    ' applied, so later calls cannot replace the standard layout with a customised one.
    If Not _listStandard.ContainsKey(name) Then
      For Each c As DataGridViewColumn In From c2 As DataGridViewColumn In grid.Columns
                                          Where c2.Visible
                                          Select c2
                                          Order By c2.DisplayIndex
        listColumnOrder.Add(New ColumnOrder(c.Name, c.DisplayIndex))
      Next
      _listStandard.Add(name, listColumnOrder)
    End If
    listColumnOrder = LoadFromXml(name)
    ' An empty result (no entry, or no valid Column elements) leaves the grid as it is.
    If listColumnOrder.Count > 0 Then
      SetGridColumnsDisplayindex(grid, listColumnOrder)
    End If
  End Sub

  Public Shared Sub Standard(grid As DataGridView, name As String)
    If _listStandard.ContainsKey(name) Then
      SetGridColumnsDisplayindex(grid, _listStandard(name))
    End If
  End Sub

  Public Shared Sub Delete(grid As DataGridView, name As String)
    Dim xmlNodeGrid As Xml.XmlElement = XmlDoc.SelectSingleNode("/" & CRootNode)

    Dim xmlNode As Xml.XmlElement = xmlNodeGrid.SelectSingleNode("Grid[@Name='" & name & "']")
    If xmlNode IsNot Nothing Then
      xmlNodeGrid.RemoveChild(xmlNode)
      Try
        XmlDoc.Save(_xmlFile)
      Catch ex As Exception
      End Try
    End If
    ' After the saved entry is removed, the grid goes back to the order captured by the first
    ' Load.
    Standard(grid, name)
  End Sub

  Private Shared _xml As Xml.XmlDocument
  Private Shared ReadOnly Property XmlDoc As Xml.XmlDocument
    Get
      ' Built once per process: an empty document with the root element is created first, and it
      ' is replaced only if the file loads and contains that root. Load errors are ignored, so an
      ' unreadable file gives empty settings, and the next save writes over it.
      If _xml Is Nothing Then
        _xml = New Xml.XmlDocument
        Dim xmlDeclaration As Xml.XmlDeclaration = _xml.CreateXmlDeclaration("1.0", "UTF-8", Nothing)
        Dim root As Xml.XmlElement = _xml.CreateElement(CRootNode)
        root.SetAttribute("Culture", Thread.CurrentThread.CurrentUICulture.Name)
        root.SetAttribute("Version", CVersion)
        _xml.InsertBefore(xmlDeclaration, _xml.DocumentElement)
        _xml.AppendChild(root)
        Dim xmlFolderPath As String = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "SOLROTIA Software\ViewBox")

        If Not System.IO.Directory.Exists(xmlFolderPath) Then
          IO.Directory.CreateDirectory(xmlFolderPath)
        End If
        Try
          ' _xmlFile is only assigned here, so every write goes through XmlDoc first to set the
          ' path.
          _xmlFile = IO.Path.Combine(xmlFolderPath, "ViewBox.Grid.xml")
          If IO.File.Exists(_xmlFile) Then
            Dim xml As New Xml.XmlDocument
            xml.Load(_xmlFile)
            Dim xmlNodeGrids As Xml.XmlElement = xml.SelectSingleNode("/" & CRootNode)
            If xmlNodeGrids IsNot Nothing Then
              _xml = xml
            End If
          End If
        Catch ex As Exception
        End Try
      End If
      Return _xml
    End Get
  End Property

  Private Shared Function LoadFromXml(name) As List(Of ColumnOrder)
    Dim result As New List(Of ColumnOrder)
    Dim xmlNodeGrid As Xml.XmlElement = XmlDoc.SelectSingleNode("/" & CRootNode & "/Grid[@Name='" + name + "']")
    If xmlNodeGrid IsNot Nothing Then
      result = XmlNodeToListColumnOrder(xmlNodeGrid)
    End If
    Return result
  End Function

  Private Shared Sub SaveToXml(name As String, listCol As List(Of ColumnOrder))
    Dim xmlNodeGrid As Xml.XmlElement = XmlDoc.SelectSingleNode("/" & CRootNode & "/Grid[@Name='" & name & "']")
    If xmlNodeGrid Is Nothing Then
      Dim xmlNodeRoot As Xml.XmlElement = XmlDoc.SelectSingleNode("/" & CRootNode)
      xmlNodeGrid = XmlDoc.CreateElement("Grid")
      xmlNodeRoot.AppendChild(xmlNodeGrid)
    Else
      ' RemoveAll also drops attributes, which is why Name is set again below.
      xmlNodeGrid.RemoveAll()
    End If
    xmlNodeGrid.SetAttribute("Name", name)
    For Each col As ColumnOrder In listCol
      Dim xmlNodeCol As Xml.XmlElement = XmlDoc.CreateElement("Column")
      xmlNodeCol.SetAttribute("Name", col.ColumnName)
      xmlNodeCol.SetAttribute("Index", col.DisplayIndex.ToString)
      xmlNodeGrid.AppendChild(xmlNodeCol)
    Next
    Try
      XmlDoc.Save(_xmlFile)
    Catch ex As Exception
    End Try
  End Sub

  Private Const CRootNode As String = "ViewBoxGrid"
  Private Const CVersion As String = "1"
  Private Shared _xmlFile As String = ""

  Private Shared Function XmlNodeToListColumnOrder(xmlNode As Xml.XmlElement) As List(Of ColumnOrder)
    Dim result As New List(Of ColumnOrder)
    For Each xmlNodeCol As Xml.XmlElement In xmlNode.SelectNodes("Column")
      Dim column As String = xmlNodeCol.GetAttribute("Name")
      Dim index As String = xmlNodeCol.GetAttribute("Index")
      ' Entries with an empty name, an empty index or a non-numeric index are skipped; the rest
      ' are sorted by index below.
      If Not String.IsNullOrEmpty(column) AndAlso Not String.IsNullOrEmpty(index) AndAlso IsNumeric(index) Then
        result.Add(New ColumnOrder(column, CInt(Val(index))))
      End If
    Next
    If result.Count > 0 Then
      result.Sort(Function(x, y) x.DisplayIndex.CompareTo(y.DisplayIndex))
    End If
    Return result
  End Function

  ''' <summary>
  ''' Assigns consecutive positions from 0 in list order and skips names that are missing or hidden,
  ''' so gaps close up. For example, B(0), X(1), A(2) with X absent gives B=0 and A=1.
  ''' </summary>
  Private Shared Sub SetGridColumnsDisplayindex(grid As DataGridView, listCol As List(Of ColumnOrder))
    Dim index As Integer = 0
    For Each c As ColumnOrder In listCol
      If grid.Columns.Contains(c.ColumnName) AndAlso grid.Columns(c.ColumnName).Visible Then
        grid.Columns(c.ColumnName).DisplayIndex = index
        index += 1
      End If
    Next
  End Sub

  ''' <summary>
  ''' Keyed by layout name and held in memory only, so the standard layouts last only for the life
  ''' of the process.
  ''' </summary>
  Private Shared _listStandard As New Dictionary(Of String, List(Of ColumnOrder))
End Class
