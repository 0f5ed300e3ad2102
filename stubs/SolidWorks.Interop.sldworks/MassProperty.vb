' Stand-in for the CAD host's mass properties (SolidWorks.Interop.sldworks MassProperty): the values
' the document file states (attributes Mass, Volume, Density, SurfaceArea, CenterOfMass="x y z",
' MomentOfInertia = nine values); a file that states none has zero mass.
Namespace SolidWorks.Interop.sldworks

    Partial Public Interface MassProperty
        Property UseSystemUnits As Boolean
        Property Density As Double
        ReadOnly Property Mass As Double
        ReadOnly Property Volume As Double
        ReadOnly Property SurfaceArea As Double
        ReadOnly Property CenterOfMass As Object
        Function GetMomentOfInertia(WhichCoordSys As Integer) As Object
    End Interface

    Partial Public Class MassPropertyClass
        Implements MassProperty

        Private ReadOnly _xml As XElement

        Friend Sub New(doc As ModelDoc2Class)
            _xml = doc.Xml
            Density = Number("Density")
        End Sub

        Private Function Number(name As String) As Double
            Return Val(_xml.Attribute(name)?.Value)
        End Function

        Private Function Numbers(name As String, count As Integer) As Double()
            Dim parts = If(_xml.Attribute(name)?.Value, "").Split({" "c, ";"c}, StringSplitOptions.RemoveEmptyEntries)
            Return Enumerable.Range(0, count).Select(Function(i) If(i < parts.Length, Val(parts(i)), 0.0)).ToArray()
        End Function

        ''' <summary>
        ''' The flag is stored but has no effect here: values come back as the file states them,
        ''' while the host switches units by it.
        ''' </summary>
        Public Property UseSystemUnits As Boolean = True Implements MassProperty.UseSystemUnits
        Public Property Density As Double Implements MassProperty.Density

        Public ReadOnly Property Mass As Double Implements MassProperty.Mass
            Get
                Return If(_xml.Attribute("Mass") Is Nothing, Volume * Density, Number("Mass"))
            End Get
        End Property

        Public ReadOnly Property Volume As Double Implements MassProperty.Volume
            Get
                Return Number("Volume")
            End Get
        End Property

        Public ReadOnly Property SurfaceArea As Double Implements MassProperty.SurfaceArea
            Get
                Return Number("SurfaceArea")
            End Get
        End Property

        Public ReadOnly Property CenterOfMass As Object Implements MassProperty.CenterOfMass
            Get
                Return Numbers("CenterOfMass", 3)
            End Get
        End Property

        ''' <summary>
        ''' WhichCoordSys is ignored here; the host gives moments about the centre of mass or about
        ''' a coordinate system according to it.
        ''' </summary>
        Public Function GetMomentOfInertia(WhichCoordSys As Integer) As Object Implements MassProperty.GetMomentOfInertia
            Return Numbers("MomentOfInertia", 9)
        End Function

    End Class

End Namespace
