Imports System.Reflection
Imports System.Resources
Imports QuateTor.Interfaces

Namespace QuateTor
    ''' <summary>
    ''' One entry of the action catalogue: a plug-in action type, or a category node (ActionType
    ''' String). Title, Category and Description start as the resource keys of the ActionAttribute.
    ''' </summary>
    Public Class Action

        ''' <summary>
        ''' Passing Nothing for license gives the entry a fresh ActionLicense, so License is never
        ''' Nothing.
        ''' </summary>
        Public Sub New(actionType As Type, path As String, assemblyName As AssemblyName, parentId As String, license As ActionLicense)
            Me.ActionType = actionType
            Me.Path = path
            Me.AssemblyName = assemblyName
            Me.Parent = parentId
            Me.License = If(license, New ActionLicense())
            ' Passing False means a subclass does not receive its base type's ActionAttribute; if
            ' several are present, only the first is used.
            Dim attr = TryCast(actionType.GetCustomAttributes(GetType(ActionAttribute), False).FirstOrDefault, ActionAttribute)
            If attr IsNot Nothing Then
                Guid = attr.Guid
                ' Title falls back from attr.Title to attr.Name to the type name. For example,
                ' Title "" with Name Nothing on type Foo gives "Foo".
                Title = If(String.IsNullOrEmpty(attr.Title), If(attr.Name, actionType.Name), attr.Title)
                Category = If(attr.Category, "")
                Description = If(attr.Description, "")
                Position = attr.Position
                AllowSubAction = attr.AllowSubAction
                UseTimeout = attr.UseTimeout
            Else
                ' Without the attribute, Guid, Category and Description stay "", Position is 0,
                ' and both flags are False.
                Title = actionType.Name
            End If
        End Sub

        ''' <summary>
        ''' The plug-in's "&lt;assembly&gt;.Language" resources ("QuateTor.Language" for this
        ''' library), or Nothing when the assembly has none.
        ''' </summary>
        Public Shared Function GetLocalResMgr(assy As Assembly) As ResourceManager
            ' An assembly named Foo gives "Foo.Language", which is looked for as the manifest
            ' resource "Foo.Language.resources".
            Dim baseName As String = assy.GetName().Name & ".Language"
            If baseName.Equals("QuateTor.Lib.Language", StringComparison.OrdinalIgnoreCase) Then baseName = "QuateTor.Language"
            ' Checking the manifest first returns Nothing here, instead of a ResourceManager that
            ' would throw MissingManifestResourceException on its first lookup.
            If Not assy.GetManifestResourceNames().Contains(baseName & ".resources") Then Return Nothing
            Return New ResourceManager(baseName, assy)
        End Function

        ''' <summary>
        ''' A new GUID for each instance, separate from the attribute's Guid, so two entries for the
        ''' same action type still have different IDs.
        ''' </summary>
        Public ReadOnly Property ID As String = System.Guid.NewGuid.ToString
        Public ReadOnly Property Guid As String = ""
        Public ReadOnly Property ActionType As Type
        Public ReadOnly Property Path As String
        Public ReadOnly Property AssemblyName As AssemblyName
        Public ReadOnly Property License As ActionLicense
        Public ReadOnly Property AllowSubAction As Boolean
        Public ReadOnly Property UseTimeout As Boolean
        Public Property Parent As String
        Public Property Title As String
        Public Property Category As String = ""
        Public Property Description As String = ""
        Public Property Position As Integer
        Public Property VisibleInActiontree As Boolean = True
    End Class
End Namespace
