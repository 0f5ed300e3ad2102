' Reads the stored rows of one task id from the MetaData and ParentChild tables, rebuilds their
' parent/child hierarchy and writes it as nested Dokument elements under a SOLROTIA root into an
' XML file. StdXmlPre2 loads the helper XML, which supplies the field descriptors that pick each
' attribute value and the field that orders siblings. Run checks every input, reads both tables,
' pairs each MetaData row with its ParentChild row, selects the roots and hands them to
' TraverseData. TraverseData then recurses depth first. The element and attribute names written
' here are the ones BomXmlImport2 reads back.
Imports QuateTor.Interfaces
Imports SOLROTIA.FrameWork.Common.Extension

Namespace SWOODHelper

    ''' <summary>
    ''' Spezillen StdXml ohne volatilen bzw. speziell internen Teilen.
    ''' </summary>
    Friend Class StdXmlPre2
        Inherits StdXml2

        ''' <summary>
        ''' Passes the helper XML path on to StdXml2 unchanged.
        ''' </summary>
        Public Sub New(ByVal xmlFile As String)
            MyBase.New(xmlFile)
        End Sub

        ''' <summary>
        ''' The body is empty, so when Init is dispatched on this subclass, nothing is added to the
        ''' given document or ERP node.
        ''' </summary>
        Friend Overrides Sub Init(ByVal xmlDoc As System.Xml.XmlDocument, ByVal nodeErp As System.Xml.XmlElement)
        End Sub
    End Class

    <Interfaces.Action("{70CF964B-F11D-431F-BA48-8C7C468F8A11}", _
                       Name:="BomXmlExport", _
                       Title:="BomXmlExport2_Title", _
                       Description:="BomXmlExport2_Description", _
                       Category:="Global_Category_SwoodExport2", _
                       Position:=1, _
                       AllowSubAction:=False, _
                       UseTimeout:=False)> _
    Public Class BomXmlExport2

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
        ''' Shares category order 1 with the helper file and is listed after it by PropertyOrder(2).
        ''' At run time it is resolved through the variables and used as the GUID filter for both
        ''' tables.
        ''' </summary>
        <Interfaces.CategoryOrder("Global_Category_Input", 1)> _
        <ComponentModel.DisplayName("Global_SolrotiaTaksId_DisplayName")> _
        <ComponentModel.Description("Global_SolrotiaTaksId_Export_Description")> _
        <Interfaces.PropertyOrder(2)> _
        <Interfaces.Required()> _
        <Interfaces.Variable(False)> _
        Public Property SolrotiaTaskId As String = ""

        'Datasource
        <Interfaces.CategoryOrder("Global_Category_Datasource", 2)> _
        <ComponentModel.DisplayName("Global_Datasource_DisplayName")> _
        <ComponentModel.Description("Global_Datasource_Description")> _
        <ComponentModel.DefaultValue("Global_Datasource_DefaultValue")> _
        <Interfaces.PropertyOrder(1)> _
        <Interfaces.Variable(True)> _
        <Interfaces.Required()> _
        Public Property Datasource As String = My.Resources.Language.Global_Datasource_DefaultValue

        'Output
        <Interfaces.CategoryOrder("Global_Category_Output", 3)> _
        <System.ComponentModel.DisplayName("Global_Export_XmlFile_DisplayName")> _
        <System.ComponentModel.Description("Global_Export_XmlFile_Description")> _
        <Interfaces.PropertyOrder(1)> _
        <Interfaces.Required()> _
        <Interfaces.Variable(False)> _
        Public Property XmlFile As String = ""

        Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run
            ' The path is resolved before the checks. The raw property is tested first, so an
            ' unset property gets the "must be submitted" message, while a set property that
            ' resolves to empty gets the variable message.
            Dim xmlFileNameWithPath = context.PathCompletion(context.Variable.Resolve(SwoodHelperXmlFile))
            If String.IsNullOrEmpty(SwoodHelperXmlFile) Then Throw New ApplicationException(My.Resources.Language.SwoodXmlImport_Msg_XmlFileMustBeSubmitted)
            If String.IsNullOrEmpty(xmlFileNameWithPath) Then Throw New ApplicationException(String.Format(My.Resources.Language.SwoodXmlImport_Msg_NoXmlFileInVariable, SwoodHelperXmlFile))

            ' Same two-step check for the output file that receives the exported XML.
            Dim xmlSchnittlisteFileNameWithPath As String = context.PathCompletion(context.Variable.Resolve(XmlFile))
            If String.IsNullOrEmpty(XmlFile) Then Throw New ApplicationException(My.Resources.Language.SwoodXmlImport_Msg_XmlFileMustBeSubmitted)
            If String.IsNullOrEmpty(xmlSchnittlisteFileNameWithPath) Then Throw New ApplicationException(String.Format(My.Resources.Language.SwoodXmlImport_Msg_NoXmlFileInVariable, XmlFile))

            Dim solrotiaTaskIdStr = context.Variable.Resolve(SolrotiaTaskId)
            If String.IsNullOrEmpty(solrotiaTaskIdStr) Then Throw New ApplicationException(My.Resources.Language.Global_Msg_NoDpsTaksId)

            ' DirectCast throws InvalidCastException if the variable holds another type. A missing
            ' value passes the cast as Nothing and is rejected just below.
            Dim values = DirectCast(context.Variable.Get(Datasource), Dictionary(Of String, Object))
            If values Is Nothing OrElse Not SqlUtil.CheckDatasource(values) Then
                Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoDatasourceInVariable, Datasource))
            End If
            Dim db As New SqlUtil(values)

            ' erp is built from the helper XML and passed down so that TraverseData can read its
            ' Documents field descriptors.
            Dim erp As New StdXmlPre2(xmlFileNameWithPath)

            'Daten aus SQL auslesen
            Dim dtMetaData = db.Read(String.Format("SELECT * FROM MetaData WHERE GUID='{0}'", solrotiaTaskIdStr.Replace("'", "''")), False)
            ' Both queries filter on the same task id. Single quotes are doubled so the id stays
            ' inside one SQL string literal.
            Dim dtParentChild = db.Read(String.Format("SELECT * FROM ParentChild WHERE GUID='{0}'", solrotiaTaskIdStr.Replace("'", "''")), False)

            'XmlDocument anlegen
            Dim xmlDoc As New System.Xml.XmlDocument
            ' DocumentElement is still Nothing here, so InsertBefore appends, and the declaration
            ' becomes the first node ahead of the root.
            xmlDoc.InsertBefore(xmlDoc.CreateXmlDeclaration("1.0", "UTF-8", Nothing), xmlDoc.DocumentElement)
            Dim rootElement As Xml.XmlElement = xmlDoc.CreateElement("SOLROTIA")
            xmlDoc.AppendChild(rootElement)

            ' The Group Join matches each MetaData row to ParentChild rows with the same GUID
            ' whose DPSGUIDChild equals its DPSGUID. FirstOrDefault keeps the first match, or
            ' Nothing when there is none, so unmatched rows still appear. Example: for A→B, row B
            ' gets the A→B ParentChild row and root A gets Nothing.
            Dim mdpcList As List(Of StdXml2.MetaDataParentChild2) = _
                (From md As DataRow In dtMetaData.Rows Group Join pc As DataRow In dtParentChild.Rows _
                    On md("GUID") Equals pc("GUID") And md("DPSGUID") Equals pc("DPSGUIDChild") Into Group _
                 Let pc = Group.FirstOrDefault _
                 Select New StdXml2.MetaDataParentChild2(md, pc, erp)).ToList

            ' A root is an entry with no parent row, or one whose DpsGuid is no other entry's
            ' DpsGuidChild.
            Dim mdpcParentList As List(Of StdXml2.MetaDataParentChild2) = (From x In mdpcList Where x.pc Is Nothing OrElse Not (From y In mdpcList Where y.pc IsNot Nothing AndAlso y.DpsGuidChild.Equals(x.DpsGuid)).Any).ToList()

            ' Only the roots are passed as the starting level. Each deeper level is derived from
            ' the full mdpcList through GetChildRows.
            TraverseData(mdpcList, mdpcParentList, rootElement, xmlDoc, erp)

            ' Tab-indented output with the declaration kept.
            Dim xmlWriterSettings = New System.Xml.XmlWriterSettings With {
                .Indent = True,
                .IndentChars = ControlChars.Tab,
                .OmitXmlDeclaration = False
            }

            'XmlWriter erzeugen
            Using writer As Xml.XmlWriter = Xml.XmlWriter.Create(xmlSchnittlisteFileNameWithPath, xmlWriterSettings)
                xmlDoc.Save(writer)
                writer.Close()
            End Using

        End Sub

        ''' <summary>
        ''' Sorts the given level, writes one Dokument element per entry under parentNode and
        ''' recurses into that entry's children, so the XML nesting mirrors the ParentChild links.
        ''' The full list is passed along unchanged so that every level can look up its children.
        ''' </summary>
        Private Sub TraverseData(ByVal mdpcList As List(Of StdXml2.MetaDataParentChild2), ByVal lst As List(Of StdXml2.MetaDataParentChild2), ByVal parentNode As Xml.XmlElement, ByVal xmlDoc As Xml.XmlDocument, ByVal erp As IStdXml2)

            ' Sorts the passed list in place with a comparer keyed on the Position field
            ' descriptor, so siblings are written in that order.
            lst.Sort(New StdXml2.MetaDataParentChild2.Sort(erp.Documents.Position))

            For Each mdpc In lst
                Dim subNode As Xml.XmlElement = xmlDoc.CreateElement("Dokument")

                ' These five attribute names must match the names BomXmlImport2 reads with
                ' GetAttribute.
                subNode.SetAttribute("Dateiname", mdpc(erp.Documents.Dateiname, ""))
                subNode.SetAttribute("Konfiguration", mdpc(erp.Documents.Konfiguration, ""))
                subNode.SetAttribute("Zuschnittselement", mdpc(erp.Documents.Zuschnittselement, ""))
                subNode.SetAttribute("Position", mdpc(erp.Documents.Position, ""))
                subNode.SetAttribute("Menge", mdpc(erp.Documents.Menge, ""))

                ' The element is appended before the recursion, so its children are nested inside
                ' it and siblings keep the sorted order.
                parentNode.AppendChild(subNode)

                'Rekursion
                TraverseData(mdpcList, mdpc.GetChildRows(mdpcList), subNode, xmlDoc, erp)
            Next
        End Sub

    End Class

End Namespace
