' Copies a vault file at a chosen version into a local folder, and optionally every file it
' references. Run gets the vault from the variable named by EPDM. It resolves Path into file and
' folder IDs and Version into a number. It then prepares the target folder, clears the name list
' and calls CopyFile. CopyFile fetches a local copy with GetFileCopy and copies it with File.Copy,
' can clear the read-only flag, records the name and recurses through the reference tree.
' _colCopyList is shared by every recursion level and is reset at the start of each Run, so within
' one run a file name is copied and expanded at most once.
Imports QuateTor.Interfaces
Imports EPDM.Interop.epdm
Imports System.IO
Imports System.ComponentModel
Imports System.Collections.ObjectModel

<ActionAttribute("{B5C6CB71-036B-4573-98CA-02F556482BAE}", Name:="clsEPDM_File_Export", Title:="FILE_EXPORT_TITLE", Description:="FILE_EXPORT_DESCRIPTION", Category:="Global_Category_File", Position:=1, AllowSubAction:=False, UseTimeout:=True)>
Public Class clsEPDM_File_Export
    Implements IAction

    ''' <summary>
    ''' Holds bare file names, not full paths, so two referenced files with the same name in
    ''' different vault folders count as one, and the second is skipped.
    ''' </summary>
    Private ReadOnly _colCopyList As New Collection(Of String)

    Private _EPDM As String = "PDMP"
    <CategoryOrderAttribute("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.First)>
    <PropertyOrderAttribute(0)>
    <DisplayName("Global_EPDM_DefaultValue")>
    <Description("Global_EPDM_Description")>
    <Required>
    <DefaultValue("PDMP")>
    <VariableAttribute(True)>
    Public Property EPDM() As String
        Get
            Return _EPDM
        End Get
        Set(value As String)
            _EPDM = value
        End Set
    End Property

    Private _Path As String = String.Empty
    <CategoryOrderAttribute("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.First)>
    <PropertyOrderAttribute(1)>
    <DisplayName("FILE_EXPORT_FILEPATH_TITLE")>
    <Description("FILE_EXPORT_FILEPATH_DESCRIPTION")>
    <Required>
    <VariableAttribute(False)>
    Public Property Path() As String
        Get
            Return _Path
        End Get
        Set(value As String)
            _Path = value
        End Set
    End Property

    ''' <summary>
    ''' Resolved at run time and converted to Long before being handed to GetFileCopy and
    ''' GetReferenceTree; the default is "0".
    ''' </summary>
    Private _Version As String = "0"
    <CategoryOrderAttribute("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.First)>
    <PropertyOrderAttribute(3)>
    <DisplayName("FILE_EXPORT_FILEVERSION_TITLE")>
    <Description("FILE_EXPORT_FILEVERSION_DESCRIPTION")>
    <DefaultValue("0")>
    <VariableAttribute(False)>
    Public Property Version As String
        Get
            Return _Version
        End Get
        Set(value As String)
            _Version = value
        End Set
    End Property

    ''' <summary>
    ''' When True, CopyFile walks the reference tree of each newly copied file and copies the
    ''' children into the same target folder.
    ''' </summary>
    Private _ReferencedDocuments As Boolean = False
    <CategoryOrderAttribute("Global_Category_Options", CategoryOrderAttribute.CategoryPosition.Second)>
    <PropertyOrderAttribute(0)>
    <DisplayName("FILE_EXPORT_COPY_REFERENCES_TITLE")>
    <Description("FILE_EXPORT_COPY_REFERENCES_DESCRIPTION")>
    <DefaultValue(False)>
    Public Property ReferencedDocuments As Boolean
        Get
            Return _ReferencedDocuments
        End Get
        Set(value As Boolean)
            _ReferencedDocuments = value
        End Set
    End Property

    Private _CreateMissingFolder As Boolean = True
    <CategoryOrderAttribute("Global_Category_Options", CategoryOrderAttribute.CategoryPosition.Second)>
    <PropertyOrderAttribute(1)>
    <DisplayName("FILE_EXPORT_COPY_CREATE_TARGETFOLDER_TITLE")>
    <Description("FILE_EXPORT_COPY_CREATE_TARGETFOLDER_DESCRIPTION")>
    <DefaultValue(True)>
    Public Property CreateMissingFolder As Boolean
        Get
            Return _CreateMissingFolder
        End Get
        Set(value As Boolean)
            _CreateMissingFolder = value
        End Set
    End Property

    ''' <summary>
    ''' Passed straight to File.Copy; when False, a file that already exists at the target makes
    ''' File.Copy throw, and the whole Run fails.
    ''' </summary>
    Private _Overwrite As Boolean = True
    <CategoryOrderAttribute("Global_Category_Options", CategoryOrderAttribute.CategoryPosition.Second)>
    <PropertyOrderAttribute(2)>
    <DisplayName("FILE_EXPORT_COPY_OVERWRITE_TITLE")>
    <Description("FILE_EXPORT_COPY_OVERWRITE_DESCRIPTION")>
    <DefaultValue(True)>
    Public Property Overwrite() As Boolean
        Get
            Return _Overwrite
        End Get
        Set(value As Boolean)
            _Overwrite = value
        End Set
    End Property

    ''' <summary>
    ''' When True, the copied file in the target folder has its read-only attribute cleared after
    ''' the copy.
    ''' </summary>
    Private _RemoveWriteProtection As Boolean = True
    <CategoryOrderAttribute("Global_Category_Options", CategoryOrderAttribute.CategoryPosition.Second)>
    <PropertyOrderAttribute(3)>
    <DisplayName("FILE_EXPORT_COPY_REMOVE_WRITEPROTECTION_TITLE")>
    <Description("FILE_EXPORT_COPY_REMOVE_WRITEPROTECTION_DESCRIPTION")>
    <DefaultValue(True)>
    Public Property RemoveWriteProtection As Boolean
        Get
            Return _RemoveWriteProtection
        End Get
        Set(value As Boolean)
            _RemoveWriteProtection = value
        End Set
    End Property

    Private _TargetFolder As String = String.Empty
    <CategoryOrderAttribute("Global_Category_Output", CategoryOrderAttribute.CategoryPosition.Third)>
    <PropertyOrderAttribute(1)>
    <DisplayName("FILE_EXPORT_TARGETFOLDER_TITLE")>
    <Description("FILE_EXPORT_TARGETFOLDER_DESCRIPTION")>
    <Required>
    <VariableAttribute(False)>
    Public Property TargetFolder() As String
        Get
            Return _TargetFolder
        End Get
        Set(value As String)
            _TargetFolder = value
        End Set
    End Property

    Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run
        Try
            If EPDM Is Nothing OrElse EPDM.Length = 0 Then
                Throw New ApplicationException(My.Resources.Language.Global_Msg_EPDMMissing)
            End If
            Dim oVault As EdmVault5 = CType(context.Variable.Get(EPDM), EdmVault5)
            If oVault Is Nothing Then
                Throw New ApplicationException(My.Resources.Language.Global_Msg_EPDMObjectError)
            End If

            Dim lFileID As Long = 0
            Dim lFolderID As Long = 0
            Dim lVersionNo As Long = 0

            ' The folder ID is needed as well as the file ID, because a local path is looked up
            ' per folder.
            basFunction.GetIDsFromPath(context.Variable.Resolve(Path), oVault, lFileID, lFolderID)
            Dim oFile As IEdmFile5 = CType(CType(oVault, IEdmVault7).GetObject(EdmObjectType.EdmObject_File, CInt(lFileID)), IEdmFile5)
            If oFile Is Nothing Then
                Throw New ApplicationException(My.Resources.Language.FILE_EXPORT_FILEPATH_INVALID)
            End If

            ' If the resolved value does not convert to Long, the error is passed on to the
            ' caller.
            Try
                ' The resolved value is converted implicitly, so a value of "3" becomes 3 and
                ' non-numeric text throws.
                lVersionNo = context.Variable.Resolve(Version)
            Catch
                Throw
            End Try

            Dim oFolder As IEdmFolder5
            ' If the folder lookup throws, for example for an ID the vault cannot resolve, the
            ' first folder that contains the file is used instead.
            Try
                oFolder = CType(CType(oVault, IEdmVault7).GetObject(EdmObjectType.EdmObject_Folder, CInt(lFolderID)), IEdmFolder5)
            Catch ex As Exception
                Dim oPos As IEdmPos5 = oFile.GetFirstFolderPosition
                oFolder = oFile.GetNextFolder(oPos)
            End Try

            Dim sPath As String = context.Variable.Resolve(TargetFolder)
            ' Directory.CreateDirectory also creates any missing parent folders, so a deep path is
            ' built in one call.
            If Not Directory.Exists(sPath) Then
                If CreateMissingFolder Then
                    Directory.CreateDirectory(sPath)
                Else
                    Throw New ApplicationException(My.Resources.Language.FILE_EXPORT_TARGETFOLDER_INVALID)
                End If
            End If
            ' The later concatenation sTargetPath & oFile.Name needs a trailing separator:
            ' "C:\Out" becomes "C:\Out\", giving "C:\Out\part.sldprt".
            If Not sPath.EndsWith("\") Then
                sPath = sPath & "\"
            End If

            ' Without this reset, a second Run on the same instance would skip every file name
            ' recorded by the previous run.
            _colCopyList.Clear()

            CopyFile(oFile, lVersionNo, oFolder, sPath, ReferencedDocuments, Overwrite, RemoveWriteProtection)
        Catch ex As Exception
            Throw New ApplicationException(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' copies a file to a folder
    ''' </summary>
    ''' <param name="oFile">file object</param>
    ''' <param name="lVersionNo">file version</param>
    ''' <param name="oFolder">folder object</param>
    ''' <param name="sTargetPath">path to target folder</param>
    ''' <param name="fCopyReferences">handle references</param>
    Private Sub CopyFile(oFile As IEdmFile5, lVersionNo As Long, oFolder As IEdmFolder5, sTargetPath As String, fCopyReferences As Boolean, fOverwrite As Boolean, fRemoveWriteProtection As Boolean)
        ' Throws only ApplicationException, so a failure anywhere in the recursion ends the whole
        ' copy; files copied before the failure stay in the target folder.
        Try
            'avoid circular references
            Dim fAlreadyCopied As Boolean = _colCopyList.Contains(oFile.Name)
            ' fAlreadyCopied is read before the name is added below, so a file reached again
            ' through a cycle such as A → B → A is neither copied nor expanded a second time.
            If Not _colCopyList.Contains(oFile.Name) Then
                ' A non-file object returns before its name is recorded and before any reference
                ' walk.
                If oFile.ObjectType <> EdmObjectType.EdmObject_File Then
                    Exit Sub
                End If
                ' Fetches the requested version into the local cache, so GetLocalPath on the next
                ' line points to that version's content.
                oFile.GetFileCopy(0, lVersionNo, Nothing, 1, "")
                ' The target keeps only the vault file name, so files from different vault folders
                ' all land flat in one target folder.
                File.Copy(oFile.GetLocalPath(oFolder.ID), sTargetPath & oFile.Name, fOverwrite)

                If fRemoveWriteProtection Then
                    Dim oInfo As New System.IO.FileInfo(sTargetPath + oFile.Name)
                    oInfo.IsReadOnly = False
                End If
                ' The name is recorded only after the copy succeeded; a throw above leaves it
                ' unrecorded.
                _colCopyList.Add(oFile.Name)
            End If

            'copy references
            If fCopyReferences AndAlso Not fAlreadyCopied Then
                Dim oReference As IEdmReference5
                Dim oTree As IEdmReference5
                Dim oPos As IEdmPos5
                ' The references are walked only when the file itself was not skipped as already
                ' copied. Each child recurses with its own referenced version and folder, so
                ' nested references are copied too.
                oTree = oFile.GetReferenceTree(oFolder.ID, lVersionNo)
                oPos = oTree.GetFirstChildPosition(oFolder.Name, True, True, lVersionNo)
                ' Each GetNextChild advances oPos, and the loop ends when the position becomes
                ' null, so a file without references runs zero iterations.
                Do While Not oPos.IsNull
                    oReference = oTree.GetNextChild(oPos)
                    CopyFile(oReference.File, oReference.VersionRef, oReference.Folder, sTargetPath, fCopyReferences, fOverwrite, fRemoveWriteProtection)
                Loop
            End If

            ' This runs on every call, including calls for names that were already copied, so each
            ' visit fetches that file version again.
            oFile.GetFileCopy(0, lVersionNo, Nothing, 1, "")
        Catch ex As Exception
            Throw New ApplicationException(ex.Message)
        End Try
    End Sub
End Class
