Imports System.IO
Imports System.Xml.Linq
Imports Xunit

Public Class PartJobTests

    ''' <summary>A part file of the host stand-in: two configurations, one file property.</summary>
    Private Shared Function MakePart() As String
        ' A GUID in the name keeps separate runs apart in the shared temp folder.
        Dim file As String = Path.Combine(Path.GetTempPath(), "part-" & Guid.NewGuid().ToString("N") & ".SLDPRT")
        ' Call lets the Save of the XML literal be written as a statement.
        Call <Document Type="1" ActiveConfiguration="Default">
                 <Property Name="Author" Type="30" Value="Test"/>
                 <Configuration Name="Default"/>
                 <Configuration Name="Long"><Property Name="Length" Type="30" Value="200"/></Configuration>
             </Document>.Save(file)
        Return file
    End Function

    <Fact>
    Public Sub OpenWriteReadSwitchSave()
        Dim part As String = MakePart()
        ' The value refers to the Author property through $PRP:"Author". ReadProperty returns it
        ' unchanged as Val and, with Author set to Test, resolved to "Steel Test" as EvaluatedVal.
        Dim run As New JobRun(JobRun.Sw("OpenSWX", "AddIns", "False"),
                              JobRun.Sw("OpenDoc", "FilePath", part),
                              JobRun.Sw("WriteProperty", "Name", "Material", "Val", "Steel $PRP:""Author""", "Typ", "Text"),
                              JobRun.Sw("ReadProperty", "Name", "Material", "Val", "%VALUE%", "EvaluatedVal", "%EVALUATED%"),
                              JobRun.Sw("GetConfigurations", "Configurations", "%CONFIGS%", "ActiveConfiguration", "%ACTIVE%"),
                              JobRun.Sw("SwitchConfiguration", "Configuration", "Long"),
                              JobRun.Sw("SaveDoc"),
                              JobRun.Sw("CloseAllDocuments"),
                              JobRun.Sw("CloseSWX", "StopAllSolidWorks", "True"))
        Assert.Null(run.Completed?.Error)
        Assert.Equal("Steel $PRP:""Author""", run.Var("VALUE"))
        Assert.Equal("Steel Test", run.Var("EVALUATED"))
        ' GetConfigurations ran before the switch, so it still saw Default. The switch to Long
        ' shows up only in the saved file's ActiveConfiguration.
        Assert.Equal("Default", run.Var("ACTIVE"))
        Dim saved = XElement.Load(part)
        Assert.Equal("Long", saved.@ActiveConfiguration)
        Assert.Contains(saved.Elements("Property"), Function(p) p.@Name = "Material" AndAlso p.@Value = "Steel $PRP:""Author""")
        ' This line is reached only when every assertion above has passed.
        File.Delete(part)
    End Sub

End Class
