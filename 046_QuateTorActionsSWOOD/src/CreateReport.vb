' Generates a SWOOD report into an export folder through the SWOOD API, using a SolidWorks
' instance read from a run variable. Run resolves and prepares the folder, clearing any existing
' contents, and can ask the user to confirm first. It requires at least one of two add-ins to be
' active and unloads the CAM add-in when CNC programs are not wanted. It then calls Reporting,
' writes a result code to the Feedback variable, and reloads the CAM add-in afterwards if it was
' unloaded.
Imports DPS.FrameWork.Common.General
Imports DPS.FrameWork.SolidWorks
Imports EFICAD.SWOOD.Interop.API
Imports Interfaces = QuateTor.Interfaces
Imports SolidWorks.Interop.sldworks
Imports QuateTor.Actions.SWOOD.My.Resources
Imports System.ComponentModel
Imports System.IO

<Interfaces.Action("{31707335-0981-45AA-BFDA-F6E5B2F6717D}", Name:="CreateReport", Title:="CreateReport_Title", Description:="CreateReport_Description", Category:="Global_Category_Swood", Position:=1, UseTimeout:=True)>
Public Class CreateReport
    Implements Interfaces.IAction

    ''' <summary>
    ''' The steps must run in this order: the folder is prepared before the add-in check, and the
    ''' CAM add-in is unloaded before Reporting runs so the report reflects the CncPrograms choice.
    ''' </summary>
    Public Sub Run(context As Interfaces.IRunContext, options As Interfaces.IRunOptions) Implements Interfaces.IAction.Run
        '--- SolidWorks
        Dim swApp As SldWorks = CType(context.Variable.Get(Me.SolidWorks), SldWorks)
        ' Feedback is set to 0 before any check, so a run that throws or is cancelled leaves 0 in
        ' that variable.
        If Not String.IsNullOrEmpty(Me.Feedback) Then context.Variable.Set(Me.Feedback, 0)
        If swApp Is Nothing Then Throw New ApplicationException(String.Format(Global_Msg_NoSolidWorksInVariable, Me.SolidWorks))

        '--- ExportPath
        Dim _exportPath As String = context.PathCompletion(context.Variable.Resolve(Me.ExportPath))
        ' An empty ExportPath property and a property that resolves to an empty path raise
        ' different messages; the resolve call above runs before either check.
        If String.IsNullOrEmpty(Me.ExportPath) Then Throw New ApplicationException(CreateReport_Msg_ExportPathMustBeSubmitted)
        If String.IsNullOrEmpty(_exportPath) Then Throw New ApplicationException(CreateReport_Msg_NoExportPathInVariable)
        context.Log(Interfaces.IRunContext.LogLevel.Info, String.Format("{0}: {1} = {2}", CreateReport_Title, NameOf(ExportPath), _exportPath))

        '--- Überprüfen, ob die Zielverzeichnisse vorhanden ist und löschen, wenn sie schon existiert.
        Dim _existFilesInDestinationPath As Boolean = False
        If Not Directory.Exists(_exportPath) Then
            Directory.CreateDirectory(_exportPath)
        Else
            ' Any entry, file or subfolder, counts as existing content and triggers the delete
            ' further down.
            _existFilesInDestinationPath = Directory.EnumerateFileSystemEntries(_exportPath).Any
        End If


        '--- Ziel-Verzeichnis überschreiben?
        Dim _msgBoxResult As MsgBoxResult = MsgBoxResult.Ok
        ' With UserInteraction False the result stays Ok, so an existing folder is cleared without
        ' asking.
        If Me.UserInteraction = True Then
            If _existFilesInDestinationPath = True Then
                ' Cancel exits at once and leaves Feedback at 0; in the new-folder case the
                ' directory created above remains.
                _msgBoxResult = MsgBox(CreateReport_UserInteraction_Msg_DeleteAndCreate, vbOKCancel + vbQuestion, CreateReport_Title)
            Else
                _msgBoxResult = MsgBox(CreateReport_UserInteraction_Msg_CreateReport, vbOKCancel + vbQuestion, CreateReport_Title)
            End If
        End If

        '--- Cancel
        If _msgBoxResult = MsgBoxResult.Cancel Then Exit Sub

        '--- Delete and create
        If _existFilesInDestinationPath = True Then
            ' The recursive delete removes the folder itself, so it has to be recreated.
            Directory.Delete(_exportPath, True)
            '--- neues Zielverzeichnis erstellen
            Directory.CreateDirectory(_exportPath)
        End If
        '--- Prüffung, ob das Feature mold aktiv ist.
        Dim _isEFIBOISSWCADAddInActive As Boolean = False
        ' The add-in state is only queried when a DLL path for it is found; otherwise it counts as
        ' inactive.
        If Addin.GetPathToAddinDll("EFIBOISSWCAD.EFIBOISSWCADAddIn") <> Nothing Then
            _isEFIBOISSWCADAddInActive = Addin.IsAddinActive("EFIBOISSWCAD.EFIBOISSWCADAddIn", swApp)
        End If

        Dim _swoodCamAddinFile As String = Addin.GetPathToAddinDll("EFICAD.SWOODCAMUI.SWOODCAMAddIn")
        Dim _isAddInActive As Boolean = False
        If _swoodCamAddinFile <> Nothing Then
            _isAddInActive = Addin.IsAddinActive("EFICAD.SWOODCAMUI.SWOODCAMAddIn", swApp)
        End If

        '--- SWOODCAM kann nicht geladen werden
        If _isEFIBOISSWCADAddInActive = False AndAlso _isAddInActive = False Then Throw New ApplicationException(CreateReport_Msg_NoActiveSwoodAddin)


        '--- Bedingung abfragen
        Dim _alreadyAddin As Boolean = False

        '--- Wenn nur die Zeichnungen in das Ziel kopiert werden soll, kann ohne die Module ausgegeben werden.
        If Me.CncPrograms = False Then
            '--- Hat die Variable den Wert FALSE und das Modul CAM ist aktiv, dann muss es deaktiviert werden.
            If _isAddInActive = True Then
                ' Marks that CAM was loaded and is being unloaded, so the Finally block knows to
                ' reload it.
                _alreadyAddin = True
                '--- Deaktivieren von SWOODCAM
                If swApp.UnloadAddIn(_swoodCamAddinFile) Then context.Log(Interfaces.IRunContext.LogLevel.Error, CreateReport_Msg_CantDeactivateSwoodCam)
            End If
        End If


        Dim _loadAddinError As Addin.LoadAddinError = Nothing
        Dim swoodAPI As Object = Nothing
        '--- create object
        Try
            ' A failure on this first construction is swallowed and construction is tried again
            ' inside the protected block.
            swoodAPI = New CSWOODAPIMgr()
        Catch ex As Exception
        End Try
        Try
            ' If the second construction also fails, its exception escapes through this Try, so
            ' the Finally block still reloads the CAM add-in.
            If swoodAPI Is Nothing Then _
                swoodAPI = New CSWOODAPIMgr()

            '--- Die folgenden Zeile sind ein Workaround und dürfen nach der Fertigstellung von Quatetor nicht geändert werden!!!!
            'Ausgabe der Programme auf das entsprechende Speichermedium.
            '***********************************NICHT ÄNDERN***********************************
            Dim _result = swoodAPI.Reporting(swApp, _exportPath)
            '***********************************NICHT ÄNDERN***********************************

            Dim _intResult As Integer
            ' CInt throws if the returned object cannot be converted, which also passes through
            ' the Finally block.
            _intResult = CInt(_result)

            ' Code 2 only when CncPrograms is True and CAM is active; otherwise 1. Example:
            ' CncPrograms True, CAM inactive, the other add-in active gives 1.
            Dim _reportingResult As Integer = 1

            '---Falls nur die Zeichnung ausgegeben wird, wird anstatt true -1 als Rückgabe ausgegeben. 
            If Me.CncPrograms = True Then
                If _isAddInActive Then _reportingResult = 2
            End If

            '--- Rückgabe des Feedback Rückgabewertes an Quatetor.
            If Not (String.IsNullOrEmpty(Me.Feedback)) AndAlso _intResult <> 0 Then
                ' A zero result from Reporting writes nothing here, so Feedback keeps the 0 set at
                ' the start.
                context.Variable.Set(Me.Feedback, _reportingResult)
            End If

        Catch ex As Exception
            Throw ex
        Finally
            '--- Erneutes Aktivieren des Add-In => Wenn es vorher schon deaktiviert war.
            Try
                ' Reload errors are swallowed so they cannot replace an exception already raised
                ' by the reporting step.
                If _alreadyAddin Then Addin.GetAddin("EFICAD.SWOODCAMUI.SWOODCAMAddIn", swApp, _loadAddinError)
            Catch

            End Try
        End Try

    End Sub

    ''' <summary>
    ''' Name of the run variable holding the SldWorks object; Run throws if that variable yields
    ''' Nothing.
    ''' </summary>
    <Interfaces.PropertyOrder(1)>
    <Interfaces.Required>
    <Interfaces.Variable(True), DisplayName(NameOf(Global_SolidWorks_DisplayName)), Description("Global_Str_VariableForSolidWorks"), DefaultValue("SOLIDWORKS")>
    <Interfaces.CategoryOrder("Global_Category_Input", Interfaces.CategoryOrderAttribute.CategoryPosition.Input)>
    Public Property SolidWorks As String = "SOLIDWORKS"

    ''' <summary>
    ''' When True, a confirmation box is shown before the folder is created or cleared.
    ''' </summary>
    <Interfaces.PropertyOrder(1)>
    <DisplayName(NameOf(CreateReport_UserInteraction_DisplayName)), Description(NameOf(CreateReport_UserInteraction_Description))>
    <Interfaces.CategoryOrder("Global_Category_Options", Interfaces.CategoryOrderAttribute.CategoryPosition.Options)>
    Public Property UserInteraction As Boolean = True

    ''' <summary>
    ''' When False, the CAM add-in is unloaded for the duration of the report.
    ''' </summary>
    <Interfaces.PropertyOrder(2)>
    <DisplayName(NameOf(CreateReport_CncPrograms_DisplayName)), Description(NameOf(CreateReport_CncPrograms_Description))>
    <Interfaces.CategoryOrder("Global_Category_Options", Interfaces.CategoryOrderAttribute.CategoryPosition.Options)>
    Public Property CncPrograms As Boolean = True

    ''' <summary>
    ''' Unlike the other inputs, this text is passed through context.Variable.Resolve and
    ''' PathCompletion before it is used as the folder path.
    ''' </summary>
    <Interfaces.PropertyOrder(1)>
    <Interfaces.Required>
    <Interfaces.Variable(False)>
    <DisplayName(NameOf(CreateReport_ExportPath_DisplayName)), Description(NameOf(CreateReport_ExportPath_Description))>
    <Interfaces.CategoryOrder("Global_Category_Output", Interfaces.CategoryOrderAttribute.CategoryPosition.Output)>
    Public Property ExportPath As String

    ''' <summary>
    ''' Name of the variable that receives 0, 1 or 2; when it is empty, no result is written.
    ''' </summary>
    <Interfaces.PropertyOrder(2)>
    <Interfaces.Variable(True)>
    <DisplayName(NameOf(CreateReport_Feedback_DisplayName)), Description(NameOf(CreateReport_Feedback_Description))>
    <Interfaces.CategoryOrder("Global_Category_Output", Interfaces.CategoryOrderAttribute.CategoryPosition.Output)>
    Public Property Feedback As String

End Class
