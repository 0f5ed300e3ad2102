' Runs a SOLIDWORKS Pack and Go on the active document of a SOLIDWORKS instance held in a
' run-context variable. Run checks, in order, that the variable name is set, that the variable
' holds an object that converts to SldWorks, that a document is active and that the resolved
' output path is not empty. It then copies the option properties onto the document's PackAndGo
' object, chooses folder or zip output from the path's extension, saves, and stops at the first
' file whose status is not success. Every failure is raised as an ApplicationException with a
' localized message.
Imports QuateTor.Interfaces
Imports System.ComponentModel
Imports SolidWorks.Interop.swconst

<Action("{15D9B25B-6E3C-476B-94EA-BB1E99FC4B6E}",
        Name:="PackAndGo",
        Title:="PackAndGo_Title",
        Description:="PackAndGo_Description",
        Category:="Beta\SOLIDWORKS",
        Position:=0,
        AllowSubAction:=False,
        UseTimeout:=True)>
Public Class PackAndGo
    Implements IAction

#Region "Input"

#Region "SolidWorks"
    ''' <summary>
    ''' Holds the name of the context variable that should contain the SldWorks object, not the
    ''' object itself. Run passes it to context.Variable.Get and throws if it is empty.
    ''' </summary>
    Private _SolidWorks As String = "SOLIDWORKS"

    <CategoryOrderAttribute("Global_Category_Input", 1)>
    <DisplayName("Global_SolidWorks_DisplayName")>
    <Description("Global_SolidWorks_Description")>
    <DefaultValue("SOLIDWORKS")>
    <PropertyOrder(1)>
    <Variable(True)>
    <RequiredAttribute>
    Public Property SolidWorks As String
        Get
            Return _SolidWorks
        End Get
        Set(value As String)
            _SolidWorks = value
        End Set
    End Property
#End Region ' SolidWorks
#End Region ' Input


#Region "Output"
#Region "SaveDirectoryOrZip"
    ''' <summary>
    ''' Run passes this through context.Variable.Resolve. A result ending in .zip (any case) is
    ''' saved as an archive, anything else as a folder, and an empty result throws.
    ''' </summary>
    Private _SaveDirectoryOrZip As String = ""
    <CategoryOrderAttribute("Global_Category_Output", 2)>
    <DisplayName("PackAndGo_SaveDirectoryOrZip_DisplayName")>
    <Description("PackAndGo_SaveDirectoryOrZip_Description")>
    <PropertyOrder(1)>
    <RequiredAttribute>
    <Variable(False)>
    Public Property SaveDirectoryOrZip As String
        Get
            Return _SaveDirectoryOrZip
        End Get
        Set(value As String)
            _SaveDirectoryOrZip = value
        End Set
    End Property
#End Region

#Region "FlattenToSingleFolder"
    ''' <summary>
    ''' Copied to PackAndGo.FlattenToSingleFolder after the save target has been accepted. The field
    ''' starts True, matching its DefaultValue attribute.
    ''' </summary>
    Private _FlattenToSingleFolder As Boolean = True
    <CategoryOrderAttribute("Global_Category_Options", 3)>
    <DisplayName("PackAndGo_FlattenToSingleFolder_DisplayName")>
    <Description("PackAndGo_FlattenToSingleFolder_Description")>
    <DefaultValue(True)>
    <PropertyOrder(1)>
    Public Property FlattenToSingleFolder As Boolean
        Get
            Return _FlattenToSingleFolder
        End Get
        Set(value As Boolean)
            _FlattenToSingleFolder = value
        End Set
    End Property
#End Region

#Region "IncludeDrawings"
    Private _IncludeDrawings As Boolean = False
    <CategoryOrderAttribute("Global_Category_Options", 3)>
    <DisplayName("PackAndGo_IncludeDrawings_DisplayName")>
    <Description("PackAndGo_IncludeDrawings_Description")>
    <DefaultValue(False)>
    <PropertyOrder(2)>
    Public Property IncludeDrawings As Boolean
        Get
            Return _IncludeDrawings
        End Get
        Set(value As Boolean)
            _IncludeDrawings = value
        End Set
    End Property
#End Region

#Region "IncludeSimulationResults"
    Private _IncludeSimulationResults As Boolean = False
    <CategoryOrderAttribute("Global_Category_Options", 3)>
    <DisplayName("PackAndGo_IncludeSimulationResults_DisplayName")>
    <Description("PackAndGo_IncludeSimulationResults_Description")>
    <DefaultValue(False)>
    <PropertyOrder(3)>
    Public Property IncludeSimulationResults As Boolean
        Get
            Return _IncludeSimulationResults
        End Get
        Set(value As Boolean)
            _IncludeSimulationResults = value
        End Set
    End Property
#End Region

#Region "AddPrefix"
    ''' <summary>
    ''' Prefix and suffix are handed to the PackAndGo object as typed, without variable resolution.
    ''' Both start as empty strings.
    ''' </summary>
    Private _AddPrefix As String = String.Empty

    <CategoryOrderAttribute("Global_Category_Options", 3)>
    <DisplayName("PackAndGo_AddPrefix_DisplayName")>
    <Description("PackAndGo_AddPrefix_Description")>
    <PropertyOrder(5)>
    Public Property AddPrefix As String
        Get
            Return _AddPrefix
        End Get
        Set(value As String)
            _AddPrefix = value
        End Set
    End Property
#End Region

#Region "AddSuffix"
    Private _AddSuffix As String = String.Empty

    <CategoryOrderAttribute("Global_Category_Options", 3)>
    <DisplayName("PackAndGo_AddSuffix_DisplayName")>
    <Description("PackAndGo_AddSuffix_Description")>
    <PropertyOrder(6)>
    Public Property AddSuffix As String
        Get
            Return _AddSuffix
        End Get
        Set(value As String)
            _AddSuffix = value
        End Set
    End Property
#End Region
#End Region

    Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run
        If String.IsNullOrEmpty(SolidWorks) Then
            Throw New ApplicationException(My.Resources.Language.Global_Msg_NoVariableForSolidWorks)
        End If

        ' The variable is read twice. This call only rejects a missing object, while the Try below
        ' reports a failed conversion to SldWorks with a different message.
        If context.Variable.Get(SolidWorks) Is Nothing Then
            Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoRunningSolidWorksInVariable, SolidWorks))
        End If

        Dim swApp As SolidWorks.Interop.sldworks.SldWorks
        Try
            swApp = context.Variable.Get(SolidWorks)
        Catch ex As Exception
            Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoSolidWorksInVariable, SolidWorks))
        End Try

        ' ActiveDoc decides which document is packed. With none open, Run stops before the output
        ' path is resolved.
        Dim swModel As SolidWorks.Interop.sldworks.ModelDoc2 = swApp.ActiveDoc
        If swModel Is Nothing Then
            Throw New ApplicationException(My.Resources.Language.Global_Msg_NoDocumentOpen)
        End If
        Dim directory As String = context.Variable.Resolve(SaveDirectoryOrZip)

        If String.IsNullOrEmpty(directory) Then
            Throw New ApplicationException(My.Resources.Language.PackAndGo_Msg_NoSaveDirectory)
        End If

        Dim swPackAndGo As SolidWorks.Interop.sldworks.PackAndGo = swModel.Extension.GetPackAndGo

        swPackAndGo.IncludeDrawings = IncludeDrawings
        swPackAndGo.IncludeSimulationResults = IncludeSimulationResults
        ' The first argument selects folder output. For example, D:\Out\Pack.ZIP ends with .zip
        ' when case is ignored, so False is passed and an archive is written; D:\Out\Pack passes
        ' True and saves into that folder. A False return aborts before anything is saved.
        If swPackAndGo.SetSaveToName(Not directory.EndsWith(".zip", StringComparison.OrdinalIgnoreCase), directory) = False Then
            Throw New ApplicationException(My.Resources.Language.PackAndGo_Msg_CouldNotOverwritten)
        End If
        swPackAndGo.AddPrefix = AddPrefix
        swPackAndGo.AddSuffix = AddSuffix
        swPackAndGo.FlattenToSingleFolder = FlattenToSingleFolder

        Dim aFileStatus
        ' The result is held untyped, and each element is converted to swPackAndGoSaveStatus_e as
        ' the loop reads it.
        aFileStatus = swModel.Extension.SavePackAndGo(swPackAndGo)

        ' A Nothing result skips the check, so Run ends without error. Otherwise the first
        ' non-success status throws with its numeric value and enum name, and later statuses are
        ' not examined.
        If Not aFileStatus Is Nothing Then
            For Each status As SolidWorks.Interop.swconst.swPackAndGoSaveStatus_e In aFileStatus
                If Not status = swPackAndGoSaveStatus_e.swPackAndGoSave_Success Then
                    Throw New ApplicationException(String.Format(My.Resources.Language.PackAndGo_Msg_ErrorInFile, CInt(status).ToString, status.ToString))
                End If
            Next
        End If

    End Sub
End Class
