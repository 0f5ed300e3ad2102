Imports System.IO
Imports System.Reflection
Imports System.Collections.ObjectModel

Namespace Model
    ''' <summary>
    ''' Reads BootstrapperApplicationData.xml, which the Burn engine writes beside this assembly: the
    ''' bundle's name, its packages (without the prerequisites of the managed host) and the features
    ''' of each package.
    ''' </summary>
    Public Class BootstrapperApplicationData
        ''' <summary>
        ''' Every element name below is qualified with this namespace; without it Element and
        ''' Elements would find nothing.
        ''' </summary>
        Private Shared ReadOnly Ns As XNamespace = "http://schemas.microsoft.com/wix/2010/BootstrapperApplicationData"

        Public ReadOnly Property DisplayName As String
        Public ReadOnly Property Packages As New List(Of IBundleElement)
        Public ReadOnly Property Configurations As New Configurations

        Public Sub New()
            Dim folder = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location)
            ' The file is looked up in the folder of the running assembly rather than the current
            ' directory; Load throws if it is missing.
            Dim root = XDocument.Load(Path.Combine(folder, "BootstrapperApplicationData.xml")).Root

            Dim bundle = root.Element(Ns + "WixBundleProperties")
            ' Without the bundle element DisplayName stays Nothing; a missing attribute converts
            ' to Nothing as well.
            If bundle IsNot Nothing Then _DisplayName = CStr(bundle.Attribute("DisplayName"))

            ' The ids of the prerequisite packages are collected first so the package loop can
            ' skip them.
            Dim prereqs = root.Elements(Ns + "WixMbaPrereqInformation").Select(Function(x) New MbaPrereqPackage(x).Id).ToList()
            For Each node In root.Elements(Ns + "WixPackageProperties")
                Dim package As New BundlePackage(node)
                ' A package whose Id is in that list gets neither features nor an entry in
                ' Packages.
                If prereqs.Contains(package.Id) Then Continue For
                ' Features are matched by their Package attribute equal to the package Id; the
                ' whole feature list is scanned again for each package.
                For Each featureNode In root.Elements(Ns + "WixPackageFeatureInfo").Where(Function(x) CStr(x.Attribute("Package")) = package.Id)
                    ' Each feature keeps a reference back to its package.
                    package.Childs.Add(New PackageFeature(featureNode) With {.Package = package})
                Next
                ' Packages keep the order of the XML.
                Packages.Add(package)
            Next
        End Sub
    End Class
End Namespace
