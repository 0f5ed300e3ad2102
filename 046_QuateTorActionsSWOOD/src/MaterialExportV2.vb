' Exports the tabular data held in a run variable to a temporary XML file, then passes that file
' to an external importer executable and checks its result. Run first validates the datasource
' variable, the resolved task id and any alias sets, and only then writes files. The XML path, the
' optional alias-set map and the encoding all go to XmlUtils.Export. The importer's location is
' fixed relative to this assembly, and the wait and timeout are delegated to
' MaterialExport.WaitForImportHelper. Both temporary files are removed whatever the outcome.
Imports System.ComponentModel
Imports System.Text
Imports QuateTor.Interfaces

<Action("{907F818D-4FA3-4078-A606-EEDF07744CF3}", Title:="MaterialExport_Title", Description:="MaterialExport_Description", Name:="MaterialExport_V2",
               Category:="Global_Category_Swood", Position:=5, AllowSubAction:=False, UseTimeout:=False)>
<Obsolete("Use MaterialExport (first version) instead. Fehlentwicklung durch Missverständnis.")>
Public Class MaterialExportV2
    Implements IAction
    Private Const CImportHelperName As String = "DPS.Swood.MaterialImporter.exe"

    <CategoryOrder("Global_Category_Input", 1)>
    <DisplayName("Global_DpsTaksId_DisplayName")>
    <Description("Global_DpsTaksId_Export_Description")>
    <PropertyOrder(1)> <Required> <Variable(False)>
    Public Property DpsTaskId As String = ""

    <CategoryOrder("Global_Category_Input", 1)>
    <DisplayName("Global_MetaDataAlias_DisplayName")>
    <Description("MaterialExport_MetaDataAlias_Description")>
    <PropertyOrder(3)> <Editor(GetType(System.ComponentModel.Design.MultilineStringEditor), GetType(System.Drawing.Design.UITypeEditor)), Variable(False)>
    Public Property MetaDataAlias As String

    <CategoryOrder("Global_Category_Datasource", 2)>
    <DisplayName("Global_Datasource_DisplayName")> <Description("Global_Datasource_Description")>
    <DefaultValue("Global_Datasource_DefaultValue")>
    <PropertyOrder(1)> <Variable(True)> <Required>
    Public Property Datasource As String = My.Resources.Language.Global_Datasource_DefaultValue

    Public Sub Run(ByVal context As IRunContext, ByVal options As IRunOptions) Implements IAction.Run
        Dim data As Dictionary(Of String, Object) = Nothing

        If String.IsNullOrEmpty(Datasource) Then
            Throw New ApplicationException(My.Resources.Language.Global_Msg_NoVariableForDatasource)
        End If

        ' Any failure while reading or checking the variable, including the exception thrown
        ' inside this block, ends up as the same "no datasource in variable" message.
        Try
            data = CType(context.Variable.[Get](Datasource), Dictionary(Of String, Object))
            If data Is Nothing OrElse Not SqlUtil.CheckDatasource(data) Then
                Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoDatasourceInVariable, Datasource))
            End If
        Catch ex As Exception
            Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoDatasourceInVariable, Datasource))
        End Try

        Dim resolvedTaskId As String = context.Variable.Resolve(DpsTaskId)
        If String.IsNullOrEmpty(resolvedTaskId) Then
            Throw New ApplicationException(My.Resources.Language.Global_Msg_NoDpsTaksId)
        End If


        ' Stays Nothing when no alias names are configured, and Export then receives Nothing
        ' instead of an empty map.
        Dim aliassets As Dictionary(Of String, AliasSetsUtil.AliasSet) = Nothing
        If Not String.IsNullOrEmpty(Me.MetaDataAlias) Then
            aliassets = New Dictionary(Of String, AliasSetsUtil.AliasSet)(StringComparer.OrdinalIgnoreCase)
            ' Each line of MetaDataAlias is one alias-set name. Only the AliasSetNotFound result
            ' aborts the run. A name repeated on another line, ignoring case, makes Add throw
            ' because the dictionary already has that key.
            For Each aliasAtAlliasset As String In Split(Me.MetaDataAlias, vbNewLine)
                Dim aliasset As AliasSetsUtil.AliasSet = Nothing
                If AliasSetsUtil.GetAliasSet(context, True, aliasAtAlliasset, aliasset) = AliasSetsUtil.Result.AliasSetNotFound Then Throw New ApplicationException(String.Format(My.Resources.Language.SwoodXmlImport_Msg_AliasSetNameNotFoundForNodesAliassets, aliasAtAlliasset))

                aliassets.Add(aliasAtAlliasset, aliasset)
            Next
        End If

        ' GetTempFileName creates an empty file and returns its full path. Combine returns the
        ' second part unchanged when it is rooted, so for "C:\T\tmp1.tmp" the XML goes to
        ' "C:\T\tmp1.tmp.xml".
        Dim tempFile = IO.Path.GetTempFileName()
        Dim xmlFile = IO.Path.Combine(IO.Path.GetTempPath(), tempFile & ".xml")
        Try

        context.Log(IRunContext.LogLevel.Info, "Write data from tempDB to XML")
        Dim xmlHelper = New XmlUtils
        XmlUtils.Export(data, resolvedTaskId, context, xmlFile, "1.0", New UTF8Encoding(False), aliassets)

        ' The importer must sit in a SWOOD subfolder next to this assembly, for example "<assembly
        ' dir>\SWOOD\DPS.Swood.MaterialImporter.exe".
        Dim ExportHelperPath = IO.Path.Combine(IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location), "SWOOD", CImportHelperName)
        If IO.File.Exists(ExportHelperPath) Then
            context.Log(IRunContext.LogLevel.Info, $"Write XML data into SWOOD with {CImportHelperName}")

            Using swoodHelper As New Process
            ' The XML path is quoted so that paths containing spaces reach the importer as one
            ' argument, followed by the literal argument "0".
            Dim swoodHelperInfo = New ProcessStartInfo(ExportHelperPath, """" & xmlFile & """ " & "0")
            With swoodHelperInfo
                .WindowStyle = ProcessWindowStyle.Hidden
                ' Redirecting output requires UseShellExecute to be False, which is set below.
                .RedirectStandardOutput = True
                .CreateNoWindow = True
                .UseShellExecute = False
            End With

            swoodHelper.StartInfo = swoodHelperInfo

            swoodHelper.Start()
            ' Output is read in the background while waiting at most 60 000 ms; the importer is
            ' stopped when the wait runs out.
            Dim outputTask = swoodHelper.StandardOutput.ReadToEndAsync()
            MaterialExport.WaitForImportHelper(swoodHelper)

            ' Result blocks until the importer's output stream is closed.
            Dim output As String = outputTask.Result
            ' Any output is logged as an error; success is logged only for exit code 0.
            If Not String.IsNullOrEmpty(output) Then context.Log(IRunContext.LogLevel.Error, output)
            If swoodHelper.ExitCode <> 0 Then Throw New ApplicationException($"{CImportHelperName} exited with code {swoodHelper.ExitCode}")

            context.Log(IRunContext.LogLevel.Success, My.Resources.Language.MaterialExport_SuccessMessage)
            End Using
        Else
            Throw New ApplicationException(String.Format(My.Resources.Language.MaterialExport_Msg_ExeNotFound, ExportHelperPath))
        End If
        Finally
            ' File.Delete does not throw for a missing file, so this cleanup also runs safely when
            ' the export failed before the XML existed.
            IO.File.Delete(xmlFile)
            IO.File.Delete(tempFile)
        End Try

    End Sub

End Class
