' Plain stand-in for the SWOOD CAD add-in (a host part, not rebuilt): its reporting (CSWOODAPIMgr.Reporting)
' and the add-in object the CAD host loads (ProgId EFIBOISSWCAD.EFIBOISSWCADAddIn). The report of the host's
' active document is its SWOOD report XML, Docs\<document>.xml, in the folder asked for.
Imports System.Runtime.InteropServices
Imports SolidWorks.Interop.sldworks

Namespace EFICAD.SWOOD.Interop.API

    Partial Public Class CSWOODAPIMgr

        ''' <summary>The folders a report was asked for, in order.</summary>
        Public Shared ReadOnly Property Reports As New List(Of String)

        ''' <summary>Writes the SWOOD report of the active document: PROJEKT for the document, a POS. for each
        ''' top-level component. False when the host has no active document.</summary>
        Public Function Reporting(swApp As Object, exportPath As String) As Boolean
            Dim doc = TryCast(TryCast(swApp, SldWorks)?.ActiveDoc, ModelDoc2)
            If doc Is Nothing Then Return False
            Reports.Add(exportPath)
            Dim project = Pos("PROJEKT", doc.GetPathName(), doc.ConfigurationManager.ActiveConfiguration?.Name)
            For Each c As Component2 In If(TryCast(TryCast(doc, AssemblyDoc)?.GetComponents(True), Object()), {})
                project.Add(Pos("POS.", c.GetPathName(), c.ReferencedConfiguration))
            Next
            Dim docs = IO.Directory.CreateDirectory(IO.Path.Combine(exportPath, "Docs")).FullName
            Dim report As New XElement("SWOOD", project)
            report.Save(IO.Path.Combine(docs, IO.Path.GetFileNameWithoutExtension(doc.GetPathName()) & ".xml"))
            Return True
        End Function

        Private Shared Function Pos(name As String, file As String, configuration As String) As XElement
            Return New XElement(name, New XElement("Dateiname", IO.Path.GetFileNameWithoutExtension(file)), New XElement("Konfigurationsname", If(configuration, "")))
        End Function

    End Class

    ''' <summary>The SWOOD CAD add-in object the host holds while the add-in is loaded.</summary>
    <ComVisible(True), Guid("3a0d8174-9e68-409d-b355-1607d3663304"), ProgId("EFIBOISSWCAD.EFIBOISSWCADAddIn")>
    Public Class SwoodDesignAddIn
    End Class

End Namespace
