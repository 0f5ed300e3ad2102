' Builds the list of available actions when constructed. It scans the main and additional action
' directories for QuateTor.Actions.*.dll files, keeps the highest version of each assembly name,
' adds the built-in actions and then each chosen assembly, and sorts the result. For each
' assembly, AddActionsFromAssembly finds public IAction types marked with ActionAttribute,
' localizes their texts, checks the assembly license once and files each action under category
' nodes built from its backslash-separated Category path. Category nodes and actions share one
' flat Actions list, linked by Parent holding a node's ID, and a node is marked by ActionType
' String. Failures are logged and skip only the affected assembly.
Imports System.IO
Imports System.Reflection
Imports System.Resources

Imports QuateTor.Interfaces

Namespace QuateTor
Public Class ActionList

    ''' <summary>
    ''' Groups entries by Parent ID. Within one parent, category nodes come before actions,
    ''' positioned entries come before unpositioned ones in ascending order, and Title breaks the
    ''' remaining ties.
    ''' </summary>
    Private Class ActionsComparer
        Implements IComparer(Of Action)

        Public Function Compare(x As Action, y As Action) As Integer Implements IComparer(Of Action).Compare
            'Wenn x gleich y ist, wird Zero zurückgegeben. 
            'Wenn x kleiner als y ist, wird ein Wert kleiner als Zero zurückgegeben. 
            'Wenn x größer als y ist, wird ein Wert größer als Zero zurückgegeben.

            If x Is Nothing Then
                ' Nothing sorts before any Action, and two Nothing values are equal.
                If y Is Nothing Then Return 0 Else Return -1
            Else
                If y Is Nothing Then Return 1
            End If

            'Erster Sort nach Parent
            Dim result As Integer = String.Compare(x.Parent, y.Parent, StringComparison.Ordinal)
            ' Parent IDs are compared ordinally, so children of one node end up adjacent, ordered
            ' by the parent's ID string rather than by the parent's position.
            If result <> 0 Then Return result

            'Zweiter Sort nach Postion
            result = x.Position.CompareTo(y.Position)
            ' Position 0 means unpositioned and sorts after any nonzero position. With x at 0 and
            ' y at 3, CompareTo gives -1; that is flipped to 1, so x follows y.
            If result <> 0 And (x.Position = 0 Or y.Position = 0) Then
                If x.Position = 0 Then result = 1 Else result = -1
            End If
            ' When exactly one side is a category node (ActionType String), it sorts first
            ' regardless of position.
            If x.ActionType Is GetType(String) Or y.ActionType Is GetType(String) Then
                If x.ActionType Is GetType(String) And y.ActionType IsNot GetType(String) Then
                    Return -1
                ElseIf x.ActionType IsNot GetType(String) And y.ActionType Is GetType(String) Then
                    Return 1
                End If
            End If
            ' Ordinal comparison, so case affects the order of equal positions.
            If result = 0 Then
                Return String.Compare(x.Title, y.Title, StringComparison.Ordinal)
            Else
                Return result
            End If
        End Function
    End Class
    ''' <summary>
    ''' When two files share a name and version, the one found first is kept, and the main directory
    ''' is scanned before the additional ones.
    ''' </summary>
    Friend Sub New()
        'Get all Assemblies
        Dim assyFolders As New List(Of String) From {QuateTorConfiguration.ActionAssembliesDirectory}
        assyFolders.AddRange(QuateTorConfiguration.AdditionalActionAssembliesDirectory())
        Dim assyNames As New List(Of AssemblyName)
        For Each actFld In assyFolders
            Dim asyFolder As New DirectoryInfo(actFld)
            If asyFolder.Exists Then
                Dim assemblyFiles() = asyFolder.GetFiles("QuateTor.Actions.*.dll")
                For Each file In assemblyFiles
                    Try
                        ' GetAssemblyName reads the name and version without loading the file; a
                        ' file that is not a valid assembly throws and is skipped by the empty
                        ' Catch.
                        Dim assy As AssemblyName = AssemblyName.GetAssemblyName(file.FullName)
                        ' Names match case-insensitively, and at most one entry per name is kept,
                        ' so this list has zero or one element.
                        Dim assyRecents = assyNames.Where(Function(a) a.Name.Equals(assy.Name, StringComparison.OrdinalIgnoreCase)).ToList
                        If assyRecents.Count > 0 Then
                            If assy.Version.CompareTo(assyRecents(0).Version) > 0 Then
                                assyNames.Remove(assyRecents(0))
                                assyNames.Add(assy)
                            End If
                        Else
                            assyNames.Add(assy)
                        End If
                    Catch ex As Exception
                    End Try
                Next
            End If
        Next
        'Interne Aktionen hinzufügen
        AddActionsFromAssembly(GetType(JobInJob).Assembly)
        'änderen aktionen hinzufügen
        For Each assyName In assyNames
            ' The built-in actions are already in the list; each external assembly is loaded and
            ' processed on its own, so a failure in one does not stop the others.
            AddActionsFromAssemblyName(assyName)
        Next
        'Actions sortieren
        Dim comp = New ActionsComparer
        ' Sorting happens once, after every assembly has added its actions and category nodes.
        Actions.Sort(comp)


    End Sub

    ''' <summary>
    ''' Category Position values in this list are changed in place as later assemblies add actions
    ''' to the same tree.
    ''' </summary>
    Private ReadOnly _Actions As New List(Of Action)

    Public ReadOnly Property Actions As List(Of Action)
        Get
            Return _Actions
        End Get
    End Property

    ''' <summary>
    ''' The directory is used only in the log message and stays empty if CodeBase cannot be turned
    ''' into a path. On a load failure the assembly adds nothing.
    ''' </summary>
    Private Sub AddActionsFromAssemblyName(assemblyName As AssemblyName)
        Dim l As New LogHelper With {.LogFileId = "QuateTor"}

        Dim path As String = ""
        Try
            path = IO.Path.GetDirectoryName(New Uri(assemblyName.CodeBase).LocalPath)
        Catch
        End Try
        Try
            Dim assy As Assembly = LoadAssemblyInAppDomain(assemblyName)
            AddActionsFromAssembly(assy)
        Catch ex As Exception
            l.Log(IRunContext.LogLevel.LogSimple, String.Format("Assembly '{0}' in '{1}' not loaded", assemblyName.FullName, path), ex)
        Finally
            l.LogFileId = ""
        End Try
    End Sub

    ''' <summary>
    ''' Entries added before a failure stay in Actions, because the Catch only logs. Returns inside
    ''' the Try still run the Finally that clears the log id.
    ''' </summary>
    Private Sub AddActionsFromAssembly(assy As [Assembly])
        Dim locRm As ResourceManager = Nothing
        Dim l As New LogHelper With {.LogFileId = "QuateTor"}
        Dim asn As AssemblyName = assy.GetName
        Dim path As String = String.Empty
        Try
            path = IO.Path.GetDirectoryName(New Uri(asn.CodeBase).LocalPath)
        Catch
        End Try
        Try
            Dim assyIfc As AssemblyName = GetType(IAction).Assembly.GetName
            ' Assemblies that do not reference the assembly defining IAction are skipped without a
            ' log entry.
            Dim refAssys = assy.GetReferencedAssemblies.Where(Function(refAssy) refAssy.Name.Equals(assyIfc.Name, StringComparison.OrdinalIgnoreCase))
            If refAssys.Count = 0 Then
                l.LogFileId = ""
                Return
            End If

            ' A different referenced interface version is only logged; building continues.
            If Not refAssys.First.Version.Equals(assyIfc.Version) Then
                l.Log(IRunContext.LogLevel.LogSimple, String.Format("Assembly '{0}' in '{1}' use '{2}' instead of '{3}'", assy.FullName, path, refAssys.First.FullName, assyIfc.FullName))
            End If

            Dim licType As LicenseEnum = LicenseEnum.LicenseUnknown
            Dim licOk = True
            Dim licSn = ""
            ' Only the major version is used. Version 2.3 of QuateTor.Actions.Mail yields a name
            ' ending in "QuateTor.Actions.Mail 2.0", so minor updates keep the same key.
            Dim licName = $"DPS {asn.Name} {asn.Version.Major.ToString}.0"
            Dim actionTypes As New List(Of System.Type)
            ' A public parameterless constructor is required because ActionItem creates the
            ' instance through Activator.CreateInstance.
            For Each expType In ExportedTypes(assy).Where(Function(t)
                                                                Return t.GetConstructor(Type.EmptyTypes) IsNot Nothing
                                                            End Function)
                ' Requires exactly one ActionAttribute declared on the type itself (not inherited)
                ' and IAction among its interfaces.
                If expType.GetCustomAttributes(GetType(ActionAttribute), False).Length = 1 _
                AndAlso expType.GetInterfaces.Contains(GetType(IAction)) Then
                    actionTypes.Add(expType)
                End If
            Next
            If actionTypes.Count = 0 Then
                l.Log(IRunContext.LogLevel.LogWarning, $"Assembly '{assy.FullName}' in '{path}' has no public Class with '{assyIfc.FullName}'")
                Return
            End If
            ' Localizes Title, Category and Description. When the manager is Nothing or a key is
            ' missing, the key text is used unchanged.
            locRm = Action.GetLocalResMgr(assy)
            Dim attr = Attribute.GetCustomAttribute(assy, GetType(LicenseAttribute))
            ' Without LicenseAttribute the assembly counts as licensed: the kind stays unknown and
            ' Ok stays True.
            If attr IsNot Nothing Then
                licSn = QuateTorSettings.License(licName)
                licType = DirectCast(attr, LicenseAttribute).License
                Try
                    ' Set to False first, so an exception thrown by the license check leaves the
                    ' assembly unlicensed.
                    licOk = False
                    ' The computer key depends on whether the license kind is
                    ' LicenseOrServerAndMachine; the serial is the value stored in settings under
                    ' licName.
                    licOk = New DPS.FrameWork.Common.License(licName, DPS.FrameWork.Common.License.GetKey1ForComputer(licType = LicenseEnum.LicenseOrServerAndMachine), licSn).CheckLicenseKey()
                Catch ex As Exception
                End Try
            End If
            ' One license object is shared by every action of this assembly.
            Dim actionLicense As New ActionLicense(licType, licOk, licSn, licName)
            For Each actionType As Type In actionTypes
                Dim parentId As String = String.Empty
                ' parentId is still empty here; the real parent is set after the category path is
                ' resolved.
                Dim a As New Action(actionType, path, asn, parentId, actionLicense)
                With a
                    .Title = GetString(.Title, locRm)
                    .Category = GetString(.Category, locRm)
                    .Description = GetString(.Description, locRm)
                End With
                ' Each path segment may start with a sort position in angle brackets. The first
                ' loop only looks for a complete existing chain. If any segment is missing, the
                ' second loop walks again from the root, reusing the nodes it finds and creating
                ' the rest.
                Dim categorieStruct() = Split(a.Category, "\")
                parentId = ""
                For i As Integer = 0 To categorieStruct.GetUpperBound(0)
                    Dim categorieFound As Boolean = False
                    Dim categorie As String = categorieStruct(i)
                    Dim categoriePos As Integer = 0
                    If categorie.StartsWith("<") AndAlso categorie.Contains(">") Then
                        ' For the segment "<2>Files", InStr finds '>' at 3, so Mid takes "2>" from
                        ' position 2 and Val reads 2; the name then becomes "Files". A segment
                        ' without a prefix keeps position 0.
                        categoriePos = Val(Mid(categorie, 2, InStr(categorie, ">") - 1))
                        categorie = Mid(categorie, InStr(categorie, ">") + 1)
                    End If
                    For Each cat As Action In Actions
                        ' A node matches on name, parent and String type. Equal names under
                        ' different parents stay separate nodes, and nodes created for earlier
                        ' assemblies are reused.
                        If cat.Category = categorie And parentId = cat.Parent And cat.ActionType Is GetType(String) Then
                            categorieFound = True
                            parentId = cat.ID
                            ' A node keeps the smallest nonzero position requested for it: if <5>
                            ' is seen first and <2> later, it ends at 2. A segment without a
                            ' position never clears an existing one.
                            If categoriePos <> 0 AndAlso (cat.Position = 0 OrElse categoriePos < cat.Position) Then cat.Position = categoriePos
                            Exit For
                        End If
                    Next
                    ' A missing segment ends the lookup, and parentId is reset so the second pass
                    ' starts from the root.
                    If Not categorieFound Then
                        parentId = ""
                        Exit For
                    End If
                Next
                ' Reached only when the chain is incomplete; existing segments are matched again
                ' in order, and only the missing ones are created.
                If parentId = String.Empty Then
                    For i As Integer = 0 To categorieStruct.GetUpperBound(0)
                        Dim categorieFound As Boolean = False
                        Dim categorie As String = categorieStruct(i)
                        Dim categoriePos As Integer = 0
                        If categorie.StartsWith("<") AndAlso categorie.Contains(">") Then
                            categoriePos = Val(Mid(categorie, 2, InStr(categorie, ">") - 1))
                            categorie = Mid(categorie, InStr(categorie, ">") + 1)
                        End If
                        For Each cat As Action In Actions
                            If cat.Category = categorie And parentId = cat.Parent And cat.ActionType Is GetType(String) Then
                                categorieFound = True
                                parentId = cat.ID
                                If categoriePos <> 0 AndAlso (cat.Position = 0 OrElse categoriePos < cat.Position) Then cat.Position = categoriePos
                                Exit For
                            End If
                        Next
                        If Not categorieFound Then
                            ' The new node has String as ActionType and no license. It is added at
                            ' once, so the next segment and later actions find it.
                            Dim newC As New Action(GetType(String), path, asn, "", Nothing) With {.Parent = parentId, .Category = categorie, .Title = categorie, .Position = categoriePos}
                            parentId = newC.ID
                            Actions.Add(newC)
                        End If
                    Next


                End If

                ' The action hangs under the deepest node of its category path.
                a.Parent = parentId
                Actions.Add(a)
            Next
        Catch ex As Exception
            l.Log(IRunContext.LogLevel.LogSimple, String.Format("Assembly '{0}' in '{1}' loaded but error occured while buildung actions", asn.FullName, path), ex)
        Finally
            l.LogFileId = ""
        End Try
    End Sub

    ''' <summary>
    ''' Under Mono, which has no WPF, the types built on WPF cannot load; the other public types are
    ''' kept.
    ''' </summary>
    Private Shared Function ExportedTypes(assy As [Assembly]) As Type()
        Try
            Return assy.GetExportedTypes
        Catch ex As ReflectionTypeLoadException
            ' Types that failed to load appear as Nothing in ex.Types; filtering on IsVisible
            ' keeps the set in line with what GetExportedTypes returns.
            Return ex.Types.Where(Function(t) t IsNot Nothing AndAlso t.IsVisible).ToArray
        End Try
    End Function

    ''' <summary>
    ''' The name is the resource key and is returned unchanged when there is no manager or the key
    ''' has no entry.
    ''' </summary>
    Private Function GetString(name As String, locRm As ResourceManager) As String
        Dim s As String = Nothing
        If locRm IsNot Nothing Then
            s = locRm.GetString(name)
        End If
        If s Is Nothing Then s = name
        Return s
    End Function

    ''' <summary>
    ''' An assembly already loaded with the same simple name is returned whatever its version, so it
    ''' wins over the file chosen in the constructor. A load error is passed on to the caller
    ''' and logged there as "not loaded".
    ''' </summary>
    Private Function LoadAssemblyInAppDomain(assemblyName As AssemblyName) As Assembly
        Try
            Dim assy As Assembly = AppDomain.CurrentDomain.GetAssemblies().Where(
                Function(a)
                    ' Only simple names are compared, lowercased, so version and culture are
                    ' ignored.
                    Return a.GetName().Name.ToLower = assemblyName.Name.ToLower
                End Function).FirstOrDefault
            ' Assembly.Load runs only when no assembly with that name is already loaded.
            If assy Is Nothing Then assy = Assembly.Load(assemblyName)
            Return assy
        Catch
            Throw
        End Try
        Return Nothing
    End Function
End Class
End Namespace
