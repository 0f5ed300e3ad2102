' Reads an XML file of nested Dokument elements under a SOLROTIA root and stores them as new rows
' in the MetaData and ParentChild tables under the given task id. Run checks its inputs, loads the
' helper XML through StdXmlPre2 for the field descriptors, loads and checks the file, and fetches
' empty tables from the database. TraverseData fills those tables recursively, and Run then
' inserts both. Every element gets a fresh GUID in DPSGUID. A nested element also gets a
' ParentChild row that links its parent's generated GUID to its own.
Imports QuateTor.Interfaces
Imports System.Xml


Namespace SWOODHelper

    <Interfaces.Action("{ABD7E0BF-CF86-4E5A-B492-FCA44ADB3DB7}", _
                       Name:="BomXmlImport", _
                       Title:="BomXmlImport2_Title", _
                       Description:="BomXmlImport2_Description", _
                       Category:="Global_Category_SwoodImport2", _
                       Position:=2, _
                       AllowSubAction:=False, _
                       UseTimeout:=False)> _
    Public Class BomXmlImport2

        Implements IAction

        'Input
        <Interfaces.CategoryOrder("Global_Category_Input", 1)> _
        <ComponentModel.DisplayName("Global_SwoodHelperXml_DisplayName")> _
        <ComponentModel.Description("Global_SwoodHelperXml_Description")> _
        <Interfaces.PropertyOrder(1)> _
        <Interfaces.Required()> _
        <Interfaces.SyntaxEditor(SyntaxEditorAttribute.SyntaxType.OpenFile, SyntaxEditorAttribute.IoType.Read, False, "Global_SwoodHelperXml_DisplayName", "Global_SwoodHelperXml_DialogTitle", "Global_SwoodHelperXml_DialogFilter")> _
        <Interfaces.Variable(False)> _
        Public Property SwoodHelperXmlFile As String = ""

        ''' <summary>
        ''' The file that is actually imported; the helper XML only supplies the field mapping.
        ''' </summary>
        <Interfaces.CategoryOrder("Global_Category_Input", 1)> _
        <ComponentModel.DisplayName("BomXmlImport2_XmlFile_DisplayName")> _
        <ComponentModel.Description("BomXmlImport2_XmlFile_Description")> _
        <Interfaces.PropertyOrder(3)> _
        <Interfaces.Required()> _
        <Interfaces.SyntaxEditor(SyntaxEditorAttribute.SyntaxType.OpenFile, SyntaxEditorAttribute.IoType.Read, False, "Global_Import_XmlFile_DisplayName", "Global_XmlControlFile_DialogTitle", "Global_XmlControlFile_DialogFilter")> _
        <Interfaces.Variable(False)> _
        Public Property XmlFile As String = ""

        'Datasource
        <Interfaces.CategoryOrder("Global_Category_Datasource", 2)> _
        <ComponentModel.DisplayName("Global_Datasource_DisplayName")> _
        <ComponentModel.Description("Global_Datasource_Description")> _
        <ComponentModel.DefaultValue("Global_Datasource_DefaultValue")> _
        <Interfaces.PropertyOrder(1)> _
        <Interfaces.Variable(True)> _
        <Interfaces.Required()> _
        Public Property Datasource As String = My.Resources.Language.Global_Datasource_DefaultValue

        'Outputs
        <Interfaces.CategoryOrder("Global_Category_Output", 3)> _
        <System.ComponentModel.DisplayName("Global_SolrotiaTaksId_DisplayName")> _
        <System.ComponentModel.Description("Global_SolrotiaTaksId_Import_Description")> _
        <Interfaces.PropertyOrder(2)> _
        <Interfaces.Required()> _
        <Interfaces.Variable(False)> _
        Public Property SolrotiaTaskId As String = ""

        ''' <summary>
        ''' All checks and the XML load happen before the database is read or written, so bad input
        ''' throws before any insert.
        ''' </summary>
        Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run
            Dim xmlFileNameWithPath = context.PathCompletion(context.Variable.Resolve(SwoodHelperXmlFile))
            ' The raw property is tested first, so an unset property and a variable that resolves
            ' to empty give different messages.
            If String.IsNullOrEmpty(SwoodHelperXmlFile) Then Throw New ApplicationException(My.Resources.Language.SwoodXmlImport_Msg_XmlFileMustBeSubmitted)
            If String.IsNullOrEmpty(xmlFileNameWithPath) Then Throw New ApplicationException(String.Format(My.Resources.Language.SwoodXmlImport_Msg_NoXmlFileInVariable, SwoodHelperXmlFile))

            Dim xmlSchnittlisteFileNameWithPath As String = context.PathCompletion(context.Variable.Resolve(XmlFile))
            If String.IsNullOrEmpty(XmlFile) Then Throw New ApplicationException(My.Resources.Language.SwoodXmlImport_Msg_XmlFileMustBeSubmitted)
            If String.IsNullOrEmpty(xmlSchnittlisteFileNameWithPath) Then Throw New ApplicationException(String.Format(My.Resources.Language.SwoodXmlImport_Msg_NoXmlFileInVariable, XmlFile))

            ' Listed under the output category, but it is read here as an input. Its resolved
            ' value fills the GUID column of every row inserted.
            Dim solrotiaTaskIdStr = context.Variable.Resolve(SolrotiaTaskId)
            If String.IsNullOrEmpty(solrotiaTaskIdStr) Then Throw New ApplicationException(My.Resources.Language.Global_Msg_NoDpsTaksId)

            ' DirectCast throws on a value of another type. Nothing is caught by the check below.
            Dim values = DirectCast(context.Variable.Get(Datasource), Dictionary(Of String, Object))
            If values Is Nothing OrElse Not SqlUtil.CheckDatasource(values) Then
                Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoDatasourceInVariable, Datasource))
            End If

            ' StdXmlPre2's Init is empty, so the helper XML is used only through the constructor
            ' and the Documents field descriptors.
            Dim erp As New StdXmlPre2(xmlFileNameWithPath)

            'XmlDocument anlegen
            Dim xmlDoc As New System.Xml.XmlDocument
            ' Load throws on a missing file or malformed XML, before any database access.
            xmlDoc.Load(xmlSchnittlisteFileNameWithPath)

            ' The path is relative to the document, so it only matches a root element named
            ' SOLROTIA, as written by the export.
            Dim rootNode As Xml.XmlNode = xmlDoc.SelectSingleNode("SOLROTIA")
            If (rootNode Is Nothing) Then
                Throw New ApplicationException("die XML Datei hat ein falsches Format")
            End If

            Dim db As New SqlUtil(values)
            'Datentabellen klonen
            Dim dtMetaData = db.Read("SELECT * FROM MetaData WHERE 1=0", False)
            Dim dtParentChild = db.Read("SELECT * FROM ParentChild WHERE 1=0", False)

            'Traversieren
            TraverseData(dtMetaData, dtParentChild, CType(rootNode, Xml.XmlElement), "", solrotiaTaskIdStr, erp)

            'Ergebnis in SQL-Datenbank schreiben
            db.Insert(dtMetaData)
            ' Both tables are inserted only after the whole tree has been traversed, MetaData
            ' first.
            db.Insert(dtParentChild)

        End Sub


        ''' <summary>
        ''' Walks the direct Dokument children of parentNode. For each one it adds a MetaData row,
        ''' adds a ParentChild row when there is a parent, then recurses with the child's new GUID
        ''' as the parent id. guid stays the task id at every depth.
        ''' </summary>
        Private Sub TraverseData(ByVal dtMetaData As DataTable, ByVal dtParentChild As DataTable, ByVal parentNode As Xml.XmlElement, ByVal parentSolrotiaGuid As String, ByVal guid As String, ByVal erp As IStdXml2)
            ' The relative path matches only direct children, so deeper elements are reached
            ' through the recursion alone.
            For Each node As Xml.XmlElement In parentNode.SelectNodes("Dokument")

                Dim rowMetaData As DataRow = dtMetaData.NewRow()

                ' A new GUID per element, so importing the same file twice creates a second set of
                ' rows.
                Dim solrotiaGuid As String = System.Guid.NewGuid.ToString()

                ' Every row carries the task id in GUID, the same column the export filters on.
                rowMetaData("GUID") = guid
                rowMetaData("DPSGUID") = solrotiaGuid
                ' MetaData rows store only these three attributes. Position and Menge are kept
                ' only on ParentChild rows, so for root elements those two values are not stored.
                rowMetaData(erp.Documents.Dateiname.Field) = node.GetAttribute("Dateiname")
                rowMetaData(erp.Documents.Konfiguration.Field) = node.GetAttribute("Konfiguration")
                rowMetaData(erp.Documents.Zuschnittselement.Field) = node.GetAttribute("Zuschnittselement")
                dtMetaData.Rows.Add(rowMetaData)

                ' Example: for SOLROTIA > A > B, A gets a MetaData row only, while B gets a
                ' MetaData row plus a ParentChild row with DPSGUIDParent set to A's generated
                ' GUID.
                If Not String.IsNullOrEmpty(parentSolrotiaGuid) Then

                    Dim rowParentChild As DataRow = dtParentChild.NewRow()

                    'Beziehung aufbauen
                    rowParentChild("GUID") = guid
                    rowParentChild("DPSGUIDParent") = parentSolrotiaGuid
                    rowParentChild("DPSGUIDChild") = solrotiaGuid
                    rowParentChild(erp.Documents.Dateiname.Field) = node.GetAttribute("Dateiname")
                    rowParentChild(erp.Documents.Konfiguration.Field) = node.GetAttribute("Konfiguration")
                    rowParentChild(erp.Documents.Zuschnittselement.Field) = node.GetAttribute("Zuschnittselement")
                    ' GetAttribute returns an empty string for an absent attribute, so a missing
                    ' Position or Menge is stored as "" rather than null.
                    rowParentChild(erp.Documents.Position.Field) = node.GetAttribute("Position")
                    rowParentChild(erp.Documents.Menge.Field) = node.GetAttribute("Menge")

                    dtParentChild.Rows.Add(rowParentChild)

                End If

                'Rekursion
                TraverseData(dtMetaData, dtParentChild, node, solrotiaGuid, guid, erp)
            Next
        End Sub

    End Class

End Namespace
