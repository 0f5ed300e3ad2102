' Holds one class entry of a structure: the GUID of a class, whether it is the main class, and
' per-entry settings such as key and icon columns, order and enabled state. The Class object is
' looked up lazily from ClassList by GUID and cached until ChangeGuid replaces the GUID. Copy
' produces an entry whose column list is duplicated item by item.
Imports System.Xml.Serialization
Imports ViewBox.Interface.Contract

Public Class StructuredClassItem

  Public Sub New(ByVal classGuid As String, ByVal isMainClass As Boolean)
    _guid = classGuid
    _IsMainClass = isMainClass
  End Sub

  <IgnoreSave>
  Public ReadOnly Property Guid As String
    Get
      Return _guid
    End Get
  End Property
  Private _guid As String

  <IgnoreSave>
  Public ReadOnly Property IsMainClass As Boolean
    Get
      Return _IsMainClass
    End Get
  End Property
  Private _IsMainClass As Boolean

  <IgnoreSave>
  Public ReadOnly Property [Class] As [Class]
    Get
      ' The lookup happens on first access; a Nothing result is not cached, so the lookup repeats
      ' until a class is found.
      If _class Is Nothing Then _class = ClassList.GetClassByGuid(Guid)
      Return _class
    End Get
  End Property
  Private _class As [Class]

  <IgnoreSave>
  Public ReadOnly Property Name As String
    Get
      If IsMainClass Then Return My.Resources.Language.StructuredClass_MainClass
      ' Returns Nothing when the GUID resolves to no class.
      Return [Class]?.Name
    End Get
  End Property

  Public Property Enabled As Boolean
    Get
      ' The main class always reports enabled, whatever value was assigned.
      Return _enabled Or IsMainClass
    End Get
    Set(ByVal value As Boolean)
      _enabled = value
    End Set
  End Property
  Private _enabled As Boolean = False

  Public Property KeyColumn As String = String.Empty
  Public Property KeyColumnOrigin As StructuredClassColumn.OriginEnum = StructuredClassColumn.OriginEnum.Class

  Public Property IconColumn As String = String.Empty
  Public Property IconColumnOrigin As StructuredClassColumn.OriginEnum = StructuredClassColumn.OriginEnum.Class

  <IgnoreSave>
  Public Property Columns As New List(Of StructuredClassColumn)

  Public Property Order As Integer = 0

  ''' <summary>The connections a structure follows, as flags of StructuredClass.Connections.</summary>
  Public Enum ConnectionEnum
    Subordinated = StructuredClass.ConnectionsEnum.Child
    Amounting = StructuredClass.ConnectionsEnum.Equal
    Source = StructuredClass.ConnectionsEnum.Parent
  End Enum

  Friend Sub ChangeGuid(ByVal newGuid As String)
    _guid = newGuid
    _class = Nothing ' invalid cached class
  End Sub

  Friend Function Copy() As StructuredClassItem
    ' MemberwiseClone copies fields shallowly, so the columns list is rebuilt from each column's
    ' Copy and is not shared with the original; the cached class reference is still shared.
    Dim item = DirectCast(MemberwiseClone(), StructuredClassItem)
    item.Columns = Columns.Select(Function(c) c.Copy()).ToList
    Return item
  End Function

End Class
