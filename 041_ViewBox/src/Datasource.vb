' Describes one data source binding: which IDatasource instance to use, chosen by name, and which
' views and key column it reads from and writes to. Most methods forward to Instance, filling in
' ViewRead, ViewWrite or Index from the configured properties. The query helpers (Fields, Views,
' Ok, GetDistinctColumnValues) return an empty list or False when Instance or the relevant view
' name is unset. Read, Write and Execute call Instance directly, so they throw when Instance is
' Nothing. A nested type converter turns the names in DatasourceList into a fixed drop-down for
' DatasourceName in a property grid.
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports SOLROTIA.FrameWork.Common.DPSTools
Imports ViewBox.Interface.Contract
Imports SOLROTIA.FrameWork.Common.DPSTools.Standard

Public Class Datasource

  <Category("Datasource_Category_Views")>
  <DisplayName("Datasource_Index_DisplayName")>
  <Description("Datasource_Index_Description")>
  <DefaultValue("DPSGUID")>
  <Required>
  <ListFields>
  Public Property Index As String = "DPSGUID"

  ''' <summary>
  ''' Fields(ViewRead) overwrites this with the type of the column named by Index; until then it
  ''' stays String.
  ''' </summary>
  <IgnoreSave>
  Public Property IndexType As Type = GetType(String)

  <Category("Datasource_Category_Views")>
  <DisplayName("Datasource_Preview_DisplayName")>
  <Description("Datasource_Preview_Description")>
  <DefaultValue("DPSPreview")>
  <ListFields>
  Public Property Preview As String = "DPSPreview"

  <Category("Datasource_Category_Views")>
  <DisplayName("Datasource_ViewRead_DisplayName")>
  <Description("Datasource_ViewRead_Description")>
  <DefaultValue("")>
  <Required>
  <ListViews>
  Public Property ViewRead As String = ""

  <Category("Datasource_Category_Views")>
  <DisplayName("Datasource_ViewWrite_DisplayName")>
  <Description("Datasource_ViewWrite_Description")>
  <DefaultValue("")>
  <ListViews>
  Public Property ViewWrite As String = ""

  <Category("Datasource_Category_Views")>
  <DisplayName("Datasource_MaxRows_DisplayName")>
  <Description("Datasource_MaxRows_Description")>
  <DefaultValue(1000)>
  <Required>
  Public Property MaxRows As ULong = 1000

  <Category("Datasource_Category_Origin")>
  <DisplayName("Datasource_DatasourceName_DisplayName")>
  <Description("Datasource_DatasourceName_Description")>
  <IgnoreSave>
  <TypeConverter(GetType(ListDatasourcesTypeConverter))>
  <Required>
  Public Property DatasourceName As String
    Get
      ' The name is not stored but derived from Instance: it reads as an empty string with no
      ' instance, and assigning it replaces Instance with whatever DatasourceList returns for that
      ' name.
      If Instance Is Nothing Then Return ""
      Return Instance.Name
    End Get
    Set(ByVal value As String)
      Instance = DatasourceList.GetDatasourceByName(value)
    End Set
  End Property

  ''' <summary>
  ''' Public field holding the live connection; it is hidden from the property grid, which edits it
  ''' through DatasourceName instead.
  ''' </summary>
  <Browsable(False)>
  Public Instance As IDatasource

  ''' <summary>
  ''' Always reads from ViewRead; the row limit, filter and sort are passed to the instance as
  ''' given.
  ''' </summary>
  Public Function Read(Optional ByVal maxRows As ULong = 0, Optional ByVal where$ = "", Optional ByVal [order] As String = "") As DataTable
    Return Instance.Read(ViewRead, maxRows, where, order)
  End Function

  Public Function Read(ByVal command As String, ByVal errorMsg As Boolean) As DataTable
    Return Instance.Read(command, errorMsg)
  End Function

  Public Sub Write(ByVal table As DataTable, ByVal errorMsg As Boolean)
    ' New Char(0) {} is a one-element array holding Chr(0), so Index is split only at null
    ' characters; an ordinary value such as DPSGUID becomes the one-item key list {DPSGUID}.
    Instance.Write(table, ViewWrite, Index.Split(New Char(0) {}).ToList, errorMsg)
  End Sub

  Public Sub Write(ByVal table As DataTable, ByVal view As String, ByVal primary As List(Of String), ByVal errorMsg As Boolean)
    Instance.Write(table, view, primary, errorMsg)
  End Sub

  Public Function Execute(ByVal command As String) As Integer
      Return Instance.Execute(command, False)
  End Function

  ''' <summary>
  ''' ViewRead is 0 and ViewWrite is 1; NoChanges, Original and Read are further names for 0, so
  ''' they all select the read view.
  ''' </summary>
  Public Enum ViewOriginEnum
    [ViewRead]
    [ViewWrite]
    NoChanges = ViewRead
    Original = ViewRead
    Read = ViewRead
  End Enum

  Public Function Fields(ByVal origin As ViewOriginEnum) As List(Of IField)
    If Instance IsNot Nothing Then
      Select Case origin
        Case ViewOriginEnum.ViewRead
          If Not String.IsNullOrEmpty(ViewRead) Then
            Dim result = Instance.Fields(ViewRead)
            ' Finds the index column by name ignoring case (an Index of DPSGUID matches a field
            ' named dpsguid) and records its type in IndexType as a side effect.
            Dim idx = result.Where(Function(f) f.Name.Equals(Index, StringComparison.OrdinalIgnoreCase)).FirstOrDefault
            If idx IsNot Nothing Then IndexType = idx.Type
            Return result
          End If

        ' Unlike the read case, the write view's fields leave IndexType unchanged.
        Case ViewOriginEnum.ViewWrite
          If Not String.IsNullOrEmpty(ViewWrite) Then
            Return Instance.Fields(ViewWrite)
          End If

      End Select
    End If
    ' Reached when there is no instance or the selected view name is empty.
    Return New List(Of IField)
  End Function

  Public Function Fields(ByVal table As String) As List(Of IField)
    If Instance IsNot Nothing AndAlso Not String.IsNullOrEmpty(table) Then
      Return Instance.Fields(table)
    End If
    Return New List(Of IField)
  End Function

  Public Function Ok() As Boolean
    If Instance IsNot Nothing Then
      Return Instance.TryConnect(False)
    End If
    Return False
  End Function

  ''' <summary>
  ''' Reference comparison: with no instance the result is True only for a Nothing item, otherwise
  ''' only for the very same object.
  ''' </summary>
  Public Function HasInstance(ByVal item As IDatasource) As Boolean
    If Instance Is Nothing Then Return IsNothing(item)
    Return Instance Is item
  End Function

  Public Function Views() As List(Of String)
    If Instance Is Nothing Then Return New List(Of String)
    Return Instance.Views
  End Function

  ''' <summary>
  ''' Chooses the view by origin in the same way as Fields; where is passed through unchanged.
  ''' </summary>
  Public Function GetDistinctColumnValues(ByVal origin As ViewOriginEnum, ByVal column As String, Optional where As String = "") As List(Of Object)
    If Instance IsNot Nothing Then
      Select Case origin
        Case ViewOriginEnum.ViewRead
          If Not String.IsNullOrEmpty(ViewRead) Then
            Return CType(Instance.GetDistinctColumnValues(ViewRead, column, where), List(Of Object))
          End If

        Case ViewOriginEnum.ViewWrite
          If Not String.IsNullOrEmpty(ViewWrite) Then
            Return CType(Instance.GetDistinctColumnValues(ViewWrite, column, where), List(Of Object))
          End If

      End Select
    End If
    Return New List(Of Object)
  End Function

  Friend Class ListDatasourcesTypeConverter
    Inherits StringConverter

    Public Overrides Function GetStandardValues(ByVal context As ITypeDescriptorContext) As StandardValuesCollection
      ' Builds the drop-down from the Name of each entry currently in DatasourceList.List, and
      ' re-reads the list on every call.
      Dim namelist As List(Of String) = (From ds As IDatasource In DatasourceList.List Select ds.Name).ToList
      Return New StandardValuesCollection(namelist)
    End Function

    Public Overrides Function GetStandardValuesSupported(ByVal context As ITypeDescriptorContext) As Boolean
      Return True
    End Function

    Public Overrides Function GetStandardValuesExclusive(ByVal context As ITypeDescriptorContext) As Boolean
      ' Returning True makes the list exclusive, so the grid offers only these names rather than
      ' free text.
      Return True
    End Function

  End Class

  Public Shared Function Apo2DblApo(ByVal sql As String) As String
    ' Doubles every apostrophe so the text can sit inside a SQL string literal; for example, it's
    ' becomes it''s.
    Return Replace(sql, "'", "''")
  End Function

End Class
