' Builds an XML request file from the metadata rows of one task. Run first resolves the task id,
' the datasource dictionary and the output path, then gets an alias set that maps metadata names
' to table columns. It checks that both key names are in the set, reads the MetaData rows whose
' GUID equals the task id, and emits one Material element per row. Any failure inside the Try is
' rethrown as an ApplicationException carrying the inner message.
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Drawing.Design
Imports SpreadsheetGear
Imports QuateTor.Interfaces

<Action(
"{20663E31-5FF7-44C8-92E1-B262CCA270B9}",
Name:="InforPartExport",
Title:="InforPartExport_Title",
Description:="InforPartExport_Description",
Category:="Global_Category_XmlExport",
Position:=10,
AllowSubAction:=False,
UseTimeout:=False
)>
Public Class InforPartExport : Implements IAction

#Region "Parameters"

    ''' <summary>
    ''' Required names are checked before the query, written under Keys, and left out of the generic
    ''' per-name loop so they are not emitted twice.
    ''' </summary>
    Private ReadOnly _metaDataRequired As New List(Of String) From {"Keys.Item", "Keys.PDMItemID"}

#Region "Input"

    ''' <summary>
    ''' Default for MetaDataAlias, one name per line; it starts with the two required key names.
    ''' </summary>
    Private Const CMetaDataAliasList = "Keys.Item" & vbNewLine &
                 "Keys.PDMItemID" & vbNewLine &
                 "AcSatz.DbPart.KTxt" & vbNewLine &
                 "AcSatz.DbPart.Bemerkung" & vbNewLine &
                 "AcSatz.AcPart.ZchNummer" & vbNewLine &
                 "AcSatz.AcPart.ZchIndex" & vbNewLine &
                 "AcSatz.AcPart.Werkstoff" & vbNewLine &
                 "AcSatz.DbPart.MNr" & vbNewLine &
                 "AcSatz.AcPart.WMS.Weight" & vbNewLine &
                 "AcSatz.AcPart.WMS.WeightUnit"

    ''' <summary>
    ''' Resolved through the run variables; the result is used both as the GUID filter and as the
    ''' RequestID text.
    ''' </summary>
    <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.First)>
    <DisplayName("Global_DpsTaskId_DisplayName")>
    <Description("Global_DpsTaskId_Description")>
    <PropertyOrder(1)>
    <VariableAttribute(False)>
    <Required>
    Public Property DpsTaskId As String = ""

    <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.First)>
    <DisplayName("Global_UseAliasSets_DisplayName")>
    <Description("Global_UseAliasSets_Description")>
    <PropertyOrder(2)>
    Public Property UseAliasSets As Boolean = False

    ''' <summary>
    ''' When the named alias set is not found, the error message quotes the first line of this text.
    ''' </summary>
    <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.First)>
    <DisplayName("Global_MetaDataAlias_DisplayName")>
    <Description("Global_MetaDataAlias_Description")>
    <Editor(GetType(MultilineStringEditor), GetType(UITypeEditor))>
    <PropertyOrder(3)>
    <VariableAttribute(False)>
    Public Property MetaDataAlias As String = CMetaDataAliasList

#End Region

#Region "Dataource"

    ''' <summary>
    ''' Names a variable whose value must be a Dictionary(Of String, Object); any other type makes
    ''' the CType in Run throw before the Try, so that error is not wrapped.
    ''' </summary>
    <CategoryOrder("Global_Category_Datasource", CategoryOrderAttribute.CategoryPosition.Second)>
    <DisplayName("Global_Datasource_DisplayName")>
    <Description("Global_Datasource_Description")>
    <DefaultValue("Global_Datasource_DefaultValue")>
    <PropertyOrder(1)>
    <VariableAttribute(True)>
    <Required>
    Public Property Datasource As String = My.Resources.Language.Global_Datasource_DefaultValue

#End Region

#Region "Output"

    ''' <summary>
    ''' Resolved through the variables, then completed by context.PathCompletion before writing.
    ''' </summary>
    <CategoryOrder("Global_Category_FileOutput", CategoryOrderAttribute.CategoryPosition.Third)>
    <DisplayName("Global_XmlFile_DisplayName")>
    <Description("Global_XmlFile_Description")>
    <PropertyOrder(1)>
    <Required>
    <VariableAttribute(False)>
    Public Property XmlFile As String = ""

#End Region

#End Region

#Region "Script"

    ''' <summary>
    ''' The three input checks sit outside the Try. Errors thrown inside it, including the alias-set
    ''' errors, come back wrapped in Global_Msg_Error.
    ''' </summary>
    Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run
        Dim sDpsTaskId As String = context.Variable.Resolve(DpsTaskId)
        If String.IsNullOrEmpty(sDpsTaskId) Then Throw New ApplicationException(My.Resources.Language.Global_Msg_NoDpsTaskId)

        Dim oDatasource As Dictionary(Of String, Object) = CType(context.Variable.Get(Datasource), Dictionary(Of String, Object))
        If oDatasource Is Nothing OrElse Not SqlUtil.CheckDatasource(oDatasource) Then
            Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoDatasourceInVariable, Datasource))
        End If

        Dim sXmlFile As String = context.PathCompletion(context.Variable.Resolve(XmlFile))
        If String.IsNullOrEmpty(sXmlFile) Then Throw New ApplicationException(My.Resources.Language.Global_Msg_XmlFileIsEmpty)

        Try
            Dim oDb As New SqlUtil(oDatasource)
            Dim oAliasSets As AliasSetsUtil.AliasSet = Nothing
            ' Only the Case Else branch builds output; the three failure results each abort with
            ' their own message.
            Select Case AliasSetsUtil.GetAliasSet(context, UseAliasSets, MetaDataAlias, oAliasSets)
                Case AliasSetsUtil.Result.NoAliasSet : Throw New ApplicationException(My.Resources.Language.Global_Msg_NoAliasSets)
                Case AliasSetsUtil.Result.NoAlias : Throw New ApplicationException(My.Resources.Language.Global_Msg_AliasSetNotFoundForMetaData)
                Case AliasSetsUtil.Result.AliasSetNotFound : Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_AliasSetNameNotFoundForMetaData, Split(MetaDataAlias, vbNewLine).First))

                Case Else
                    Dim aNotExist As New List(Of String)
                    ' All missing names are collected first so a single message lists them, e.g.
                    ' "Keys.Item, Keys.PDMItemID" when the set has neither.
                    For Each sMetaDataRequired As String In _metaDataRequired
                        If Not oAliasSets.Contains(sMetaDataRequired) Then aNotExist.Add(sMetaDataRequired)
                    Next

                    If aNotExist.Count > 0 Then Throw New ApplicationException(String.Format(My.Resources.Language.Gloabl_Msg_ColumnNotExistsInMetaData, Join(aNotExist.ToArray, ", ")))
                    ' Quotes in the id are doubled so it stays one SQL literal: ab'c becomes WHERE
                    ' GUID='ab''c'.
                    Dim dt As DataTable = oDb.Read(String.Format("SELECT * FROM MetaData WHERE {0}='{1}'", "GUID", sDpsTaskId.Replace("'", "''")), False)
                    ' No matching rows means a warning is logged and no file is written or
                    ' overwritten.
                    If dt.Rows.Count = 0 Then
                        context.Log(IRunContext.LogLevel.Warning, My.Resources.Language.Global_Msg_NoData)
                        Return
                    End If

                    Dim sNamespace As String = "http://www.infor.com/BizTalkSchema"
                    Dim xml As New Xml.XmlDocument()
                    xml.CreateXmlDeclaration("1.0", "UTF-8", Nothing)
                    ' Every element uses the same namespace, so the whole tree is in one default
                    ' namespace.
                    Dim oTop As Xml.XmlElement = xml.CreateElement("PLM_ReceiveRequest", sNamespace)
                    xml.AppendChild(oTop)

                    Dim oRequestID As Xml.XmlElement = xml.CreateElement("RequestID", sNamespace)
                    oRequestID.InnerText = sDpsTaskId
                    oTop.AppendChild(oRequestID)

                    Dim oData As Xml.XmlElement = xml.CreateElement("Data", sNamespace)
                    oTop.AppendChild(oData)

                    ' One Material per row, in the order the DataTable returns them, each with a
                    ' fixed Action of Save.
                    For Each oRow As DataRow In dt.Rows
                        Dim oMaterial As Xml.XmlElement = xml.CreateElement("Material", sNamespace)
                        oData.AppendChild(oMaterial)

                        Dim oAction As Xml.XmlElement = xml.CreateElement("Action", sNamespace)
                        oAction.InnerText = "Save"
                        oMaterial.AppendChild(oAction)

                        Dim oKeys As Xml.XmlElement = xml.CreateElement("Keys", sNamespace)
                        oMaterial.AppendChild(oKeys)

                        Dim oItem As Xml.XmlElement = xml.CreateElement("Item", sNamespace)
                        ' Attribute maps the alias name to a column name; if that column is
                        ' missing from the row, the indexer throws and the error is wrapped.
                        oItem.InnerText = oRow(oAliasSets.Attribute("Keys.Item")).ToString()
                        oKeys.AppendChild(oItem)

                        Dim oPDMItemID As Xml.XmlElement = xml.CreateElement("PDMItemID", sNamespace)
                        oPDMItemID.InnerText = oRow(oAliasSets.Attribute("Keys.PDMItemID")).ToString()
                        oKeys.AppendChild(oPDMItemID)

                        ' Every other alias name becomes an element named after the alias itself,
                        ' e.g. AcSatz.DbPart.KTxt, in the order Names yields them.
                        For Each sName As String In oAliasSets.Names.Where(Function(n) Not _metaDataRequired.Contains(n))
                            Dim oElement As Xml.XmlElement = xml.CreateElement(sName, sNamespace)

                            Dim sValue As String = oRow(oAliasSets.Attribute(sName)).ToString()
                            ' A DBNull value gives an empty string from ToString, so null columns
                            ' come out as self-closing elements rather than empty text.
                            If String.IsNullOrEmpty(sValue) Then
                                oElement.IsEmpty = True
                            Else
                                oElement.InnerText = sValue
                            End If
                            oMaterial.AppendChild(oElement)
                        Next
                    Next

                    ' Cool XML
                    Dim settings As New Xml.XmlWriterSettings With {.Indent = True, .IndentChars = vbTab, .OmitXmlDeclaration = False}
                    ' The writer settings, not the document, control the output: tab indentation
                    ' and an XML declaration. XmlWriter.Create replaces any existing file at the
                    ' path.
                    Using writer As Xml.XmlWriter = System.Xml.XmlWriter.Create(sXmlFile, settings)
                        xml.Save(writer)
                    End Using

                    ' Leaves Run right after a successful write; nothing follows the Select.
                    Return
            End Select

        Catch ex As Exception : Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_Error, ex.Message))
        End Try
    End Sub

#End Region

End Class
