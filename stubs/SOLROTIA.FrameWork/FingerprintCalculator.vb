' Stand-in for the maker framework's part fingerprint (SOLROTIA.FrameWork.SolidWorks.FingerprintCalculator):
' built from the part's mass properties as the CAD host reports them - volume, surface area and the
' nine moments of inertia, each to six significant digits. Face, curve and body counts would need the
' host's geometry, which its stand-in does not keep.
Imports System.Globalization
Imports SolidWorks.Interop.sldworks

Namespace SOLROTIA.FrameWork.SolidWorks

    Public Class FingerprintCalculator

        Private ReadOnly _doc As ModelDoc2

        Public Sub New(app As SldWorks, doc As ModelDoc2)
            _doc = doc
        End Sub

        Public ReadOnly Property Fingerprint As String
            Get
                Dim mass As MassProperty = CType(_doc.Extension.CreateMassProperty(), MassProperty)
                Dim values As IEnumerable(Of Double) = {mass.Volume, mass.SurfaceArea}.Concat(CType(mass.GetMomentOfInertia(0), Double()))
                Return String.Join(";", values.Select(Function(v) v.ToString("G6", CultureInfo.InvariantCulture)))
            End Get
        End Property

    End Class

End Namespace
