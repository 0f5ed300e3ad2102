' Stand-in for the CAD host's user interface objects that add-ins fill (SolidWorks.Interop.sldworks
' CommandManager, CommandGroup, CommandTab, CommandTabBox): kept in memory; the host assigns command
' ids on Activate, and SldWorksClass.RunCommand plays a click on a command (its callback on the add-in).
Imports System.Runtime.InteropServices

Namespace SolidWorks.Interop.sldworks

    Partial Public Interface ICommandManager
        Function GetGroupDataFromRegistry(UserID As Integer, <Out> ByRef IdList As Object) As Boolean
        Function CreateCommandGroup2(UserID As Integer, Title As String, ToolTip As String, Hint As String, Position As Integer, IgnorePreviousVersion As Boolean, ByRef Errors As Integer) As CommandGroup
        Function RemoveCommandGroup2(UserID As Integer, RuntimeOnly As Boolean) As Integer
        Function GetCommandTab(DocType As Integer, Name As String) As CommandTab
        Function AddCommandTab(DocType As Integer, Name As String) As CommandTab
        Function RemoveCommandTab(Tab As CommandTab) As Boolean
    End Interface

    Partial Public Interface CommandManager
        Inherits ICommandManager
    End Interface

    Partial Public Class CommandManagerClass
        Implements CommandManager

        Friend ReadOnly Groups As New Dictionary(Of Integer, CommandGroupClass)
        Friend ReadOnly Tabs As New List(Of CommandTabClass)
        Private ReadOnly _registry As New Dictionary(Of Integer, Integer())

        Public Function GetGroupDataFromRegistry(UserID As Integer, <Out> ByRef IdList As Object) As Boolean Implements ICommandManager.GetGroupDataFromRegistry
            Dim ids As Integer() = Nothing
            IdList = If(_registry.TryGetValue(UserID, ids), ids, Nothing)
            Return IdList IsNot Nothing
        End Function

        Public Function CreateCommandGroup2(UserID As Integer, Title As String, ToolTip As String, Hint As String, Position As Integer, IgnorePreviousVersion As Boolean, ByRef Errors As Integer) As CommandGroup Implements ICommandManager.CreateCommandGroup2
            Errors = If(Groups.ContainsKey(UserID) AndAlso Not IgnorePreviousVersion, 2, 0)
            Dim group As New CommandGroupClass(Me, UserID, Title)
            Groups(UserID) = group
            Return group
        End Function

        Friend Sub Remember(group As CommandGroupClass)
            _registry(group.UserID) = group.Items.Where(Function(i) i.UserId <> -1).Select(Function(i) i.UserId).ToArray()
        End Sub

        ''' <summary>1 when the group was removed.</summary>
        Public Function RemoveCommandGroup2(UserID As Integer, RuntimeOnly As Boolean) As Integer Implements ICommandManager.RemoveCommandGroup2
            ' RuntimeOnly is ignored and the group's ids stay in _registry either way, so
            ' GetGroupDataFromRegistry still finds them after a removal; the host, given
            ' RuntimeOnly False, also removes the group's registry data.
            Return If(Groups.Remove(UserID), 1, 0)
        End Function

        Public Function GetCommandTab(DocType As Integer, Name As String) As CommandTab Implements ICommandManager.GetCommandTab
            Return Tabs.FirstOrDefault(Function(t) t.DocType = DocType AndAlso t.Name = Name)
        End Function

        Public Function AddCommandTab(DocType As Integer, Name As String) As CommandTab Implements ICommandManager.AddCommandTab
            Dim tab As New CommandTabClass With {.DocType = DocType, .Name = Name}
            Tabs.Add(tab)
            Return tab
        End Function

        Public Function RemoveCommandTab(Tab As CommandTab) As Boolean Implements ICommandManager.RemoveCommandTab
            Return Tabs.Remove(TryCast(Tab, CommandTabClass))
        End Function

    End Class

    Partial Public Interface CommandGroup
        Property IconList As Object
        Property MainIconList As Object
        Property HasToolbar As Boolean
        Property HasMenu As Boolean
        Property ShowInDocumentType As Integer
        Function AddSpacer2(Position As Integer, MenuTBOption As Integer) As Integer
        Function AddCommandItem2(Name As String, Position As Integer, HintString As String, ToolTip As String, ImageListIndex As Integer, CallbackFunction As String, EnableMethod As String, UserID As Integer, MenuTBOption As Integer) As Integer
        Function Activate() As Boolean
        Property MenuPosition(DocumentType As Integer) As Integer
        ReadOnly Property CommandID(Index As Integer) As Integer
    End Interface

    Partial Public Class CommandGroupClass
        Implements CommandGroup

        Private Shared _nextCommandId As Integer = 1000
        Private ReadOnly _manager As CommandManagerClass
        Private ReadOnly _menuPositions As New Dictionary(Of Integer, Integer)
        Friend ReadOnly UserID As Integer
        Friend ReadOnly Title As String
        Friend ReadOnly Items As New List(Of (Name As String, Callback As String, Enable As String, UserId As Integer, CommandId As Integer))

        Friend Sub New(manager As CommandManagerClass, userId As Integer, title As String)
            _manager = manager
            Me.UserID = userId
            Me.Title = title
        End Sub

        Public Property IconList As Object Implements CommandGroup.IconList
        Public Property MainIconList As Object Implements CommandGroup.MainIconList
        Public Property HasToolbar As Boolean Implements CommandGroup.HasToolbar
        Public Property HasMenu As Boolean Implements CommandGroup.HasMenu
        Public Property ShowInDocumentType As Integer Implements CommandGroup.ShowInDocumentType

        Public Function AddSpacer2(Position As Integer, MenuTBOption As Integer) As Integer Implements CommandGroup.AddSpacer2
            Items.Add(("", "", "", -1, -1))
            Return Items.Count - 1
        End Function

        Public Function AddCommandItem2(Name As String, Position As Integer, HintString As String, ToolTip As String, ImageListIndex As Integer, CallbackFunction As String, EnableMethod As String, UserID As Integer, MenuTBOption As Integer) As Integer Implements CommandGroup.AddCommandItem2
            ' The item is always appended, so the returned index is its place in Items, whatever
            ' Position says; the host places the item at Position instead. The hint, tooltip,
            ' image index and menu/toolbar option are also ignored here.
            Items.Add((Name, CallbackFunction, EnableMethod, UserID, -1))
            Return Items.Count - 1
        End Function

        ''' <summary>Gives every command its host command id and stores the group's ids for the next start.</summary>
        Public Function Activate() As Boolean Implements CommandGroup.Activate
            For i = 0 To Items.Count - 1
                If Items(i).UserId <> -1 Then
                    Dim item = Items(i)
                    item.CommandId = Threading.Interlocked.Increment(_nextCommandId)
                    Items(i) = item
                End If
            Next
            _manager.Remember(Me)
            Return True
        End Function

        Public Property MenuPosition(DocumentType As Integer) As Integer Implements CommandGroup.MenuPosition
            Get
                Dim p As Integer
                Return If(_menuPositions.TryGetValue(DocumentType, p), p, -1)
            End Get
            Set(value As Integer)
                _menuPositions(DocumentType) = value
            End Set
        End Property

        Public ReadOnly Property CommandID(Index As Integer) As Integer Implements CommandGroup.CommandID
            Get
                Return If(Index >= 0 AndAlso Index < Items.Count, Items(Index).CommandId, -1)
            End Get
        End Property

    End Class

    Partial Public Interface ICommandTab
        Property Name As String
        Property Visible As Boolean
        Function AddCommandTabBox() As CommandTabBox
    End Interface

    Partial Public Interface CommandTab
        Inherits ICommandTab
    End Interface

    Partial Public Class CommandTabClass
        Implements CommandTab

        Friend DocType As Integer
        Friend ReadOnly Boxes As New List(Of CommandTabBoxClass)
        Public Property Name As String Implements ICommandTab.Name
        Public Property Visible As Boolean = True Implements ICommandTab.Visible

        Public Function AddCommandTabBox() As CommandTabBox Implements ICommandTab.AddCommandTabBox
            Dim box As New CommandTabBoxClass()
            Boxes.Add(box)
            Return box
        End Function

    End Class

    Partial Public Interface CommandTabBox
        Function AddCommands(CommandIDs As Object, TextType As Object) As Boolean
    End Interface

    Partial Public Class CommandTabBoxClass
        Implements CommandTabBox

        Friend ReadOnly CommandIds As New List(Of Integer)

        Public Function AddCommands(CommandIDs As Object, TextType As Object) As Boolean Implements CommandTabBox.AddCommands
            Me.CommandIds.AddRange(CType(CommandIDs, IEnumerable).Cast(Of Object).Select(Function(o) CInt(o)))
            Return True
        End Function

    End Class

End Namespace
