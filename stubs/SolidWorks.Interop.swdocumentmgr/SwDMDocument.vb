' Stand-in for a Document Manager document and its configurations (SolidWorks.Interop.swdocumentmgr
' SwDMDocument, SwDMDocument17, SwDMConfigurationMgr, SwDMConfiguration): the <Property Name Type Value/>
' elements of the file and of its <Configuration> elements; Save writes the file back.
Namespace SolidWorks.Interop.swdocumentmgr

    ''' <summary>The custom property members a document and a configuration share.</summary>
    Public Interface SwDMCustomProperties
        Function SetCustomProperty(FieldName As String, FieldValue As String) As Boolean
        Function AddCustomProperty(FieldName As String, FieldType As SwDmCustomInfoType, FieldValue As String) As Boolean
        Function GetCustomProperty(FieldName As String, ByRef FieldType As SwDmCustomInfoType) As String
        Function DeleteCustomProperty(FieldName As String) As Boolean
        Function GetCustomPropertyNames() As Object
    End Interface

    Partial Public Interface SwDMDocument
        Inherits SwDMCustomProperties
        ReadOnly Property ConfigurationManager As SwDMConfigurationMgr
        Function GetCustomProperty2(FieldName As String, ByRef FieldType As SwDmCustomInfoType) As String
        Function Save() As SwDmDocumentSaveError
        Sub CloseDoc()
    End Interface

    Partial Public Interface SwDMDocument17
        Inherits SwDMDocument
    End Interface

    Partial Public Interface SwDMConfigurationMgr
        Function GetConfigurationNames() As Object
        Function GetConfigurationByName(ConfigName As String) As Object
    End Interface

    Partial Public Interface SwDMConfiguration
        Inherits SwDMCustomProperties
        ReadOnly Property Name As String
    End Interface

    ''' <summary>The properties of one owner element (the document or a configuration).</summary>
    Public Class SwDMPropertyOwner
        Implements SwDMConfiguration

        Protected ReadOnly Owner As XElement

        Friend Sub New(owner As XElement)
            Me.Owner = owner
        End Sub

        Private Function Find(name As String) As XElement
            Return Owner.Elements("Property").FirstOrDefault(Function(p) String.Equals(p.Attribute("Name")?.Value, name, StringComparison.OrdinalIgnoreCase))
        End Function

        Public ReadOnly Property Name As String Implements SwDMConfiguration.Name
            Get
                Return If(Owner.Attribute("Name")?.Value, "")
            End Get
        End Property

        Public Function SetCustomProperty(FieldName As String, FieldValue As String) As Boolean Implements SwDMCustomProperties.SetCustomProperty
            Dim p = Find(FieldName)
            If p Is Nothing Then Return False
            p.SetAttributeValue("Value", If(FieldValue, ""))
            Return True
        End Function

        Public Function AddCustomProperty(FieldName As String, FieldType As SwDmCustomInfoType, FieldValue As String) As Boolean Implements SwDMCustomProperties.AddCustomProperty
            If String.IsNullOrEmpty(FieldName) OrElse Find(FieldName) IsNot Nothing Then Return False
            Owner.Add(New XElement("Property", New XAttribute("Name", FieldName), New XAttribute("Type", CInt(FieldType)), New XAttribute("Value", If(FieldValue, ""))))
            Return True
        End Function

        Public Function GetCustomProperty(FieldName As String, ByRef FieldType As SwDmCustomInfoType) As String Implements SwDMCustomProperties.GetCustomProperty
            Dim p = Find(FieldName)
            If p Is Nothing Then Return Nothing
            FieldType = CType(CInt(Val(p.Attribute("Type")?.Value)), SwDmCustomInfoType)
            Return p.Attribute("Value")?.Value
        End Function

        Public Function DeleteCustomProperty(FieldName As String) As Boolean Implements SwDMCustomProperties.DeleteCustomProperty
            Dim p = Find(FieldName)
            If p Is Nothing Then Return False
            p.Remove()
            Return True
        End Function

        Public Function GetCustomPropertyNames() As Object Implements SwDMCustomProperties.GetCustomPropertyNames
            Dim names = Owner.Elements("Property").Select(Function(p) p.Attribute("Name").Value).ToArray()
            Return If(names.Length = 0, Nothing, names)
        End Function

    End Class

    Partial Public Class SwDMDocumentClass
        Inherits SwDMPropertyOwner
        Implements SwDMDocument17, SwDMConfigurationMgr

        Private ReadOnly _path As String
        Private ReadOnly _readOnly As Boolean
        Private _closed As Boolean

        Friend Sub New(path As String, xml As XElement, [readOnly] As Boolean)
            MyBase.New(xml)
            _path = path
            _readOnly = [readOnly]
        End Sub

        Public ReadOnly Property ConfigurationManager As SwDMConfigurationMgr Implements SwDMDocument.ConfigurationManager
            Get
                Return Me
            End Get
        End Property

        Public Function GetCustomProperty2(FieldName As String, ByRef FieldType As SwDmCustomInfoType) As String Implements SwDMDocument.GetCustomProperty2
            Return GetCustomProperty(FieldName, FieldType)
        End Function

        ''' <summary>Writes the file; a document opened read-only or closed is not written.</summary>
        Public Function Save() As SwDmDocumentSaveError Implements SwDMDocument.Save
            If _readOnly OrElse _closed Then Return SwDmDocumentSaveError.swDmDocumentSaveErrorReadOnly
            Owner.Save(_path)
            Return SwDmDocumentSaveError.swDmDocumentSaveErrorNone
        End Function

        Public Sub CloseDoc() Implements SwDMDocument.CloseDoc
            ' CloseDoc here only sets a flag that makes Save refuse, and the property members keep
            ' reading and changing the in-memory XML afterwards, whereas the Document Manager
            ' releases the document on close.
            _closed = True
        End Sub

        Public Function GetConfigurationNames() As Object Implements SwDMConfigurationMgr.GetConfigurationNames
            Return Owner.Elements("Configuration").Select(Function(c) c.Attribute("Name").Value).ToArray()
        End Function

        Public Function GetConfigurationByName(ConfigName As String) As Object Implements SwDMConfigurationMgr.GetConfigurationByName
            Dim c = Owner.Elements("Configuration").FirstOrDefault(Function(e) e.Attribute("Name")?.Value = ConfigName)
            Return If(c Is Nothing, Nothing, New SwDMPropertyOwner(c))
        End Function

    End Class

End Namespace
