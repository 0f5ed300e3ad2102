' StructuredClass is an IViewBox that holds StructuredClassItem entries around one main class
' identified by MainClassGuid. MainClass fills Classes on demand through RefreshStructured and
' caches the item flagged as main. RefreshStructured keeps the list in line with ClassList and
' numbers it. Copy builds an independent duplicate with a new Guid. StructuredClassColumn derives
' a short Guid and a field name from its fixed Guid.
Imports System.Xml.Serialization

Public Class StructuredClass
    Implements IViewBox
    ''' <summary>
    ''' Legt fest, welche Classen geladen werden, darunterliegende Classen sind immer equal
    ''' </summary>
    Public Enum ConnectionsEnum
        ''' <summary>
        ''' Values combine bitwise: ChildEqual 3 is Child 1 plus Equal 2, and ParentEqual 6 is Equal
        ''' 2 plus Parent 4.
        ''' </summary>
        <System.ComponentModel.Description("Enums_ConnectionsEnum_Child")>
        Child = 1
        <System.ComponentModel.Description("Enums_ConnectionsEnum_Equal")>
        Equal = 2
        <System.ComponentModel.Description("Enums_ConnectionsEnum_Parent")>
        Parent = 4
        <System.ComponentModel.Description("Enums_ConnectionsEnum_ChildEqual")>
        ChildEqual = 3
        <System.ComponentModel.Description("Enums_ConnectionsEnum_ParentEqual")>
        ParentEqual = 6
    End Enum

    Private _mainClass As StructuredClassItem

    Public Sub New(structuredClassGuid As String, name As String, mainClassGuid As String)
        Guid = structuredClassGuid
        Me.Name = name
        ' The backing field is set directly because MainClassGuid is read-only; RefreshStructured
        ' uses it to create the main item.
        _MainClassGuid = mainClassGuid
    End Sub

    Property Guid As String Implements IViewBox.Guid
    Property Name As String = String.Empty Implements IViewBox.Name
    Property Description As String Implements IViewBox.Description

    <ViewBox.Interfaces.CategoryOrder("Global_Category_Properties", ViewBox.Interfaces.CategoryOrderAttribute.CategoryPosition.Position_02)>
    <ViewBox.Interfaces.PropertyOrder(2)>
    <System.ComponentModel.DisplayName("StructuredClass_Connections_DisplayName")>
    <System.ComponentModel.Description("StructuredClass_Connections_Description")>
    Property Connections As ConnectionsEnum = ConnectionsEnum.ChildEqual

    <System.ComponentModel.Browsable(False)>
    <IgnoreSaveAttribute()>
    Private ReadOnly Property MainClassGuid As String

    <System.ComponentModel.Browsable(False)>
    <IgnoreSaveAttribute()>
    ReadOnly Property MainClass As StructuredClassItem
        Get
            ' Classes is filled on first use only when it is empty; if no item is flagged as main,
            ' nothing is cached and the lookup repeats on the next call.
            If _mainClass Is Nothing Then
                If Classes.Count = 0 Then RefreshStructured()
                _mainClass = Classes.Where(Function(c) c.IsMainClass()).FirstOrDefault
            End If

            Return _mainClass
        End Get
    End Property

    <System.ComponentModel.Browsable(False)>
    <IgnoreSaveAttribute()>
    ReadOnly Property Classes As New List(Of StructuredClassItem)


    Public Sub RefreshStructured()
        'Main-Class
        If ClassList.List IsNot Nothing AndAlso ClassList.List.Count > 0 Then
            'MainClass immer anfügen
            If Not Classes.Where(Function(sc) sc.IsMainClass()).Any Then
                ' A main item is added only when none exists yet; the filter below still removes
                ' it if ClassList.Exists rejects its Guid.
                Dim _mainItem As New StructuredClassItem(MainClassGuid, True)
                Classes.Add(_mainItem)
            End If

            Classes.RemoveAll(Function(sc) Not ClassList.Exists(sc.Guid))
            ' The main item sorts first and the rest follow by Order, then Order is renumbered
            ' from 1, e.g. main plus items with Order 4 and 7 become 1, 2 and 3.
            Classes.Sort(New StructuredClassComparer())

            Dim _order As Integer = 1
            For Each scItem In Classes
                scItem.Order = _order

                _order += 1
            Next

        End If


    End Sub

    Public Function Clone() As IViewBox Implements IViewBox.Clone
        Return Me.MemberwiseClone()
    End Function

    Private Class StructuredClassComparer
        Implements IComparer(Of StructuredClassItem)

        Public Function Compare(x As StructuredClassItem, y As StructuredClassItem) As Integer Implements IComparer(Of StructuredClassItem).Compare
            If x Is Nothing Then
                If y Is Nothing Then
                    Return 0
                End If

                Return 1
            Else
                If y Is Nothing Then
                    Return 1
                End If

                ' A main item sorts before any non-main item, two main items compare equal, and
                ' the rest compare by Order.
                If x.IsMainClass AndAlso y.IsMainClass Then
                    Return 0
                ElseIf x.IsMainClass Then
                    Return -1
                ElseIf y.IsMainClass Then
                    Return 1
                End If

                Return x.Order.CompareTo(y.Order)
            End If
        End Function
    End Class

    Function Copy(name As String) As StructuredClass
        Dim _new As StructuredClass

        ' Clone shares the Classes list and the cached main item with the source, so both are
        ' replaced before the copy is returned.
        _new = Me.Clone

        ' A new Guid keeps the copy distinct from the source.
        _new._Classes = Classes.Select(Function(c) c.Copy()).ToList
        ' Clearing the cache makes the copy's MainClass look up the main item among its own copied
        ' items.
        _new._mainClass = Nothing
        _new.Guid = System.Guid.NewGuid.ToString
        _new.Name = name

        Return _new
    End Function
End Class


''' <summary>
''' The Guid is set once in the constructor; Origin tells whether the column comes from a class or
''' from a connection attribute alias.
''' </summary>
Public Class StructuredClassColumn
    Property Name As String = String.Empty
    ReadOnly Property Guid() As String = String.Empty
    Property Order As Integer = 0
    Property Field As String = String.Empty

    ''' <summary>
    ''' Legt fest welchen Ursprung die StructuredClasse hat, die man sucht
    ''' </summary>
    Public Enum OriginEnum
        ''' <summary>
        ''' Field and Attribute are aliases of Class (0) and ConnectionAttributeAlias (1).
        ''' </summary>
        [Class]
        ConnectionAttributeAlias
        Field = [Class]
        Attribute = ConnectionAttributeAlias
    End Enum

    Property Origin() As OriginEnum = OriginEnum.Class

    Public Sub New(guid As String)
        MyBase.New()

        _Guid = guid
    End Sub

    Function FieldnameStructure() As String
        ' The name is a fixed prefix, an underscore and ShortGuid, e.g. a Guid "12ab-34cd" ends
        ' the name with "_12ab34cd".
        Return String.Format("{0}_{1}", "SOLROTIAStructuredCol", ShortGuid())
    End Function

    Function ShortGuid() As String
        Return Guid.Replace("-", "")
    End Function

    Friend Function Copy() As StructuredClassColumn
        ' Every member is a String, Integer or enum, so the shallow copy does not change with the
        ' source.
        Return DirectCast(MemberwiseClone(), StructuredClassColumn)
    End Function

End Class
