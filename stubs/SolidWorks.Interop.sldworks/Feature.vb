' Stand-in for the CAD host's features (SolidWorks.Interop.sldworks Feature, FeatureManager,
' FeatureStatistics): the document's <Feature Name Type Error/> elements and its BOM tables.
Namespace SolidWorks.Interop.sldworks

    Partial Public Interface Feature
        Property Name As String
        Function GetTypeName2() As String
        Function GetSpecificFeature2() As Object
        Function Select2(Append As Boolean, Mark As Integer) As Boolean
    End Interface

    Partial Public Class FeatureClass
        Implements Feature

        Private ReadOnly _doc As ModelDoc2Class
        Private ReadOnly _xml As XElement
        Friend ReadOnly Table As BomTableAnnotationClass

        Friend Sub New(doc As ModelDoc2Class, xml As XElement, Optional table As BomTableAnnotationClass = Nothing)
            _doc = doc
            _xml = xml
            Me.Table = table
        End Sub

        Public Property Name As String Implements Feature.Name
            Get
                Return If(Table?.Name, _xml?.Attribute("Name")?.Value)
            End Get
            Set(value As String)
                If Table IsNot Nothing Then Table.Name = value Else _xml.SetAttributeValue("Name", value)
            End Set
        End Property

        Public Function GetTypeName2() As String Implements Feature.GetTypeName2
            Return If(Table IsNot Nothing, "BomFeat", _xml?.Attribute("Type")?.Value)
        End Function

        Public Function GetSpecificFeature2() As Object Implements Feature.GetSpecificFeature2
            ' Only a BOM table gives a separate object here. Any other feature returns itself,
            ' whereas the host returns the feature's type-specific object.
            Return If(Table IsNot Nothing, CObj(Table.BomFeature), Me)
        End Function

        Public Function Select2(Append As Boolean, Mark As Integer) As Boolean Implements Feature.Select2
            If Not Append Then _doc.Selection.Items.Clear()
            _doc.Selection.Items.Add((CObj(Me), 0, Mark))
            Return True
        End Function

    End Class

    Partial Public Interface FeatureStatistics
        ReadOnly Property TotalRebuildTime As Double
    End Interface

    Partial Public Class FeatureStatisticsClass
        Implements FeatureStatistics
        Public Property TotalRebuildTime As Double Implements FeatureStatistics.TotalRebuildTime
    End Class

    Partial Public Interface FeatureManager
        Function GetFeatures(TopOnly As Boolean) As Object
        ReadOnly Property FeatureStatistics As FeatureStatistics
    End Interface

    Partial Public Class FeatureManagerClass
        Implements FeatureManager

        Private ReadOnly _doc As ModelDoc2Class

        Friend Sub New(doc As ModelDoc2Class)
            _doc = doc
        End Sub

        Public Function GetFeatures(TopOnly As Boolean) As Object Implements FeatureManager.GetFeatures
            ' TopOnly is ignored: every Feature element at any depth is returned, followed by the
            ' features of the BOM tables. The host, given TopOnly True, returns only top-level
            ' features.
            Return _doc.Xml.Descendants("Feature").Select(Function(e) CObj(New FeatureClass(_doc, e))).
                Concat(_doc.Tables.Select(Function(t) CObj(t.BomFeature.GetFeature()))).ToArray()
        End Function

        ''' <summary>The rebuild time the document file states (attribute RebuildTime), else 0.</summary>
        Public ReadOnly Property FeatureStatistics As FeatureStatistics Implements FeatureManager.FeatureStatistics
            Get
                Return New FeatureStatisticsClass With {.TotalRebuildTime = Val(_doc.Xml.Attribute("RebuildTime")?.Value)}
            End Get
        End Property

    End Class

End Namespace
