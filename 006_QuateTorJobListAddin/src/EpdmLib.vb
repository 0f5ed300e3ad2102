' Collects the vault files that make up a job list for one selected file and turns each one into a
' DataTable row. AddDocumentToSelection resolves the file, then either walks upward through the
' files that use it or downward through its children, adding drawings that reference each model
' along the way. Each visited file becomes a Document linked by a parent Guid to the Document it
' was reached from. GetVariableValues builds each row from vault variables and copies model,
' configuration or association values from ancestors already in the shared list, so a Document is
' added before its children are read. Extension filtering happens only once the walk is finished.
Imports System.IO

Public Class EpdmLib

  ''' <summary>
  ''' Decides whether references are followed at the file's current version or at the referenced or
  ''' local version. It also sets the value written for the &lt;ReferencedVersion&gt; column.
  ''' </summary>
  Private ReadOnly _lastVersion As EPDMVersion
  Private ReadOnly _vault As EPDM.Interop.epdm.IEdmVault7
  ''' <summary>
  ''' Structure mode taken from info.TopOnly. UsedIn searches parents, AllLevel walks children at
  ''' every depth and OnlyTopLevel walks direct children only. Any other value adds no children,
  ''' only the drawings of the selected file.
  ''' </summary>
  Private ReadOnly _recursive As EPDMstructure
  Private ReadOnly _extensions As List(Of String)
  Private ReadOnly _currentUser As String
  ''' <summary>
  ''' Used only as a row factory: NewRow gives rows with this table's schema, and no row is added to
  ''' the table here.
  ''' </summary>
  Private _JobListFilesTable As DataTable
  Private _ConsolidateFiles As Boolean

  ''' <summary>
  ''' Logs in again automatically when the session has dropped, so the path lookup in
  ''' AddDocumentToSelection does not fail on an expired login.
  ''' </summary>
  Private ReadOnly Property Vault As EPDM.Interop.epdm.IEdmVault5
    Get
      If Not _vault.IsLoggedIn Then
        _vault.LoginAuto(_vault.Name, Nothing)
      End If
      Return _vault
    End Get
  End Property

  Public ReadOnly Property JobListFilesTable As DataTable
    Get
      Return _JobListFilesTable
    End Get
  End Property

  Public ReadOnly Property ConsolidateFiles As Boolean
    Get
      Return _ConsolidateFiles
    End Get
  End Property

  ''' <summary>
  ''' The logged-in user's name is read once here and then stamped into the User column of every
  ''' row.
  ''' </summary>
  Public Sub New(vault As EPDM.Interop.epdm.IEdmVault5, info As AddOptions, jobListFilesTable As DataTable, datasource As DataSourceJobList)
    _lastVersion = info.LastVersion
    _vault = vault
    _recursive = info.TopOnly
    _extensions = info.SelectedExtensions
    _JobListFilesTable = jobListFilesTable
    _ConsolidateFiles = info.ConsolidateFiles
    Dim user As EPDM.Interop.epdm.IEdmUser5 = DirectCast(vault, EPDM.Interop.epdm.IEdmUserMgr5).GetLoggedInUser()
    _currentUser = user.Name
  End Sub

  ''' <summary>
  ''' Returns Nothing if the path cannot be resolved (after showing the error), and an empty list if
  ''' the file is locked. Otherwise it returns the selected file followed by the files found in
  ''' discovery order, filtered by the chosen extensions.
  ''' </summary>
  Public Function AddDocumentToSelection(filename As String) As List(Of Document)
    Dim versionNo As Long
    Dim currentFolder As EPDM.Interop.epdm.IEdmFolder5 = Nothing
    Dim edmFile As EPDM.Interop.epdm.IEdmFile5
    Dim folderID As Long
    Dim identifyParentDoc As Document

    Dim selectionList = New List(Of Document)()

    Try
      ' GetFileFromPath fills currentFolder through its ByRef argument, and the folder ID is
      ' needed for every later version and reference call.
      edmFile = Vault.GetFileFromPath(filename, currentFolder)
      folderID = currentFolder.ID
    Catch ex As Exception
      MsgBox(ex.Message)
      Return Nothing
    End Try

    Dim docList = New List(Of Document)()

    If edmFile.IsLocked Then
      Return docList
    End If

    ' In UsedIn mode the current version is always used, whatever _lastVersion says.
    If _recursive = EPDMstructure.UsedIn Then
      If _recursive = EPDMstructure.UsedIn Then
        versionNo = edmFile.CurrentVersion
      End If

      ' The selected file's row gets refCount 1, no main-document row and an empty parent Guid.
      ' Association columns therefore fall back to its own file variables, and the quantity walks
      ' stop at it.
      Dim dataRowMainDoc As DataRow = GetVariableValues(edmFile, versionNo, currentFolder, 1, Nothing, "", selectionList)

      identifyParentDoc = New Document(edmFile, currentFolder, versionNo, filename, dataRowMainDoc, folderID, "", 1)

      selectionList.Add(identifyParentDoc)

      Dim fileRefTree As EPDM.Interop.epdm.IEdmReference5 = edmFile.GetReferenceTree(folderID, versionNo)

      FindParents(fileRefTree, dataRowMainDoc, identifyParentDoc.Guid, selectionList)
    Else
      If _lastVersion = EPDMVersion.LastVersion Then
        versionNo = edmFile.CurrentVersion
      Else
        versionNo = edmFile.GetLocalVersionNo(folderID)

        ' A negative local version falls back to the current version, so the reference tree is
        ' always asked for a real version.
        If versionNo < 0 Then versionNo = edmFile.CurrentVersion
      End If

      Dim dataRowMainDoc As DataRow = GetVariableValues(edmFile, versionNo, currentFolder, 1, Nothing, "", selectionList)

      identifyParentDoc = New Document(edmFile, currentFolder, versionNo, filename, dataRowMainDoc, folderID, "", 1)

      selectionList.Add(identifyParentDoc)

      Dim fileRefTree As EPDM.Interop.epdm.IEdmReference5 = edmFile.GetReferenceTree(folderID, versionNo)

      AddReferences(fileRefTree, _lastVersion, 0, dataRowMainDoc, identifyParentDoc.Guid, selectionList)
    End If

    ' Filtering comes only after the walk, so files of unselected types still serve as parents for
    ' the quantity and configuration lookups done while rows are built.
    docList = GetSelectedDocList(selectionList)
    Return docList
  End Function

  ''' <summary>
  ''' Recursively adds the children of fileRef below the Document whose Guid is parentGuid, with
  ''' level counting depth from the selected file (0). The drawings of every visited file are added
  ''' as well.
  ''' </summary>
  Private Sub AddReferences(fileRef As EPDM.Interop.epdm.IEdmReference9, version As EPDMVersion, level As Integer, mainDocVars As DataRow, parentGuid As String, docList As List(Of Document))

    Dim pos As EPDM.Interop.epdm.IEdmPos5 = Nothing

    ' Drawings are collected before the depth check, so a child at the cut-off depth still brings
    ' its drawings even though its own children are skipped.
    FindSwxDrawings(fileRef, mainDocVars, parentGuid, docList)

    ' For example, with OnlyTopLevel the call at level 0 continues. Each child's call at level 1
    ' adds that child's drawings and then exits here.
    If _recursive <> EPDMstructure.AllLevel AndAlso (_recursive <> EPDMstructure.OnlyTopLevel OrElse level <> 0) Then
      Exit Sub
    End If


    Select Case version
      Case EPDMVersion.AsBuilt
        ' AsBuilt lists children at the version the parent referenced, while LastVersion lists
        ' them at the parent's current version.
        pos = fileRef.GetFirstChildPosition3(fileRef.Folder.Name, True, True, 1, "@", fileRef.VersionRef)
      Case EPDMVersion.LastVersion
        pos = fileRef.GetFirstChildPosition3(fileRef.Folder.Name, True, True, 1, "@", fileRef.File.CurrentVersion)
    End Select

    Dim storeDoc As Boolean

    While Not pos.IsNull
      Dim childFileRef = DirectCast(fileRef.GetNextChild(pos), EPDM.Interop.epdm.IEdmReference7)

      ' GetNextChild has already advanced pos, so skipping a non-document entry moves on instead
      ' of looping on it.
      If DirectCast(childFileRef.File, EPDM.Interop.epdm.IEdmFile8).FileType <> EPDM.Interop.epdm.EdmFileType.EdmFileType_Document Then
        Continue While
      End If

      storeDoc = True

      ' A part referenced by a part is not stored, and because the recursion sits inside this
      ' branch its subtree is not walked either.
      If System.IO.Path.GetExtension(fileRef.Name).Equals(".sldprt", StringComparison.OrdinalIgnoreCase) AndAlso
         System.IO.Path.GetExtension(childFileRef.Name).Equals(".sldprt", StringComparison.OrdinalIgnoreCase) Then
        storeDoc = False
      End If

      If storeDoc Then
        Dim identifyParentDoc As Document = Nothing

        Select Case version
          Case EPDMVersion.AsBuilt
            ' The row is built before the new Document joins the list, with parentGuid pointing at
            ' fileRef's Document so that ancestor lookups inside GetVariableValues can find it.
            identifyParentDoc = New Document(childFileRef.File, childFileRef.Folder, childFileRef.VersionRef, childFileRef.FoundPath, GetVariableValues(childFileRef.File, childFileRef.VersionRef, childFileRef.Folder, childFileRef.RefCount, mainDocVars, parentGuid, docList), childFileRef.FolderID, parentGuid, childFileRef.RefCount)
          Case EPDMVersion.LastVersion
            identifyParentDoc = New Document(childFileRef.File, childFileRef.Folder, childFileRef.File.CurrentVersion, childFileRef.FoundPath, GetVariableValues(childFileRef.File, childFileRef.File.CurrentVersion, childFileRef.Folder, childFileRef.RefCount, mainDocVars, parentGuid, docList), childFileRef.FolderID, parentGuid, childFileRef.RefCount)
        End Select


        If identifyParentDoc IsNot Nothing Then
          docList.Add(identifyParentDoc)
          ' Drawings are leaves: nothing below a drawing is walked.
          If Not System.IO.Path.GetExtension(childFileRef.Name).Equals(".slddrw", StringComparison.OrdinalIgnoreCase) Then
            AddReferences(childFileRef, version, level + 1, mainDocVars, identifyParentDoc.Guid, docList)
          End If
        End If
      End If
    End While
  End Sub

  ''' <summary>
  ''' Walks upward through every file that uses fileRef, at the referenced versions. Each parent's
  ''' Document gets as its parent Guid the Document it was reached from, so the chain runs from the
  ''' selected file toward the top assemblies. Recursion ends where a file has no parents.
  ''' </summary>
  Private Sub FindParents(fileRef As EPDM.Interop.epdm.IEdmReference9, mainDocVars As DataRow, parentGuid As String, docList As List(Of Document))
    'Search for parent document of a selected subfile
    Dim pos As EPDM.Interop.epdm.IEdmPos5 = Nothing

    ' With a VersionRef of -1 no parent search is made, pos stays Nothing and nothing is added.
    If fileRef.VersionRef <> -1 Then pos = fileRef.GetFirstParentPosition2(fileRef.VersionRef, True, 1)

    If pos IsNot Nothing Then
      While (Not pos.IsNull)
        Dim parfileRef As EPDM.Interop.epdm.IEdmReference7 = DirectCast(fileRef.GetNextParent(pos), EPDM.Interop.epdm.IEdmReference7)
        ' File in EPDM.Interop.epdm.Vault
        Dim identifyParentDoc As Object = Nothing
        If fileRef.VersionRef <> -1 Then


          identifyParentDoc = New Document(parfileRef.File, parfileRef.Folder, parfileRef.VersionRef, parfileRef.FoundPath, GetVariableValues(parfileRef.File, parfileRef.VersionRef, parfileRef.Folder, parfileRef.RefCount, mainDocVars, parentGuid, docList), parfileRef.FolderID, parentGuid, parfileRef.RefCount)

          docList.Add(DirectCast(identifyParentDoc, Document))
        End If
        If identifyParentDoc Is Nothing Then
          FindParents(parfileRef, mainDocVars, parentGuid, docList)
        Else
          FindParents(parfileRef, mainDocVars, identifyParentDoc.guid, docList)
        End If

      End While
    End If
  End Sub

  ''' <summary>
  ''' Scans the files that reference fileRef and adds only those with a .slddrw extension, each at
  ''' its current version and linked to parentGuid, which is fileRef's own Document.
  ''' </summary>
  Private Sub FindSwxDrawings(fileRef As EPDM.Interop.epdm.IEdmReference9, mainDocVars As DataRow, parentGuid As String, docList As List(Of Document))
    Dim pos As EPDM.Interop.epdm.IEdmPos5 = Nothing
    ' LastVersion mode passes 0 as the version to search from, and the other modes pass the
    ' referenced version.
    If _lastVersion = EPDMVersion.LastVersion Then
      pos = fileRef.GetFirstParentPosition2(0, False, 1)
    Else
      pos = fileRef.GetFirstParentPosition2(fileRef.VersionRef, False, 1)
    End If

    If pos IsNot Nothing Then
      While Not pos.IsNull
        Dim parfileRef As EPDM.Interop.epdm.IEdmReference7 = DirectCast(fileRef.GetNextParent(pos), EPDM.Interop.epdm.IEdmReference7)
        ' File in EPDM.Interop.epdm.Vault
        If IO.Path.GetExtension(parfileRef.Name).ToLower() = ".slddrw" Then
          docList.Add(New Document(parfileRef.File, parfileRef.Folder, parfileRef.File.CurrentVersion, parfileRef.FoundPath, GetVariableValues(parfileRef.File, parfileRef.File.CurrentVersion, parfileRef.Folder, parfileRef.RefCount, mainDocVars, parentGuid, docList), parfileRef.FolderID, parentGuid, parfileRef.RefCount))
        End If
      End While
    End If
  End Sub

  ''' <summary>
  ''' Compares the extension without its dot, ignoring case. For example, "Frame.SLDPRT" gives
  ''' "SLDPRT", which matches a selected "sldprt".
  ''' </summary>
  Private Function IsSelectedExt(fileName As String) As Boolean
    Dim fileExt As String = System.IO.Path.GetExtension(fileName).Replace(".", String.Empty)

    For Each ext In _extensions
      If String.Compare(ext, fileExt, True) = 0 Then
        Return True
      End If
    Next

    Return False
  End Function
  ''our plan is to answer in DataRow.
  Private Function GetVariableValues(file As EPDM.Interop.epdm.IEdmFile5, fileVersion As Integer, folder As EPDM.Interop.epdm.IEdmFolder7, refCount As Long, mainDocVars As DataRow, parentGuid As String, docList As List(Of Document)) As DataRow

    ' Builds a row that is not attached to the table for one file version. A Nothing docList marks
    ' a nested call that builds an ancestor's row; such a call does no further ancestor lookups
    ' and treats configuration columns as file variables.
    Dim fileRow As DataRow = JobListFilesTable.NewRow

    Dim emunVar As EPDM.Interop.epdm.IEdmEnumeratorVariable7 = DirectCast(file.GetEnumeratorVariable(""), EPDM.Interop.epdm.IEdmEnumeratorVariable7)

    Dim folderId As Integer = folder.ID
    Dim folderPath As String = folder.LocalPath
    Dim varValues As Object() = Nothing
    Dim varLayout As EPDM.Interop.epdm.IEdmVariableValue6
    Dim data As EPDM.Interop.epdm.EdmGetVarData = New EPDM.Interop.epdm.EdmGetVarData
    Dim cfgs As String() = Nothing

    file.GetFirstFolderPosition()
    ' GetVersionVars fills varValues and cfgs through ByRef arguments for this version in this
    ' folder.
    emunVar.GetVersionVars(fileVersion, folderId, varValues, cfgs, data)

    Dim configToUse As String

    Dim foundConfigurations As New List(Of String)
    foundConfigurations.AddRange(cfgs)

    ' The first name present, in the order "@", "Model", "Layout", picks the configuration whose
    ' variable values are read. If none is present, an empty name is used.
    Select Case True
      Case foundConfigurations.Contains("@", StringComparer.OrdinalIgnoreCase)
        configToUse = "@"
      Case foundConfigurations.Contains("Model", StringComparer.OrdinalIgnoreCase)
        configToUse = "Model"
      Case foundConfigurations.Contains("Layout", StringComparer.OrdinalIgnoreCase)
        configToUse = "Layout"
      Case Else
        configToUse = String.Empty
    End Select

    Dim isDrawing As Boolean = System.IO.Path.GetExtension(file.Name).Equals(".slddrw", StringComparison.OrdinalIgnoreCase)

    Dim dataRowConfMainDoc As DataRow = Nothing
    Dim dataRowModelMainDoc As DataRow = Nothing

    If docList IsNot Nothing Then
      If isDrawing Then
        ' For a drawing, the parent Document is the model it references. Its row is built once
        ' here only if some column needs model values or a reference quantity. An empty row is
        ' used when the parent is not in the list.
        If JobList.PropertiesToColumns.Where(Function(ptc As PropertyToColumn) ptc.Origin = PropertyToColumn.OriginEnum.ModelProperty Or ptc.Property.Equals("<QuantityReferences>", StringComparison.OrdinalIgnoreCase)).Count > 0 Then
          Dim docMD As Document = docList.Where(Function(d) d.Guid = parentGuid).FirstOrDefault
          If docMD IsNot Nothing Then
            dataRowModelMainDoc = GetVariableValues(docMD.EdmFile, docMD.Version, docMD.EdmFolder, docMD.RefCount, mainDocVars, "", Nothing)
          Else
            dataRowModelMainDoc = JobListFilesTable.NewRow
          End If
        End If

        If JobList.PropertiesToColumns.Where(Function(ptc As PropertyToColumn) ptc.Origin = PropertyToColumn.OriginEnum.ConfigurationProperty).Count > 0 Then
          Dim docMD As Document = docList.Where(Function(d) d.Guid = parentGuid).FirstOrDefault
          If docMD IsNot Nothing Then
            ' Configuration values for a drawing come from two levels up: the parent of the
            ' drawing's model.
            Dim docCF As Document = docList.Where(Function(d) d.Guid = docMD.ParentGuid).FirstOrDefault
            If docCF IsNot Nothing Then
              dataRowConfMainDoc = GetVariableValues(docCF.EdmFile, docCF.Version, docCF.EdmFolder, docCF.RefCount, mainDocVars, "", Nothing)
            Else
              dataRowConfMainDoc = JobListFilesTable.NewRow
            End If
          End If

        End If
      Else
        ' For a non-drawing, configuration values come from its direct parent.
        If JobList.PropertiesToColumns.Where(Function(ptc As PropertyToColumn) ptc.Origin = PropertyToColumn.OriginEnum.ConfigurationProperty).Count > 0 Then
          Dim docMDandCF As Document = docList.Where(Function(d) d.Guid = parentGuid).FirstOrDefault
          If docMDandCF IsNot Nothing Then
            dataRowConfMainDoc = GetVariableValues(docMDandCF.EdmFile, docMDandCF.Version, docMDandCF.EdmFolder, docMDandCF.RefCount, mainDocVars, "", Nothing)
          Else
            dataRowConfMainDoc = JobListFilesTable.NewRow
          End If
        End If
      End If
    End If


    For Each prop As PropertyToColumn In JobList.PropertiesToColumns
      Dim columnName As String = prop.ColumnName
      Dim VariableName As String = prop.Property

      If String.IsNullOrEmpty(VariableName) Then VariableName = columnName

      Dim isQuantitiyReference As Boolean = VariableName.Equals("<QuantityReferences>", StringComparison.OrdinalIgnoreCase)

      Dim origin As PropertyToColumn.OriginEnum = prop.Origin

      ' Except for quantity columns, origins the current file cannot supply become plain file
      ' variables: model origin on a non-drawing, configuration origin in a nested call, and
      ' association origin on the selected file itself.
      If Not isQuantitiyReference Then

        If prop.Origin = PropertyToColumn.OriginEnum.ModelProperty AndAlso
           Not isDrawing Then

          origin = PropertyToColumn.OriginEnum.FileProperty
        End If

        If origin = PropertyToColumn.OriginEnum.ConfigurationProperty AndAlso
           docList Is Nothing Then

          origin = PropertyToColumn.OriginEnum.FileProperty
        End If

        If mainDocVars Is Nothing AndAlso
           origin = PropertyToColumn.OriginEnum.AssociationProperty Then

          origin = PropertyToColumn.OriginEnum.FileProperty
        End If
      End If

      Select Case origin
        Case PropertyToColumn.OriginEnum.FileProperty
          Select Case VariableName.ToLower
            Case "<FileID>".ToLower
              fileRow.Item(columnName) = file.ID
            Case "<FolderID>".ToLower
              fileRow.Item(columnName) = folderId
            Case "<FileVersion>".ToLower
              fileRow.Item(columnName) = fileVersion
            Case "<ReferencedVersion>".ToLower
              ' This writes 0 in LastVersion mode and 1 otherwise, matching the version mode that
              ' was used to walk the references.
              If _lastVersion = EPDMVersion.LastVersion Then
                fileRow.Item(columnName) = 0
              Else
                fileRow.Item(columnName) = 1
              End If
            Case "<QuantityReferences>".ToLower
              If docList IsNot Nothing Then
                fileRow.Item(columnName) = 1
              End If
            Case Else
              ' If several variables share the name, the last match wins. With no match, the
              ' column keeps its default.
              For Each variable As EPDM.Interop.epdm.IEdmVariableValue6 In varValues
                If String.Compare(variable.VariableName, VariableName, True) = 0 Then
                  fileRow.Item(columnName) = variable.GetValue(configToUse)
                End If
              Next
          End Select
        Case PropertyToColumn.OriginEnum.ModelProperty
          If isQuantitiyReference Then
            If isDrawing Then
              If docList IsNot Nothing Then
                Dim doc As Document = docList.Where(Function(d) d.Guid = parentGuid).FirstOrDefault()
                If doc IsNot Nothing Then
                  ' A reference count of 0 is written as 1, so a referenced model always counts at
                  ' least once.
                  If doc.RefCount = 0 Then
                    fileRow.Item(columnName) = 1
                  Else
                    fileRow.Item(columnName) = doc.RefCount
                  End If
                End If
              End If
            Else
              If refCount = 0 Then
                fileRow.Item(columnName) = 1
              Else
                fileRow.Item(columnName) = refCount
              End If
            End If
          Else
            If dataRowModelMainDoc IsNot Nothing Then
              fileRow.Item(columnName) = dataRowModelMainDoc.Item(columnName)
            End If
          End If
        Case PropertyToColumn.OriginEnum.ConfigurationProperty
          If isQuantitiyReference Then
            If docList IsNot Nothing Then
              Dim doc As Document = docList.Where(Function(d) d.Guid = parentGuid).FirstOrDefault()
              If doc IsNot Nothing Then
                If isDrawing Then
                  ' Need to get "document" two levels up from ConfigName to ModelName, which is in "parentGuid"
                  doc = docList.Where(Function(d) d.Guid = doc.ParentGuid).FirstOrDefault()
                End If
                If doc IsNot Nothing Then
                  fileRow.Item(columnName) = doc.RefCount
                End If
              End If
            End If
          Else
            If dataRowConfMainDoc IsNot Nothing Then
              fileRow.Item(columnName) = dataRowConfMainDoc.Item(columnName)
            End If
          End If
        Case PropertyToColumn.OriginEnum.AssociationProperty
          If isQuantitiyReference Then
            ' Multiplies up the chain to the selected file. For example, a part used 4 times in a
            ' subassembly that its parent uses 2 times, below the selected file with count 1,
            ' gives 4 × 2 × 1 = 8. The walk stops at the selected file's empty parent Guid.
            Dim qty As Long = refCount
            If qty = 0 Then qty = 1
            Dim startDocGuidCF As String = parentGuid
            While Not String.IsNullOrEmpty(startDocGuidCF)
              Dim docMDandCF As Document = docList.Where(Function(d) d.Guid = startDocGuidCF).FirstOrDefault
              If docMDandCF IsNot Nothing Then
                startDocGuidCF = docMDandCF.ParentGuid
                qty *= docMDandCF.RefCount
              End If
            End While
            fileRow.Item(columnName) = qty

          Else
            If mainDocVars IsNot Nothing Then
              fileRow.Item(columnName) = mainDocVars.Item(columnName)
            End If
          End If
      End Select
    Next

    ' Fixed columns are filled last, so they overwrite any mapped value written to a column with
    ' the same name.
    For Each columnObj As DataColumn In JobListFilesTable.Columns

      Dim columnName As String = columnObj.ColumnName
      Dim value As String = Nothing

      Select Case columnName.ToUpper

        Case "GUID".ToUpper
          ' Every call creates a new Guid, including the nested calls that build ancestor rows.
          value = "{" + Guid.NewGuid.ToString + "}"
        Case "User".ToUpper
          value = _currentUser
        Case "Connecttype".ToUpper
          ' For example, "Frame.SLDASM" gives "SLDASM".
          value = System.IO.Path.GetExtension(file.Name).Replace(".", String.Empty).ToUpper
        Case "JobGuid".ToUpper
          value = Nothing
        Case "FileID".ToUpper
          value = file.ID
        Case "FileVersion".ToUpper
          value = fileVersion
        Case "FileName".ToUpper
          value = file.Name
        Case "FolderID".ToUpper
          value = folderId
        Case "FolderPath".ToUpper
          value = folderPath

        Case Else
          value = Nothing
      End Select

      ' Columns whose value stays Nothing, such as JobGuid, keep whatever the property loop put
      ' there.
      If value IsNot Nothing Then
        fileRow.Item(columnName) = value
      End If

    Next

    Return fileRow

  End Function

  ''' <summary>
  ''' Keeps the discovery order, so the selected file stays first when its own type is selected.
  ''' </summary>
  Private Function GetSelectedDocList(docList As List(Of Document)) As List(Of Document)
    Return (From doc As Document In docList
            Where IsSelectedExt(doc.FilePath)).ToList()
  End Function
End Class
