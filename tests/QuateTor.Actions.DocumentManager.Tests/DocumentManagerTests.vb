Imports System.IO
Imports System.Reflection
Imports System.Xml.Linq
Imports QuateTor
Imports QuateTor.Actions.DocumentManager
Imports Xunit

Public Class DocumentManagerTests

    Private Shared Function MakePart() As String
        Dim file = Path.Combine(Path.GetTempPath(), "dm-" & Guid.NewGuid().ToString("N") & ".SLDPRT")
        Call <Document Type="1">
                 <Property Name="Author" Type="30" Value="Test"/>
                 <Configuration Name="Default"><Property Name="Length" Type="3" Value="200"/></Configuration>
                 <Configuration Name="Long"/>
             </Document>.Save(file)
        Return file
    End Function

    ''' <summary>The Document Manager only hands out its application for a valid licence key; this is what it would give.</summary>
    Private Shared Function Licensed() As DocManPropertyEditor
        Dim editor As New DocManPropertyEditor()
        Dim app = Activator.CreateInstance(GetType(Global.SolidWorks.Interop.swdocumentmgr.SwDMApplicationClass), True)
        GetType(DocManPropertyEditor).GetField("_swDocMgr", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(editor, app)
        Return editor
    End Function

    <Fact>
    Public Sub JobIsRefusedWithoutLicenceKey()
        Dim part = MakePart()
        Dim root As New XElement("SOLROTIAJob", New XAttribute("Version", "7"), New XAttribute("Culture", "en-US"),
            New XElement("Action", New XElement("ID", "1"), New XElement("Parent", ""), New XElement("Title", "read"), New XElement("Enabled", "True"),
                New XElement("AssemblyName", "QuateTor.Actions.DocumentManager"), New XElement("ActionType", "ReadProperty_DocMgr"),
                New XElement("Properties", New XElement("SolidWorksFile", part), New XElement("Name", "Author"), New XElement("Configuration", ""), New XElement("Val", "%V%"))))
        Dim jobPath = Path.ChangeExtension(part, ".dpsjob")
        root.Save(jobPath)
        Dim job = JobFile.Load(jobPath, False)
        job.Async = False
        Dim err As Exception = Nothing
        AddHandler job.Completed, Sub(s, e) err = e.Error
        job.Run()
        Assert.NotNull(err)
        Assert.Null(job.RunContext.Variable.Get("V"))
        Assert.Null(New Global.SolidWorks.Interop.swdocumentmgr.SwDMClassFactoryClass().GetApplication("YOUR_DOCUMENT_MANAGER_LICENSE_KEY"))
    End Sub

    <Fact>
    Public Sub EditorWritesReadsRenamesDeletes()
        Dim part = MakePart()
        Licensed().WriteProperty(New CustomProperty(part, "Material", "Steel", "Long", CustomPropertyType.Text))
        Assert.Equal("Steel", Licensed().ReadProperty(New CustomProperty(part, "Material", "Long")))
        Licensed().RenameProperty(New CustomProperty(part, "Author", "Creator", ""))
        Assert.Equal("Test", Licensed().ReadProperty(New CustomProperty(part, "Creator", "")))
        Assert.Throws(Of ApplicationException)(Sub() Licensed().ReadProperty(New CustomProperty(part, "Author", "")))
        Licensed().DeleteProperty(New CustomProperty(part, "Length", "Default"))
        Assert.Empty(XElement.Load(part).Elements("Configuration").First().Elements("Property"))
        Assert.Equal({"Default", "Long"}, Licensed().GetConfigurationNames(New CustomProperty(part, "", "")))
    End Sub

End Class
