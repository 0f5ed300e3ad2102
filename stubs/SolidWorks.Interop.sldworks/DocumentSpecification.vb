' Stand-in for the CAD host's open specification (SolidWorks.Interop.sldworks DocumentSpecification) and
' the import options of a STEP file (ImportStepData) that GetImportFileData hands out for LoadFile4.
Namespace SolidWorks.Interop.sldworks

    Partial Public Interface DocumentSpecification
        Property FileName As String
        Property DocumentType As Integer
        Property ConfigurationName As String
        Property Silent As Boolean
        Property [ReadOnly] As Boolean
        Property UseLightWeightDefault As Boolean
        Property LightWeight As Boolean
        Property Selective As Boolean
        Property ViewOnly As Boolean
        Property [Error] As Integer
        Property Warning As Integer
    End Interface

    Partial Public Class DocumentSpecificationClass
        Implements DocumentSpecification
        Public Property FileName As String Implements DocumentSpecification.FileName
        Public Property DocumentType As Integer Implements DocumentSpecification.DocumentType
        Public Property ConfigurationName As String Implements DocumentSpecification.ConfigurationName
        Public Property Silent As Boolean Implements DocumentSpecification.Silent
        Public Property [ReadOnly] As Boolean Implements DocumentSpecification.ReadOnly
        Public Property UseLightWeightDefault As Boolean Implements DocumentSpecification.UseLightWeightDefault
        Public Property LightWeight As Boolean Implements DocumentSpecification.LightWeight
        Public Property Selective As Boolean Implements DocumentSpecification.Selective
        Public Property ViewOnly As Boolean Implements DocumentSpecification.ViewOnly
        Public Property [Error] As Integer Implements DocumentSpecification.Error
        Public Property Warning As Integer Implements DocumentSpecification.Warning
    End Class

    Partial Public Interface ImportStepData
        Property MapConfigurationData As Boolean
    End Interface

    Partial Public Class ImportStepDataClass
        Implements ImportStepData
        Public Property MapConfigurationData As Boolean Implements ImportStepData.MapConfigurationData
    End Class

End Namespace
