' Provides five host actions that work on a file vault. Each one reads a vault object from the run
' context, queries the vault, and writes the answer back into a context variable. Every Run
' follows the same steps: it checks that the EPDM property is not empty and fetches the vault
' stored under that variable name. It then resolves its input properties through
' context.Variable.Resolve and stores its result with context.Variable.Set under the name held in
' an output property. Any exception is rethrown as an ApplicationException that keeps only the
' original message.
Imports System.ComponentModel
Imports QuateTor.Interfaces
Imports EPDM.Interop.epdm

#Region "EPDM Get Files By Filename"
''' <summary>
''' Sucht nach Dateien anhand ihres Dateinamens. Die Methode liefert alle Dateien zurück die in der Datenbank gefunden werden.
''' </summary>
<System.Obsolete()>
<Action("{0C8C720D-1540-4AB2-B4FD-FBD9709E4BBF}",
        Name:="EPDM_GetIDSFromFilename",
        Title:="TOOL_GET_IDS_FROM_FILENAME_TITLE",
        Description:="TOOL_GET_IDS_FROM_FILENAME_DESCRIPTION",
        Category:="Global_Category_Tools",
        Position:=1,
        AllowSubAction:=False,
        UseTimeout:=True)>
Public Class clsEPDM_Get_File_IDs
    Implements IAction

#Region "Properties"
    ''' <summary>
    ''' Holds the name of the context variable that contains the EdmVault5 object, not the vault
    ''' itself; it defaults to "PDMP".
    ''' </summary>
    <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.First)>
    <DisplayName("Global_EPDM_DefaultValue")>
    <Description("Global_EPDM_Description")>
    <DefaultValue("PDMP")>
    <PropertyOrder(0)>
    <Required()>
    <Variable(True)>
    Public Property [EPDM] As String = "PDMP"

    ''' <summary>
    ''' Holds search text that is resolved against the context at run time and assigned to the
    ''' search object's FileName.
    ''' </summary>
    <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.First)>
    <DisplayName("TOOL_GET_IDS_FROM_FILENAME_FILENAME_TITLE")>
    <Description("TOOL_GET_IDS_FROM_FILENAME_FILENAME_DESCRIPTION")>
    <PropertyOrder(1)>
    <Required()>
    <Variable(False)>
    Public Property [Filename] As String = String.Empty

    ''' <summary>
    ''' Holds the name of the context variable that receives the list of found IDs.
    ''' </summary>
    <CategoryOrder("Global_Category_Output", CategoryOrderAttribute.CategoryPosition.Second)>
    <DisplayName("TOOL_GET_IDS_FROM_FILENAME_IDS_TITLE")>
    <Description("TOOL_GET_IDS_FROM_FILENAME_IDS_DESCRIPTION")>
    <PropertyOrder(0)>
    <Required()>
    <Variable(True)>
    Public Property [IDs] As String = String.Empty
#End Region

    ''' <summary>
    ''' Runs one search from the vault root and collects the IDs of all hits into a List(Of Long).
    ''' If nothing matches, the stored list is empty rather than Nothing.
    ''' </summary>
    Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run
        Try
            'Prüfen ob EPDM definiert wurde
            If Me.EPDM Is Nothing OrElse Me.EPDM.Length = 0 Then Throw New ApplicationException(My.Resources.Language.Global_Msg_EPDMMissing)
            'EPDM Objekt holen
            Dim vault As EdmVault5 = context.Variable.Get(Me.EPDM)
            ' The Get call returns Nothing when no vault is stored under the name, so this reports
            ' a missing vault instead of failing later on a member call.
            If vault Is Nothing Then Throw New ApplicationException(My.Resources.Language.Global_Msg_EPDMObjectError)

            Dim search As IEdmSearch5
            Dim res As IEdmSearchResult5

            ' Keeps hits in the order they first appear, which lets the Contains check below drop
            ' repeated IDs.
            Dim lst As New List(Of Long)

            'Neue Instanz des Suchobjekts erzeugen
            search = vault.CreateUtility(EdmUtility.EdmUtil_Search)
            ' Assigns the resolved value, not the raw property, so a variable reference in
            ' Filename is expanded before the search starts.
            search.FileName = context.Variable.Resolve(Filename)
            'Ordnerpfad festlegen
            search.StartFolderID = vault.RootFolderID

            'Suche abschicken
            res = search.GetFirstResult

            'Suchergebnisse ausgeben
            If Not res Is Nothing Then
                ' The first hit is added without a duplicate check because the list is still empty
                ' at this point.
                lst.Add(res.ID)
                ' Pulls results until GetNextResult returns Nothing. With hits 5, 9, 5 the list
                ' ends as 5, 9, and each Contains call scans the whole list so far.
                Do
                    res = search.GetNextResult
                    If Not res Is Nothing Then
                        'Im Test ist sonst das Problem, dass er zweimal den gleichen treffer findet
                        If Not lst.Contains(res.ID) Then lst.Add(res.ID)
                    End If
                Loop Until res Is Nothing

            End If

            ' Stores the list object itself, not a joined string, under the variable named by IDs.
            context.Variable.Set(Me.IDs, lst)
        Catch ex As Exception
            ' Any failure, including the validation errors above, reaches the caller as an
            ' ApplicationException carrying only the message; the original exception type and
            ' stack are not kept.
            Throw New ApplicationException(ex.Message)
        End Try
    End Sub
End Class
#End Region

#Region "EPDM Connected"
''' <summary>
''' Zeigt an ob die Verbindung zum aktuellen Tresor ok ist
''' </summary>
<Action("{77FC0F6B-B838-4ECF-97FD-206882F6DDB6}",
       Name:="EPDM_GetIDSFromFilename",
       Title:="CONNECTION_STATE_TITLE",
       Description:="CONNECTION_STATE_DESCRIPTION",
       Category:="Global_Category_Connection",
       Position:=2,
       AllowSubAction:=False,
       UseTimeout:=True)>
Public Class clsEPDM_Connected
    Implements IAction

#Region "Properties"
    ''' <summary>
    ''' Holds the name of the context variable that contains the vault object.
    ''' </summary>
    <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.First)>
    <DisplayName("Global_EPDM_DefaultValue")>
    <Description("Global_EPDM_Description")>
    <DefaultValue("PDMP")>
    <PropertyOrder(0)>
    <Required()>
    <Variable(True)>
    Public Property [EPDM] As String = "PDMP"


    ''' <summary>
    ''' Holds the name of the variable that receives the vault's IsLoggedIn value.
    ''' </summary>
    <CategoryOrder("Global_Category_Output", CategoryOrderAttribute.CategoryPosition.Second)>
    <DisplayName("CONNECTION_STATE_ISLOGGEDIN_NAME")>
    <Description("CONNECTION_STATE_ISLOGGEDIN_DESCRIPTION")>
    <PropertyOrder(1)>
    <Required()>
    <Variable(True)>
    Public Property [Connected] As String = String.Empty
#End Region

    ''' <summary>
    ''' Reads the login state of an existing vault object and does not log in or reconnect.
    ''' </summary>
    Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run
        Try
            'Prüfen ob EPDM definiert wurde
            If String.IsNullOrEmpty(Me.EPDM) Then Throw New ApplicationException(My.Resources.Language.Global_Msg_EPDMMissing)
            'EPDM Objekt holen
            Dim vault As EdmVault5 = context.Variable.Get(Me.EPDM)
            If vault Is Nothing Then Throw New ApplicationException(My.Resources.Language.Global_Msg_EPDMObjectError)

            ' Stores the Boolean from IsLoggedIn, even though the target name is a String
            ' property.
            context.Variable.Set(Me.Connected, vault.IsLoggedIn)

        Catch ex As Exception
            ' Rethrows as ApplicationException with only the message, as the other actions do.
            Throw New ApplicationException(ex.Message)
        End Try
    End Sub
End Class
#End Region

#Region "EPDM Get Folder ID"
''' <summary>
''' Holt die ID eines Containers anhand des Pfades.
''' </summary>
<System.Obsolete()>
<Action("{C7912209-2E34-42AF-A39C-8B69DD521305}",
    Name:="EPDM_GetFolderIDFromPath",
    Title:="TOOL_GET_FOLDER_FROM_ID_TITLE",
    Description:="TOOL_GET_FOLDER_FROM_ID_DESCRIPTION",
    Category:="Global_Category_Tools",
    Position:=1,
    AllowSubAction:=False,
    UseTimeout:=True)>
Public Class clsEPDM_Get_FolderID_From_Path
    Implements IAction

#Region "Properties"

    ''' <summary>
    ''' Holds the name of the context variable that contains the vault object.
    ''' </summary>
    <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.First)>
    <DisplayName("Global_EPDM_DefaultValue")>
    <Description("Global_EPDM_Description")>
    <DefaultValue("PDMP")>
    <PropertyOrder(0)>
    <Required()>
    <Variable(True)>
    Public Property [EPDM] As String = "PDMP"


    ''' <summary>
    ''' Holds a path that is resolved and then widened to a full path by
    ''' GetFullPathFromRelativeVaultPath before it is checked against the vault root.
    ''' </summary>
    <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.First)>
    <DisplayName("TOOL_GET_FOLDER_FROM_ID_PATH_TITLE")>
    <Description("TOOL_GET_FOLDER_FROM_ID_PATH_DESCRIPTION")>
    <PropertyOrder(1)>
    <Required()>
    <Variable(False)>
    Public Property [Path] As String = String.Empty

    ''' <summary>
    ''' Holds the name of the variable that receives the folder ID.
    ''' </summary>
    <CategoryOrder("Global_Category_Output", CategoryOrderAttribute.CategoryPosition.Second)>
    <DisplayName("TOOL_GET_FOLDER_FROM_ID_FOLDERID_TITLE")>
    <Description("TOOL_GET_FOLDER_FROM_ID_FOLDERID_DESCRIPTION")>
    <PropertyOrder(0)>
    <Variable(True)>
    Public Property [ID] As String = String.Empty

#End Region

    ''' <summary>
    ''' Maps a path inside the vault to the ID of the folder that contains it, or to the root ID
    ''' when the path is the root itself.
    ''' </summary>
    Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run
        Try

            'Prüfen ob EPDM definiert wurde
            If Me.EPDM Is Nothing OrElse Me.EPDM.Length = 0 Then Throw New ApplicationException(My.Resources.Language.Global_Msg_EPDMMissing)

            'EPDM Objekt holen
            Dim vault As EdmVault5 = context.Variable.Get(Me.EPDM)
            If vault Is Nothing Then Throw New ApplicationException(My.Resources.Language.Global_Msg_EPDMObjectError)

            ' Resolves variable references first so that the path conversion sees the final text.
            Dim filePath As String = context.Variable.Resolve(Me.Path)

            ' Makes the path absolute against the vault, so the StartsWith check below can compare
            ' it with RootFolderPath.
            filePath = basFunction.GetFullPathFromRelativeVaultPath(filePath, vault)

            ' Compares case-insensitively through ToUpper. With root "C:\Vault",
            ' "c:\vault\Proj\a.sldprt" passes and "D:\Other\a.sldprt" throws. Only the second
            ' operand trims the path, so "C:\Vault " with a trailing space passes through equality
            ' alone.
            If (Not (filePath.ToUpper.StartsWith(vault.RootFolderPath.ToUpper)) And filePath.ToUpper.Trim() <> vault.RootFolderPath.ToUpper()) Then
                Throw New ApplicationException(My.Resources.Language.TOOL_GET_FOLDER_FROM_ID_MESSAGE_EXTERNAL_PATH)
            End If

            ' Declared as Long so it can take either RootFolderID or a folder's ID before the zero
            ' check.
            Dim ParentFolderID As Long

            ' Obtain the parent folder in the vault...
            If (filePath.Trim().ToUpper() = vault.RootFolderPath.ToUpper()) Then
                ' The root has no parent inside the vault, so its own ID is used instead of
                ' calling GetDirectoryName.
                ParentFolderID = vault.RootFolderID
            Else
                ' Takes the directory part of the path, so both "C:\Vault\Proj\a.sldprt" and
                ' "C:\Vault\Proj\Sub" give the ID of the folder "C:\Vault\Proj". The ID returned
                ' is always that of the containing folder, never of the path itself.
                ParentFolderID = vault.GetFolderFromPath(IO.Path.GetDirectoryName(filePath)).ID
            End If

            ' did we obtain the file or folder ID?
            If (ParentFolderID = 0) Then
                ' A zero ID is treated as an unknown path and reported with its own message.
                Throw New ApplicationException(My.Resources.Language.TOOL_GET_FOLDER_FROM_ID_MESSAGE_INVALID_PATH)
            End If

            ' Stores the Long ID under the variable named by ID.
            context.Variable.Set(Me.ID, ParentFolderID)
        Catch ex As Exception
            Throw New ApplicationException(ex.Message)
        End Try
    End Sub
End Class
#End Region

#Region "EPDM Filename From Id"
''' <summary>
''' Holt die wahlweise Pfad\filename oder nur den Dateinamen einer Datei anhand deren ID.
''' </summary>
<Action("{9EDED3DA-F046-4DD1-A28D-F1B52BB890D4}",
        Name:="EPDM_GetFilenameFromID",
        Title:="TOOL_GET_FILENAME_FROM_ID_TITLE",
        Description:="TOOL_GET_FILENAME_FROM_ID_DESCRIPTION",
        Category:="Global_Category_Tools",
        Position:=1,
        AllowSubAction:=False,
        UseTimeout:=True)>
Public Class clsEPDM_Get_Filename_From_ID
    Implements IAction

#Region "Properties"

    ''' <summary>
    ''' Holds the name of the context variable that contains the vault object.
    ''' </summary>
    <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.First)>
    <DisplayName("Global_EPDM_DefaultValue")>
    <Description("Global_EPDM_Description")>
    <DefaultValue("PDMP")>
    <PropertyOrder(1)>
    <Required()>
    <Variable(True)>
    Public Property [EPDM] As String = "PDMP"


    ''' <summary>
    ''' Despite the plural name, this holds a single file ID, which must resolve to numeric text.
    ''' </summary>
    <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.First)>
    <DisplayName("TOOL_GET_FILENAME_FROM_ID_FileId_DisplayName")>
    <Description("TOOL_GET_FILENAME_FROM_ID_FileId_Description")>
    <PropertyOrder(2)>
    <Required()>
    <Variable(False)>
    Public Property [IDs] As String = String.Empty

    ''' <summary>
    ''' Optional. When it resolves to an empty string only the file name is returned; otherwise a
    ''' local path for that folder is returned.
    ''' </summary>
    <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.First)>
    <DisplayName("TOOL_GET_FILENAME_FROM_ID_FolderId_DisplayName")>
    <Description("TOOL_GET_FILENAME_FROM_ID_FolderId_Description")>
    <PropertyOrder(3)>
    <Variable(False)>
    Public Property [FolderId] As String = String.Empty

    ''' <summary>
    ''' Holds the name of the variable that receives either the bare name or the local path.
    ''' </summary>
    <CategoryOrder("Ausgabe", CategoryOrderAttribute.CategoryPosition.Second)>
    <DisplayName("TOOL_GET_FILENAME_FROM_ID_Filename_DisplayName")>
    <Description("TOOL_GET_FILENAME_FROM_ID_Filename_Description")>
    <PropertyOrder(0)>
    <Required()>
    <Variable(True)>
    Public Property [Filename] As String = String.Empty

#End Region

    ''' <summary>
    ''' Looks up a file by ID and returns either its name or its local path in a given folder,
    ''' depending on whether FolderId is filled in.
    ''' </summary>
    Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run
        Try

            'Prüfen ob EPDM definiert wurde
            If String.IsNullOrEmpty(Me.EPDM) Then Throw New ApplicationException(My.Resources.Language.Global_Msg_EPDMMissing)

            'EPDM Objekt holen
            Dim vault As EdmVault5 = context.Variable.Get(Me.EPDM)
            If vault Is Nothing Then Throw New ApplicationException(My.Resources.Language.Global_Msg_EPDMObjectError)

            ' The file ID is mandatory, so this value is checked with IsNumeric without first
            ' allowing an empty string.
            Dim sIDs As String = context.Variable.Resolve(IDs)

            ' IsNumeric also accepts decimals: "12.7" passes here and CLng later rounds it to file
            ' ID 13.
            If Not IsNumeric(sIDs) Then
                Throw New ApplicationException(String.Format(My.Resources.Language.TOOL_GET_FILENAME_FROM_ID_Msg_FileId_not_numeric, sIDs))
            End If

            ' The resolved folder text decides which branch runs further down.
            Dim sFolderId As String = context.Variable.Resolve(FolderId)

            ' An empty value is allowed and selects the name-only result; only non-empty text has
            ' to be numeric.
            If Not String.IsNullOrEmpty(sFolderId) AndAlso Not IsNumeric(sFolderId) Then
                Throw New ApplicationException(String.Format(My.Resources.Language.TOOL_GET_FILENAME_FROM_ID_Msg_FolderId_not_numeric, sFolderId))
            End If

            ' The same CLng conversion is used again below, so the numeric checks above must run
            ' before this call.
            Dim file As IEdmFile5 = vault.GetObject(EdmObjectType.EdmObject_File, CLng(sIDs))
            If file Is Nothing Then
                Throw New ApplicationException(String.Format(My.Resources.Language.TOOL_GET_FILENAME_FROM_ID_Msg_Invalid_FileId, sIDs))
            Else

                ' Without a folder, file.Name gives the bare file name and no folder lookup
                ' happens.
                If String.IsNullOrEmpty(sFolderId) Then
                    context.Variable.Set(Filename, file.Name)
                Else
                    ' The folder object is fetched only to check that the ID exists; the path
                    ' itself comes from the file.
                    Dim folder As IEdmFolder5 = vault.GetObject(EdmObjectType.EdmObject_Folder, CLng(sFolderId))
                    If folder Is Nothing Then
                        Throw New ApplicationException(String.Format(My.Resources.Language.TOOL_GET_FILENAME_FROM_ID_Msg_Invalid_FolderId, sFolderId))
                    Else

                        ' GetLocalPath receives the folder ID rather than the folder object and
                        ' returns the file's path in that folder.
                        context.Variable.Set(Filename, file.GetLocalPath(CLng(sFolderId)))
                    End If

                End If

            End If

        Catch ex As Exception
            Throw New ApplicationException(ex.Message)
        End Try
    End Sub
End Class
#End Region

#Region "EPDM Get File Configurations2"

''' <summary>
''' Ermittelt die Konfigurationen einer Datei (SolidWorks-Datei)
''' </summary>
<Action("{2C4780F2-9A34-43BA-9558-88C1597FACE5}",
    Name:="EPDM_GetFileConfigurations",
    Title:="FILE_GET_CONFIGURATIONNAMES_TITLE",
    Description:="FILE_GET_CONFIGURATIONNAMES_DESCRIPTION",
    Category:="Global_Category_File",
    Position:=1,
    AllowSubAction:=False,
    UseTimeout:=True)>
Public Class clsEPDM_Get_File_Configurations2
    Implements IAction
#Region "Properties"
    ''' <summary>
    ''' Holds the name of the context variable that contains the vault object.
    ''' </summary>
    <Category("Global_Category_Input")>
    <DisplayName("Global_EPDM_DefaultValue")>
    <Description("Global_EPDM_Description")>
    <DefaultValue("PDMP")>
    <Required()>
    <Variable(True)>
    Public Property [EPDM] As String = "PDMP"

    ''' <summary>
    ''' Holds the path of the file whose configuration names are read; it is resolved and turned
    ''' into IDs at run time.
    ''' </summary>
    <Category("Global_Category_Input")>
    <DisplayName("FILE_GET_CONFIGURATIONNAMES_FILEPATH_TITLE")>
    <Description("FILE_GET_CONFIGURATIONNAMES_FILEPATH_DESCRIPTION")>
    <DefaultValue("")>
    <Required()>
    <Variable(False)>
    Public Property [Path] As String = String.Empty

    ''' <summary>
    ''' Holds the name of the variable that receives the list of configuration names.
    ''' </summary>
    <Category("Global_Category_Output")>
    <DisplayName("FILE_GET_CONFIGURATIONNAMES_CONFIGURATIONS_TITLE")>
    <Description("FILE_GET_CONFIGURATIONNAMES_CONFIGURATIONS_DESCRIPTION")>
    <Required()>
    <Variable(True)>
    Public Property [Configurations] As String = String.Empty

    ''' <summary>
    ''' Holds the name of the variable that receives True when at least one configuration was found.
    ''' </summary>
    <Category("Global_Category_Output")>
    <DisplayName("FILE_GET_CONFIGURATIONNAMES_HAS_CONFIGURATIONS_TITLE")>
    <Description("FILE_GET_CONFIGURATIONNAMES_HAS_CONFIGURATIONS_DESCRIPTION")>
    <Required()>
    <Variable(True)>
    Public Property [HasConfigurations] As String = String.Empty

    ''' <summary>
    ''' Holds text that is converted with CLng and passed to GetConfigurations; non-numeric text
    ''' makes the conversion throw, and the error is rethrown with only its message.
    ''' </summary>
    <Category("Global_Category_Options")>
    <DisplayName("FILE_GET_CONFIGURATIONNAMES_VERSION_TITLE")>
    <Description("Gibt an welche Konfigurationen welcher Version gezogen werden sollen.")>
    <DefaultValue("0")>
    <Required()>
    <Variable(False)>
    Public Property [Version] As String = "0"
#End Region

    ''' <summary>
    ''' Turns a path into a file ID, reads that file's configuration names for the chosen version,
    ''' and writes both the list and a found flag.
    ''' </summary>
    Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run
        Dim vault As EdmVault5
        Dim lConfigList As IEdmStrLst5
        Dim lConfigPos As IEdmPos5
        Dim file As IEdmFile5
        ' Both FileId and FolderId start at 0 before GetIDsFromPath, but only FileId is read
        ' afterwards.
        Dim FileId As Long = 0
        Dim lstConfig As New List(Of String)

        Try
            'Prüfen ob EPDM definiert wurde
            If Me.EPDM Is Nothing OrElse Me.EPDM.Length = 0 Then Throw New ApplicationException(My.Resources.Language.Global_Msg_EPDMMissing)

            'EPDM Objekt holen
            vault = context.Variable.Get(Me.EPDM)
            If vault Is Nothing Then Throw New ApplicationException(My.Resources.Language.Global_Msg_EPDMObjectError)

            'Datei oder Ordner aus dem Pfade holen
            Dim QueryFile As String = context.Variable.Resolve(Path)
            Dim FolderId As Long = 0
            ' The file lookup below depends on FileId as it stands after this call.
            basFunction.GetIDsFromPath(QueryFile, vault, FileId, FolderId)

            'Die bearbeitete Datei holen
            file = vault.GetObject(EdmObjectType.EdmObject_File, FileId)

            ' A failed lookup is reported with a dedicated message instead of failing on a Nothing
            ' reference in GetConfigurations.
            If file Is Nothing Then Throw New ApplicationException(My.Resources.Language.FILE_GET_CONFIGURATIONNAMES_MESSAGE_FILEID_INVALID)

            Dim lVersion As Long
            ' "0" is the default, and CLng turns it into 0 before the call.
            lVersion = CLng(context.Variable.Resolve(Version))
            lConfigList = file.GetConfigurations(lVersion)
            lConfigPos = lConfigList.GetHeadPosition()

            ' Standard list walk: GetHeadPosition starts the walk, GetNext returns a name and
            ' advances the position, and IsNull ends the loop. An empty list adds nothing.
            Do While Not lConfigPos.IsNull
                Dim lText As String = lConfigList.GetNext(lConfigPos)
                lstConfig.Add(lText)
            Loop

            ' Stores the list object itself, in the order the vault returned the names.
            context.Variable.Set(Configurations, lstConfig)
            ' Derived from the same list, so for names "Default" and "Short" the count is 2 and
            ' the flag is True, while an empty list gives False.
            context.Variable.Set(HasConfigurations, lstConfig.Count > 0)

            ' Releases the references to the vault list objects once their contents have been
            ' copied into lstConfig.
            lConfigPos = Nothing
            lConfigList = Nothing

        Catch ex As Exception
            Throw New ApplicationException(ex.Message)
        End Try

    End Sub
End Class
#End Region
