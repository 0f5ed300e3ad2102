' Fetches a chosen version of a vault file into its vault folder and can then copy it, with its
' references, to an ordinary folder. Run turns the resolved Path into file and folder IDs through
' basFunction.GetIDsFromPath and loads the file object. It calls GetFileCopy with a flag chosen
' from WithReferences and AsBuild. When TargetFolder resolves to a non-empty value, it reads the
' reference tree and copies the top file, then the tree through
' basFunction.CopyTreeToTargetFolder. Every failure leaves Run as an ApplicationException holding
' only the original message.
Imports System.ComponentModel
Imports EPDM.Interop.epdm
Imports QuateTor.Interfaces
Imports QuateTor.Actions
Imports System.IO

<[Action]("{D2273832-773C-4494-A2D2-93676069371A}",
        Name:="EPDM_GetFileCopy",
        Title:="GET_LOCAL_FILE_TITLE",
        Description:="GET_LOCAL_FILE_TITLE_DESCRIPTION",
        Category:="Global_Category_File",
        Position:=1,
        AllowSubAction:=False,
        UseTimeout:=True)>
Public Class clsEPDM_Get_LocalFileCopy
    Implements IAction

    ''' <summary>
    ''' Name of the context variable holding the vault object. Run rejects it when it is Nothing or
    ''' empty.
    ''' </summary>
    Private _EPDM As String = My.Resources.Language.Global_EPDM_DefaultValue
    <CategoryOrder("Global_Category_Input", 1)>
    <DisplayName("Global_EPDM_Title")>
    <Description("Global_EPDM_Description")>
    <defaultvalue("PDMP")>
    <PropertyOrder(0)>
    <Required()>
    <Variable(True)>
    Public Property EPDM() As String
        Get
            Return _EPDM
        End Get
        Set(ByVal value As String)
            _EPDM = value
        End Set
    End Property

    Private _Path As String = String.Empty
    <CategoryOrder("Global_Category_Input", 1)>
    <DisplayName("GET_LOCAL_FILE_PATH_TITLE")>
    <Description("GET_LOCAL_FILE_PATH_DESCRITPION")>
    <PropertyOrder(1)>
    <Required()>
    <Variable(False)>
    Public Property Path() As String
        Get
            Return _Path
        End Get
        Set(ByVal value As String)
            _Path = value
        End Set
    End Property

    ''' <summary>
    ''' Kept as a string and only converted to Long after resolving in Run. A resolved value that is
    ''' not numeric makes that conversion throw, and the outer handler rewraps the error.
    ''' </summary>
    Private _Version As String
    <CategoryOrder("Global_Category_Input", 1)>
    <DisplayName("GET_LOCAL_FILE_FILEVERSION_TITLE")>
    <Description("GET_LOCAL_FILE_FILEVERSION_DESCRIPTION")>
    <DefaultValue(0)>
    <PropertyOrder(2)>
    <Required()>
    <Variable(False)>
    Public Property Version() As String
        Get
            Return _Version
        End Get
        Set(ByVal value As String)
            _Version = value
        End Set
    End Property

    ''' <summary>
    ''' An empty value, the default, makes Run stop after the vault fetch without copying anything
    ''' to another folder.
    ''' </summary>
    Private _TargetFolder As String = ""
    <CategoryOrder("Global_Category_Input", 1)>
    <DisplayName("GET_LOCAL_TARGETFOLDER_TITLE")>
    <Description("GET_LOCAL_TARGETFOLDER_DESCRIPTION")>
    <PropertyOrder(3)>
    <Variable(False)>
    Public Property TargetFolder() As String
        Get
            Return _TargetFolder
        End Get
        Set(ByVal value As String)
            _TargetFolder = value
        End Set
    End Property

    Private _WithReferences As Boolean = True
    <CategoryOrder("Global_Category_Options", 2)>
    <DisplayName("GET_LOCAL_FILE_WITH_REFERNCES_TITLE")>
    <Description("GET_LOCAL_FILE_WITH_REFERNCES_DESCRIPTION")>
    <PropertyOrder(0)>
    <DefaultValue(True)>
    <Required()>
    Public Property WithReferences() As Boolean
        Get
            Return _WithReferences
        End Get
        Set(ByVal value As Boolean)
            _WithReferences = value
        End Set
    End Property

    Private _AsBuild As Boolean = True
    <CategoryOrder("Global_Category_Options", 2)>
    <DisplayName("GET_LOCAL_FILE_ASBUILD_TITLE")>
    <Description("GET_LOCAL_FILE_ASBUILD_DESCRIPTION")>
    <DefaultValue(True)>
    <PropertyOrder(1)>
    <Required()>
    Public Property AsBuild() As Boolean
        Get
            Return _AsBuild
        End Get
        Set(ByVal value As Boolean)
            _AsBuild = value
        End Set
    End Property

    Private _OverwriteTargetFiles As Boolean = True
    <CategoryOrder("Global_Category_Options", 2)>
    <DisplayName("GET_LOCAL_FILE_OVERWRITE_TITLE")>
    <Description("GET_LOCAL_FILE_OVERWRITE_DESCRIPTION")>
    <DefaultValue(True)>
    <PropertyOrder(2)>
    <Required()>
    Public Property OverwriteTargetFiles() As Boolean
        Get
            Return _OverwriteTargetFiles
        End Get
        Set(ByVal value As Boolean)
            _OverwriteTargetFiles = value
        End Set
    End Property

    Private _RemoveWriteprotection As Boolean = True
    <CategoryOrder("Global_Category_Options", 2)>
    <DisplayName("GET_LOCAL_FILE_REMOVE_WRITEPROTECTION")>
    <Description("GET_LOCAL_FILE_REMOVE_WRITEPROTECTION_DESCRIPTION")>
    <DefaultValue(True)>
    <PropertyOrder(3)>
    <Required()>
    Public Property RemoveWriteprotection() As Boolean
        Get
            Return _RemoveWriteprotection
        End Get
        Set(ByVal value As Boolean)
            _RemoveWriteprotection = value
        End Set
    End Property

    Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run
        ' Both IDs start at 0, and the code below relies on GetIDsFromPath filling them from the
        ' resolved path.
        Dim fileID As Long = 0
        Dim folderID As Long = 0

        Try
            Dim vault As EdmVault5
            Dim File As IEdmFile5
            If Me.EPDM Is Nothing OrElse Me.EPDM.Length = 0 Then Throw New ApplicationException(My.Resources.Language.Global_Msg_EPDMMissing)

            vault = CType(context.Variable.Get(Me.EPDM), EdmVault5)
            If vault Is Nothing Then Throw New ApplicationException(My.Resources.Language.Global_Msg_EPDMObjectError)

            basFunction.GetIDsFromPath(context.Variable.Resolve(Me.Path), vault, fileID, folderID)

            ' The IDs are logged before the lookup, so they appear in the log even when GetObject
            ' fails below.
            context.Log(QuateTor.Interfaces.IRunContext.LogLevel.Information, "File ID: " + fileID.ToString)
            context.Log(QuateTor.Interfaces.IRunContext.LogLevel.Information, "Folder ID: " + folderID.ToString)

            ' Any exception from GetObject is replaced by the invalid-file-path message, so the
            ' original cause is not passed on.
            Try
                File = vault.GetObject(EdmObjectType.EdmObject_File, fileID)
            Catch ex As Exception
                Throw New ApplicationException(My.Resources.Language.Global_Msg_InvalidFilePath)
            End Try
            ' When no file object comes back, Run ends without error and nothing is fetched or
            ' copied.
            If Not (File Is Nothing) Then
                ' The same version number goes to both GetFileCopy and GetReferenceTree, so the
                ' tree that is read belongs to the version just fetched.
                Dim FilVers As Long = context.Variable.Resolve(Me.Version)
                ' The three calls fetch the chosen version into the folder given by
                ' folderID. They differ only in the flag value passed last.
                If context.Variable.Resolve(Me.WithReferences) Then
                    If context.Variable.Resolve(Me.AsBuild) Then
                        File.GetFileCopy(0, FilVers, folderID, 5)
                    Else
                        File.GetFileCopy(0, FilVers, folderID, 21)
                    End If
                Else
                    File.GetFileCopy(0, FilVers, folderID, 1)
                End If

                Dim strTarget As String = context.Variable.Resolve(Me.TargetFolder)

                ' The overwrite and write-protection options are resolved only here, because they
                ' affect nothing but the copy to the target folder.
                If Not (strTarget = String.Empty) Then
                    Dim OverwriteFiles As Boolean = context.Variable.Resolve(Me.OverwriteTargetFiles)
                    Dim removeProtection As Boolean = context.Variable.Resolve(Me.RemoveWriteprotection)

                    ' A missing target folder is created together with any missing parent folders,
                    ' as Directory.CreateDirectory does.
                    If Directory.Exists(strTarget) = False Then
                        If Directory.CreateDirectory(strTarget) Is Nothing Then
                            Throw New ApplicationException(My.Resources.Language.Global_Msg_InvalidFolderPath)
                        End If
                    End If

                    ' File.Copy below reads from referenceTree.FoundPath, so the local copy fetched
                    ' above has to exist before the tree is read.
                    Dim referenceTree = File.GetReferenceTree(folderID, FilVers)

                    ' The separator is appended so the file name can be concatenated directly. For
                    ' example, D:\Out becomes D:\Out\, and the copy lands at D:\Out\ followed by
                    ' the file's name.
                    If Not strTarget.EndsWith("\") Then
                        strTarget = strTarget & "\"
                    End If
                    ' The top file is copied from the path the reference tree reports. With
                    ' OverwriteFiles False, an existing file of the same name makes File.Copy
                    ' throw, which ends Run through the outer handler.
                    System.IO.File.Copy(referenceTree.FoundPath, strTarget & referenceTree.File.Name, OverwriteFiles)
                    ' Only the attribute of the copied file is changed; the file in the vault
                    ' folder keeps its attributes.
                    If removeProtection = True Then
                        Dim objFileIO As IO.FileInfo = New IO.FileInfo(strTarget & referenceTree.File.Name)
                        objFileIO.IsReadOnly = False
                    End If

                    ' Referenced files are copied only when WithReferences resolves to True, so
                    ' otherwise just the top file reaches the target folder.
                    If context.Variable.Resolve(Me.WithReferences) Then
                        basFunction.CopyTreeToTargetFolder(referenceTree, strTarget, OverwriteTargetFiles, removeProtection)
                    End If

                End If
            End If

        Catch ex As Exception
            Throw New ApplicationException(ex.Message)
        End Try
    End Sub

End Class
