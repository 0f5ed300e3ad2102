' Stand-in for the CAD host's members that the beta actions call (SolidWorks.Interop.sldworks):
' pack and go, the active configuration, a configuration's material, a sheet's format. They keep what
' they set in the document's XML: <Configuration Material="" MaterialDatabase="">,
' <Sheet PaperSize="" Template="" Width="" Height="" PropertyView="" FormatVisible="">.
Imports System.IO
Imports SolidWorks.Interop.swconst

Namespace SolidWorks.Interop.sldworks

    Partial Public Interface IModelDoc2
        Function IGetActiveConfiguration() As Configuration
    End Interface

    Partial Public MustInherit Class ModelDoc2Class
        Public Function IGetActiveConfiguration() As Configuration Implements IModelDoc2.IGetActiveConfiguration
            Return CType(GetActiveConfiguration(), Configuration)
        End Function
    End Class

    Partial Public Interface PartDoc
        Sub SetMaterialPropertyName2(ConfigName As String, Database As String, Name As String)
    End Interface

    Partial Public Class PartDocClass
        Public Sub SetMaterialPropertyName2(ConfigName As String, Database As String, Name As String) Implements PartDoc.SetMaterialPropertyName2
            Dim c = Xml.Elements("Configuration").FirstOrDefault(Function(x) String.Equals(x.Attribute("Name")?.Value, ConfigName, StringComparison.OrdinalIgnoreCase))
            If c Is Nothing Then Return
            c.SetAttributeValue("Material", Name)
            c.SetAttributeValue("MaterialDatabase", Database)
            Touch()
        End Sub
    End Class

    Partial Public Interface PackAndGo
        Property IncludeDrawings As Boolean
        Property IncludeSimulationResults As Boolean
        Property AddPrefix As String
        Property AddSuffix As String
        Property FlattenToSingleFolder As Boolean
        Function SetSaveToName(Flag As Boolean, Name As String) As Boolean
    End Interface

    ''' <summary>The document, its components and (with IncludeDrawings) the drawings beside them, copied to a folder.</summary>
    Partial Public Class PackAndGoClass
        Implements PackAndGo
        Friend ReadOnly Doc As ModelDoc2Class
        Friend Target As String

        Friend Sub New(doc As ModelDoc2Class)
            Me.Doc = doc
        End Sub

        Public Property IncludeDrawings As Boolean Implements PackAndGo.IncludeDrawings
        Public Property IncludeSimulationResults As Boolean Implements PackAndGo.IncludeSimulationResults
        Public Property AddPrefix As String = "" Implements PackAndGo.AddPrefix
        Public Property AddSuffix As String = "" Implements PackAndGo.AddSuffix
        Public Property FlattenToSingleFolder As Boolean Implements PackAndGo.FlattenToSingleFolder

        ''' <summary>Flag True saves into the folder Name, which is made if missing.</summary>
        Public Function SetSaveToName(Flag As Boolean, Name As String) As Boolean Implements PackAndGo.SetSaveToName
            If Not Flag OrElse String.IsNullOrEmpty(Name) Then Return False
            Try
                Directory.CreateDirectory(Name)
            Catch ex As Exception
                Return False
            End Try
            Target = Name
            Return True
        End Function

        Friend Function Save() As Object
            Dim main As String = Doc.GetPathName()
            If String.IsNullOrEmpty(main) OrElse String.IsNullOrEmpty(Target) Then Return New swPackAndGoSaveStatus_e() {swPackAndGoSaveStatus_e.swPackAndGoSave_Failed}
            Dim baseDir As String = Path.GetDirectoryName(main)
            Dim files As New List(Of String) From {main}
            files.AddRange(Doc.Xml.Descendants("Component").Select(Function(c) c.Attribute("Path")?.Value).Where(Function(p) Not String.IsNullOrEmpty(p)))
            If IncludeDrawings Then files.AddRange(files.ToArray.Select(Function(f) Path.ChangeExtension(f, ".slddrw")).Where(Function(f) File.Exists(f)))
            Dim status As New List(Of swPackAndGoSaveStatus_e)
            For Each f In files.Distinct(StringComparer.OrdinalIgnoreCase)
                Dim rel As String = If(FlattenToSingleFolder OrElse Not f.StartsWith(baseDir, StringComparison.OrdinalIgnoreCase), "", Path.GetDirectoryName(f.Substring(baseDir.Length).TrimStart("\"c, "/"c)))
                Dim dest As String = Path.Combine(Target, rel, AddPrefix & Path.GetFileNameWithoutExtension(f) & AddSuffix & Path.GetExtension(f))
                Try
                    Directory.CreateDirectory(Path.GetDirectoryName(dest))
                    File.Copy(f, dest, True)
                    status.Add(swPackAndGoSaveStatus_e.swPackAndGoSave_Success)
                Catch ex As Exception
                    status.Add(swPackAndGoSaveStatus_e.swPackAndGoSave_Failed)
                End Try
            Next
            Return status.ToArray
        End Function
    End Class

    Partial Public Interface ModelDocExtension
        Function GetPackAndGo() As PackAndGo
        Function SavePackAndGo(PackAndGo As PackAndGo) As Object
    End Interface

    Partial Public Class ModelDocExtensionClass
        Public Function GetPackAndGo() As PackAndGo Implements ModelDocExtension.GetPackAndGo
            Return New PackAndGoClass(_doc)
        End Function

        ''' <summary>One status a file; Nothing when nothing was given.</summary>
        Public Function SavePackAndGo(PackAndGo As PackAndGo) As Object Implements ModelDocExtension.SavePackAndGo
            Return TryCast(PackAndGo, PackAndGoClass)?.Save()
        End Function
    End Class

    Partial Public Interface ISheet
        Function GetTemplateName() As String
        Property SheetFormatVisible As Boolean
        ReadOnly Property CustomPropertyView As String
    End Interface

    Partial Public Class SheetClass
        Public Function GetTemplateName() As String Implements ISheet.GetTemplateName
            Return If(_xml.Attribute("Template")?.Value, "")
        End Function

        Public Property SheetFormatVisible As Boolean Implements ISheet.SheetFormatVisible
            Get
                Return _xml.Attribute("FormatVisible")?.Value <> "false"
            End Get
            Set(value As Boolean)
                _xml.SetAttributeValue("FormatVisible", If(value, "true", "false"))
            End Set
        End Property

        Public ReadOnly Property CustomPropertyView As String Implements ISheet.CustomPropertyView
            Get
                Return If(_xml.Attribute("PropertyView")?.Value, "")
            End Get
        End Property
    End Class

    Partial Public Interface DrawingDoc
        Function SetupSheet5(Name As String, PaperSize As Integer, TemplateIn As Integer, Scale1 As Double, Scale2 As Double, FirstAngle As Boolean, TemplateName As String, Width As Double, Height As Double, PropertyViewName As String, RemoveModifiedNotes As Boolean) As Boolean
    End Interface

    Partial Public Class DrawingDocClass
        ''' <summary>Gives a sheet its paper size and format (template file, which must exist).</summary>
        Public Function SetupSheet5(Name As String, PaperSize As Integer, TemplateIn As Integer, Scale1 As Double, Scale2 As Double, FirstAngle As Boolean, TemplateName As String, Width As Double, Height As Double, PropertyViewName As String, RemoveModifiedNotes As Boolean) As Boolean Implements DrawingDoc.SetupSheet5
            Dim s = SheetElement(Name)
            If s Is Nothing OrElse Not File.Exists(TemplateName) Then Return False
            s.SetAttributeValue("PaperSize", PaperSize)
            s.SetAttributeValue("Template", TemplateName)
            s.SetAttributeValue("Width", Width.ToString(Globalization.CultureInfo.InvariantCulture))
            s.SetAttributeValue("Height", Height.ToString(Globalization.CultureInfo.InvariantCulture))
            s.SetAttributeValue("PropertyView", PropertyViewName)
            Touch()
            Return True
        End Function
    End Class

End Namespace
