' Imports material data by running a helper executable next to this assembly, which writes an XML
' file, and then passing that file to XmlUtils.Import together with a datasource, a task id and
' optional metadata alias sets. Run checks its inputs in a fixed order: the datasource variable,
' then the resolved task id, then each alias set. Only after that does it start the helper, and
' the import runs only if the helper ends with exit code 0. Both temporary files are deleted in a
' Finally block whether the import succeeds or fails.
Imports QuateTor.Interfaces
Imports System.IO
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports System.Xml
Imports System.Linq
Imports DPS.FrameWork.Common
Imports QuateTor.Actions.SWOOD.MaterialExportXml


<ActionAttribute("{C240FE87-82A3-4987-AA03-7F0D5D61E8DC}", Name:="MaterialImport", Title:="MaterialImport_Title", Description:="MaterialImport_Description", Category:="Global_Category_Swood", AllowSubAction:=False, Position:=6, UseTimeout:=False)>
Public Class MaterialImport
    Implements QuateTor.Interfaces.IAction

    Private Const ImportHelperName As String = "DPS.Swood.MaterialImporter.exe"

    ''' <summary>
    ''' The empty task id must be set or resolved to a value before Run, or Run throws. The
    ''' datasource defaults to the localized default variable name.
    ''' </summary>
    Public Sub New()
        DpsTaskId = ""
        Datasource = My.Resources.Language.Global_Datasource_DefaultValue
    End Sub

    <PropertyOrder(1),
CategoryOrderAttribute("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.Subcategory1),
DisplayName("Global_DpsTaksId_DisplayName"), Description("Global_DpsTaksId_Export_Description"),
Required(),
QuateTor.Interfaces.VariableAttribute(False)>
    Public Property DpsTaskId() As String

    <PropertyOrder(3),
CategoryOrderAttribute("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.Subcategory1),
DisplayName("Global_MetaDataAlias_DisplayName"),
Description("MaterialExport_MetaDataAlias_Description"),
Editor(GetType(System.ComponentModel.Design.MultilineStringEditor), GetType(System.Drawing.Design.UITypeEditor)),
QuateTor.Interfaces.VariableAttribute(False)>
    Public Property MetaDataAlias() As String

    <PropertyOrder(1),
CategoryOrderAttribute("Global_Category_Datasource", CategoryOrderAttribute.CategoryPosition.Subcategory2),
DisplayName("Global_Datasource_DisplayName"), Description("Global_Datasource_Description"), System.ComponentModel.DefaultValue("Global_Datasource_DefaultValue"),
QuateTor.Interfaces.VariableAttribute(True),
Required()>
    Public Property Datasource As String


    Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run

        Dim datasourceValues As Dictionary(Of String, Object) = Nothing
        If (String.IsNullOrEmpty(Datasource)) Then
            Throw new ApplicationException(My.Resources.Language.Global_Msg_NoVariableForDatasource)
        End If

        Try
            ' Any failure in this block is reported with the same datasource message, including a
            ' variable that is not a Dictionary(Of String, Object) and the explicit throw below.
            datasourceValues = CType(context.Variable.Get(Datasource), Dictionary(Of String, Object))
            If (datasourceValues Is Nothing OrElse Not SqlUtil.CheckDatasource(datasourceValues)) Then
                Throw new ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoDatasourceInVariable, Datasource))
            End If
        Catch ex As Exception
            Throw new ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoDatasourceInVariable, Datasource))
        End Try

        Dim resolvedTaskId As String
        ' The task id may contain variable references; it is checked only after they are resolved.
        resolvedTaskId = context.Variable.Resolve(Me.DpsTaskId)

        If (String.IsNullOrEmpty(resolvedTaskId)) Then
            Throw New ApplicationException(My.Resources.Language.Global_Msg_NoDpsTaksId)
        End If

        ' load metadatas from AliasSet
        ' dictionary for meta datas alias prperty & aliasset
        Dim swoodMetaDataSets As Dictionary(Of String, AliasSetsUtil.AliasSet) = Nothing
        If (Not String.IsNullOrEmpty(MetaDataAlias)) Then
            ' Names are matched case-insensitively, so two lines that differ only in case make Add
            ' throw. Blank lines split into empty names, and these are also passed to GetAliasSet.
            swoodMetaDataSets = New Dictionary(Of String, AliasSetsUtil.AliasSet)(StringComparer.OrdinalIgnoreCase)
            For Each alias1 As String In Split(Me.MetaDataAlias, vbNewLine)
                Dim aliasSet As AliasSetsUtil.AliasSet = Nothing
                ' Only AliasSetNotFound stops the action. For any other result, whatever aliasSet
                ' holds is stored under the name.
                If (AliasSetsUtil.GetAliasSet(context, true, alias1, aliasSet) = AliasSetsUtil.Result.AliasSetNotFound) Then
                    Throw New ApplicationException(String.Format(My.Resources.Language.SwoodXmlImport_Msg_AliasSetNameNotFoundForNodesAliassets, alias1))
                End If
                swoodMetaDataSets.Add(alias1, aliasSet)
            Next

        End If

        ' GetTempFileName creates an empty file and returns its full path. Because that path is
        ' rooted, Path.Combine returns it unchanged, so xmlFile is the same path with ".xml"
        ' added.
        Dim tmpFile As String = Path.GetTempFileName()
        Dim xmlFile As String = IO.Path.Combine(System.IO.Path.GetTempPath(), tmpFile + ".xml")
        Try

        Dim binaryFolderPath As String = Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location)
        Dim materialHelperPath As String
        materialHelperPath = String.Empty
        ' The helper is expected in a "Swood" subfolder of the folder that holds this assembly.
        materialHelperPath = Path.Combine(binaryFolderPath, "Swood", ImportHelperName)
        ' When the helper is absent no XML is written, so the action stops before the import.
        If File.Exists(materialHelperPath) Then
            context.Log(IRunContext.LogLevel.Debug, String.Format("Write material data into exe with SWOOD with {0}", ImportHelperName))

            Dim proc As Process
            proc = New Process
            Dim processInfo As ProcessStartInfo
            ' The helper receives the quoted XML path and then the literal argument 1.
            processInfo = New ProcessStartInfo(materialHelperPath, """" & xmlFile & """ " & 1)
            processInfo.WindowStyle = ProcessWindowStyle.Hidden
            proc.StartInfo = processInfo
            Try
                proc.Start()
                ' Waits at most 60000 ms (60 s). A timeout or a nonzero exit code stops the
                ' action before the info message.
                MaterialExport.WaitForImportHelper(proc)
                If proc.ExitCode <> 0 Then
                    Throw New ApplicationException(String.Format("{0} exited with code {1}", ImportHelperName, proc.ExitCode))
                End If
            Finally
                ' Disposing releases the process handle; it does not stop the helper.
                proc.Dispose()
            End Try

            context.Log(IRunContext.LogLevel.Info, My.Resources.Language.MaterialExport_SuccessMessage)
        Else
            Throw New ApplicationException(String.Format(My.Resources.Language.MaterialExport_Msg_ExeNotFound, materialHelperPath))
        End If

        context.Log(IRunContext.LogLevel.Debug, "Write XML data to tempDB")
        Dim utils As XmlUtils
        utils = New XmlUtils()
        ' swoodMetaDataSets is still Nothing when MetaDataAlias is empty.
        XmlUtils.Import(datasourceValues, resolvedTaskId, context, xmlFile, swoodMetaDataSets)
        Finally
            ' File.Delete does not throw when the file is absent, so this cleanup also works when
            ' the helper was never started.
            File.Delete(xmlFile)
            File.Delete(tmpFile)
        End Try

    End Sub

End Class
