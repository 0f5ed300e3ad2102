' Exports the metadata rows of one task as XML files, one file per row. Run first resolves and
' checks the task id, the data source, the output directory and the file-name column, then gets an
' alias set from either the alias list or the alias sets. It reads every MetaData row whose GUID
' equals the task id. Each row fills a new component object, which gets its direction and object
' data plus extra properties and links from alias names that are not component properties. The
' object is saved under the row's file-name value. Rows without a file name are skipped with a
' warning and make the run fail once all other rows are saved.
Imports System.ComponentModel
Imports QuateTor.Actions.Import_Export.eEvolution
Imports QuateTor.Actions.Import_Export.ABAS.Part
Imports QuateTor.Interfaces

<[Action]("{88047D4E-4430-4B0A-B4C2-A57C81CC92EC}",
          Name:="AbasPartExport",
          Title:="AbasPartExport_Title",
          Description:="AbasPartExport_Description",
          Category:="Global_Category_XmlExport",
          Position:=8,
          AllowSubAction:=False,
          UseTimeout:=False)>
Public Class AbasPartExport
    Implements IAction

    ''' <summary>
    ''' Default for MetaDataAlias, with one alias name per CRLF-separated line. Only the first line
    ''' is reused elsewhere, in the alias-set-not-found message.
    ''' </summary>
    Private Const CMetaDataAliasList As String = "Target" & vbCrLf & _
                                                 "ObjectType" & vbCrLf & _
                                                 "ErpId" & vbCrLf & _
                                                 "SolidWorksMasterId" & vbCrLf & _
                                                 "SolidWorksPersistableMasterId" & vbCrLf & _
                                                 "MappingName" & vbCrLf & _
                                                 "nummer" & vbCrLf & _
                                                 "such" & vbCrLf & _
                                                 "pdmguid" & vbCrLf & _
                                                 "name" & vbCrLf & _
                                                 "ywgrp" & vbCrLf & _
                                                 "index" & vbCrLf & _
                                                 "name2" & vbCrLf & _
                                                 "bem" & vbCrLf & _
                                                 "wstoff" & vbCrLf & _
                                                 "Zeichnung_Norm" & vbCrLf & _
                                                 "yabmessung" & vbCrLf & _
                                                 "ynorm" & vbCrLf & _
                                                 "gewicht" & vbCrLf & _
                                                 "Lagereinheit" & vbCrLf & _
                                                 "PdmCode" & vbCrLf & _
                                                 "LMU" & vbCrLf & _
                                                 "LMU_Factor" & vbCrLf & _
                                                 "WMU" & vbCrLf & _
                                                 "WMU_Factor" & vbCrLf & _
                                                 "Status" & vbCrLf & _
                                                 "Link_Artikel" & vbCrLf & _
                                                 "Link_PDF"

    ''' <summary>
    ''' Resolved through the context variables at run time. The resolved value is the GUID that
    ''' selects the MetaData rows, and an empty result stops the run.
    ''' </summary>
    <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.Second)>
    <DisplayName("Global_DpsTaskId_DisplayName")>
    <Description("Global_DpsTaskId_Description")>
    <PropertyOrder(1)>
    <[Variable](False)>
    <Required()>
    Public Property DpsTaskId As String = ""

    ''' <summary>
    ''' Passed unchanged to AliasSetsUtil.GetAliasSet together with MetaDataAlias, which decides
    ''' where the alias set comes from.
    ''' </summary>
    <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.Second)>
    <DisplayName("Global_UseAliasSets_DisplayName")>
    <Description("Global_UseAliasSets_Description")>
    <PropertyOrder(2)>
    Public Property UseAliasSets As Boolean = False

    <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.Second)>
    <DisplayName("Global_MetaDataAlias_DisplayName")>
    <Description("Global_MetaDataAlias_Description")>
    <Editor(GetType(System.ComponentModel.Design.MultilineStringEditor), GetType(System.Drawing.Design.UITypeEditor))>
    <PropertyOrder(3)>
    <[Variable](False)>
    Public Property MetaDataAlias As String = CMetaDataAliasList

    ''' <summary>
    ''' Holds a column name, not a file name. After resolution it must be a column of the MetaData
    ''' result, and each row's value in that column becomes that row's output file name.
    ''' </summary>
    <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.Second)>
    <DisplayName("AbasExport_Filename_DisplayName")>
    <Description("AbasExport_Filename_Description")>
    <PropertyOrder(5)>
    <[Variable](False)>
    <Required()>
    Public Property Filename As String = String.Empty

    ''' <summary>
    ''' Name of a context variable, not the connection itself. Run expects that variable to hold a
    ''' Dictionary(Of String, Object) that passes SqlUtil.CheckDatasource.
    ''' </summary>
    <CategoryOrder("Global_Category_Datasource", CategoryOrderAttribute.CategoryPosition.Last)>
    <DisplayName("Global_Datasource_DisplayName")>
    <Description("Global_Datasource_Description")>
    <DefaultValue("Global_Datasource_DefaultValue")>
    <PropertyOrder(1)>
    <[Variable](True)>
    <Required()>
    Public Property Datasource As String = My.Resources.Language.Global_Datasource_DefaultValue

    ''' <summary>
    ''' Resolved directory that each row's file name is combined with.
    ''' </summary>
    <CategoryOrder("Global_Category_FileOutput", CategoryOrderAttribute.CategoryPosition.First)>
    <DisplayName("Global_XmlDirectory_DisplayName")>
    <Description("Global_XmlDirectory_Description")>
    <PropertyOrder(1)>
    <Required()>
    <[Variable](False)>
    Public Property XmlDirectory As String = ""

    ''' <summary>
    ''' The four input checks sit before the Try, so their exceptions reach the caller without the
    ''' Global_Msg_Error wrapping used further down.
    ''' </summary>
    Public Sub Run(ByVal context As IRunContext, ByVal options As IRunOptions) Implements IAction.Run

        Dim dpsTaskId = context.Variable.Resolve(Me.DpsTaskId)
        If String.IsNullOrEmpty(dpsTaskId) Then
            Throw New ApplicationException(My.Resources.Language.Global_Msg_NoDpsTaskId)
        End If

        ' The variable must hold a Dictionary(Of String, Object). A missing variable gives
        ' Nothing, which is rejected on the next line.
        Dim datasource = CType(context.Variable.Get(Me.Datasource), Dictionary(Of System.String, System.Object))
        If datasource Is Nothing OrElse Not SqlUtil.CheckDatasource(datasource) Then
            Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoDatasourceInVariable, Me.Datasource))
        End If
        Dim xmlDir As String = context.Variable.Resolve(Me.XmlDirectory)
        If String.IsNullOrEmpty(xmlDir) Then
            Throw New ApplicationException(My.Resources.Language.Global_Msg_XmlDirNotDefinied)
        End If

        ' Check Filename
        Dim filenameattribute = context.Variable.Resolve(Me.Filename)
        If String.IsNullOrEmpty(filenameattribute) Then
            Throw New ApplicationException(My.Resources.Language.AbasExport_Msg_MissingAttributeForFilename)
        End If

        ' Every exception raised inside this block is rethrown below as a new ApplicationException
        ' carrying only ex.Message, including the ones thrown here on purpose.
        Try
            Dim sqlutil As New SqlUtil(datasource)

            ' Prüfe ob AliasSets oder Metadata als Quelle verwendet wird.
            Dim aliasSet As AliasSetsUtil.AliasSet = Nothing
            ' The loop below reads aliasSet.Names and aliasSet.Attribute, so it relies on this
            ' call filling aliasSet whenever the result is not one of the three failures handled
            ' next.
            Dim resultaliasset = AliasSetsUtil.GetAliasSet(context, Me.UseAliasSets, Me.MetaDataAlias, aliasSet)

            ' Any other result, including success, falls through and the export continues.
            Select Case resultaliasset
                Case AliasSetsUtil.Result.NoAliasSet
                    Throw New ApplicationException(My.Resources.Language.Global_Msg_NoAliasSets)
                Case AliasSetsUtil.Result.NoAlias
                    Throw New ApplicationException(My.Resources.Language.Global_Msg_AliasSetNotFoundForMetaData)
                Case AliasSetsUtil.Result.AliasSetNotFound
                    ' The message shows the first line of MetaDataAlias, which is "Target" with
                    ' the default list.
                    Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_AliasSetNameNotFoundForMetaData, Split(Me.MetaDataAlias, vbCrLf)(0)))
            End Select

            ' Abas werden aktuell nur auf Partlevel betrieben. Deswegen wird hier ein SQL fest eingestellt. 
            Dim dataTable As DataTable = sqlutil.Read(String.Format("SELECT * FROM MetaData WHERE {0}='{1}'", "GUID", dpsTaskId.Replace("'", "''")), False)
            ' No matching rows is not an error. The run logs at Info level and returns without
            ' writing any file.
            If dataTable.Rows.Count = 0 Then
                context.Log(IRunContext.LogLevel.Info, My.Resources.Language.Global_Msg_NoData)
                Exit Sub
            End If

            ' Checked once against the result columns, so a misspelled column stops the run before
            ' any file is written.
            If Not dataTable.Columns.Contains(filenameattribute) Then
                Throw New ApplicationException(String.Format(My.Resources.Language.AbasExport_Msg_ColumnForFileNameNotExistsInMetaData, filenameattribute))
            End If

            ' Set instead of throwing at once, so the rows that do have a file name are still
            ' saved before the run fails.
            Dim exportStatusFailure As Boolean = False

            ' Für jeden gefundenen Datensatz wird festgestellt ob Parts oder Assemblies aufgrund ihres ObjectTypes angelegt werden sollen.
            For Each row As DataRow In dataTable.Rows

                ' Initialisiere eine Komponente 
                Dim solidComponent As New SolidWorks()

                ' Füge Direction hinzu.
                basFunction.FillElementFromDataRow(solidComponent.Direction, row, aliasSet, Nothing, Nothing, False)

                ' Füge Object Attribute hinzu, jedoch ohne Owner und ohne Property.
                basFunction.FillElementFromDataRow(solidComponent.Object, row, aliasSet, Nothing, Nothing, False)

                ' Füge Properties der Komponente hinzu
                Dim listOfProperties As List(Of String) = basFunction.PropertiesOfClass(GetType(SolidWorks), True)

                ' Designname ist bei SolidWorlks das Tag. Dies kann nicht gesetzt werden und muss übersprungen werden.
                listOfProperties.Remove("Name")

                ' Alias names matching a component property, ignoring case, are left out here.
                ' Because "Name" was removed from that list, an alias called Name is exported as
                ' an ordinary property.
                For Each attribute In aliasSet.Names

                    ' Alle Attribute welche nicht als Properties hinterlegt sind, werden als Property übergeben.
                    If Not listOfProperties.Contains(attribute, StringComparer.OrdinalIgnoreCase) Then
                        ' Das Attribute gibt den Namen des Felds in der Datenbank.
                        Dim field = aliasSet.Attribute(attribute)

                        ' An alias whose column is missing from the query result is skipped
                        ' without a message.
                        If dataTable.Columns.Contains(field) Then
                            ' A DBNull cell turns into an empty string here, so null columns still
                            ' produce a property or link with an empty value.
                            Dim fieldValue = row.Item(field).ToString()
                            ' Bei den Links ist es notwendig, einen Link als Element zu bearbeiten. Ansonsten ist der Inhafbetrieb identisch.
                            Select Case attribute.ToLower()
                                ' Both sides are lower-cased, so an alias written as LINK_PDF also
                                ' takes the link branch.
                                Case "Link_Artikel".ToLower(), "Link_PDF".ToLower()
                                    ' Example: alias Link_PDF with cell value "x.pdf" adds a link
                                    ' with Name "PDF", Type "DocumentDownload" and Value "x.pdf".
                                    ' Link_Artikel gives Name "Artikel" and Type "Item".
                                    Dim link = New Link

                                    Select Case attribute.ToLower()
                                        Case "Link_Artikel".ToLower()
                                            link.Name = "Artikel"
                                            link.Type = "Item"
                                        Case "Link_PDF".ToLower()
                                            link.Name = "PDF"
                                            link.Type = "DocumentDownload"
                                    End Select
                                    link.Value = fieldValue
                                    solidComponent.Object.Link.Add(link)
                                Case Else
                                    ' The property is named after the alias, not after the
                                    ' database column it reads from.
                                    Dim prop As New [Property]() With {
                                        .Name = attribute,
                                        .Value = fieldValue,
                                        .Format = "String"
                                    }

                                    ' Attribute welche Zahlen benötigen können wir an dieser Stelle gesondert je nach Namen behandeln, statt am string zu erraten.
                                    Select Case attribute.ToLower
                                        ' Only these two aliases are flagged as numeric. The value
                                        ' itself stays the cell's text, and every other alias is
                                        ' exported as String.
                                        Case "LMU_Factor".ToLower(), "WMU_Factor".ToLower()
                                            prop.Format = "Double"
                                    End Select

                                    solidComponent.Object.Property.Add(prop)
                            End Select
                        End If
                    End If
                Next

                ' A DBNull cell also yields an empty string and lands in the warning branch.
                Dim filename As String = row.Item(filenameattribute).ToString()
                If String.IsNullOrEmpty(filename) Then
                    exportStatusFailure = True
                    ' The warning reuses the column-missing message even though the column exists
                    ' and only this row's value is empty.
                    context.Log(IRunContext.LogLevel.Warning, String.Format(My.Resources.Language.AbasExport_Msg_ColumnForFileNameNotExistsInMetaData, filenameattribute))
                Else
                    ' No extension is added, so xmlDir "C:\out" with value "4711.xml" gives
                    ' "C:\out\4711.xml". A rooted value replaces xmlDir entirely.
                    Dim xmlFile As String = IO.Path.Combine(xmlDir, filename)
                    ' Speichern des Tasks im Zielordner. Entweder der Inputordner oder ein Arbeitsordner.
                    solidComponent.Save(xmlFile)
                End If
            Next

            ' Thrown only after the loop, so the files of the valid rows already exist when the
            ' run reports the export as incomplete.
            If exportStatusFailure Then
                Throw New ApplicationException(My.Resources.Language.AbasExport_Msg_ExportIncomplete)
            End If

        Catch ex As Exception
            ' The original exception type and stack trace are not kept, only its message inside
            ' Global_Msg_Error.
            Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_Error, ex.Message))
        End Try

    End Sub

End Class
