' Reads one layout of the standard XML file into a set of XmlType objects, one per node path.
' After the base Init has run, Init looks for exactly one element with the given root-node name
' directly under nodeRoot. It fills each XmlType from a path relative to that element, from
' document down to the attribute, Oberflaeche, Traegermaterial, Belag and Kante children of
' document/configuration. It then registers one required parameter through SetChecklist. The
' read-only properties only return the filled objects, and they stay Nothing until Init has taken
' the single-match branch.
Imports System.Xml

Namespace ERP

    Friend Class StdXmlAms
        Inherits StdXml

#Region "#Constructor"
        ''' <summary>
        ''' Uses "AMS" as the element name Init searches for. The second constructor lets a caller
        ''' supply a different name.
        ''' </summary>
        Public Sub New(xmlFile As String)
            MyBase.New(xmlFile, "AMS")
        End Sub

        Public Sub New(xmlFile As String, XmlRootNode As String)
            MyBase.New(xmlFile, XmlRootNode)
        End Sub

#End Region

        ''' <summary>
        ''' The base Init runs before this layout reads any node or registers its checklist.
        ''' </summary>
        Friend Overrides Sub Init(xmlDoc As XmlDocument, nodeRoot As XmlElement, nodeErpStd As XmlElement, xmlRootNode As String)
            MyBase.Init(xmlDoc, nodeRoot, nodeErpStd, xmlRootNode)
            ' A bare name in SelectNodes matches only direct children of nodeRoot, so an element
            ' with that name deeper in the tree is not counted.
            Dim nodelist As XmlNodeList = nodeRoot.SelectNodes(xmlRootNode)
            ' Exactly one match is accepted. For example, a file with two AMS elements under the
            ' root gives Count 2 and throws the more-than-one message, while none gives the
            ' missing-node message.
            Select Case nodelist.Count
                Case 1
                    Dim nodeRequestedStdType As XmlElement = nodelist.Item(index:=0)

                    ' Each XmlType is created fresh and then filled by ReadNode from a path
                    ' relative to the matched element. The paths nest, so
                    ' document/configuration/attribute lies inside document/configuration.
                    _document = New XmlType
                    ReadNode(_document, nodeRequestedStdType, "document")

                    _configuration = New XmlType
                    ReadNode(_configuration, nodeRequestedStdType, "document/configuration")

                    _attribute = New XmlType
                    ReadNode(_attribute, nodeRequestedStdType, "document/configuration/attribute")

                    _oberflaecheString = New XmlType
                    ' The String and Number variants of each group are read from separate sibling
                    ' elements under document/configuration, each into its own object.
                    ReadNode(_oberflaecheString, nodeRequestedStdType, "document/configuration/OberflaecheString")

                    _oberflaecheNumber = New XmlType
                    ReadNode(_oberflaecheNumber, nodeRequestedStdType, "document/configuration/OberflaecheNumber")

                    _traegermaterialString = New XmlType
                    ReadNode(_traegermaterialString, nodeRequestedStdType, "document/configuration/TraegermaterialString")

                    _traegermaterialNumber = New XmlType
                    ReadNode(_traegermaterialNumber, nodeRequestedStdType, "document/configuration/TraegermaterialNumber")

                    _belagString = New XmlType
                    ReadNode(_belagString, nodeRequestedStdType, "document/configuration/BelagString")

                    _belagNumber = New XmlType
                    ReadNode(_belagNumber, nodeRequestedStdType, "document/configuration/BelagNumber")

                    _kanteString = New XmlType
                    ReadNode(_kanteString, nodeRequestedStdType, "document/configuration/KanteString")

                    _kanteNumber = New XmlType
                    ReadNode(_kanteNumber, nodeRequestedStdType, "document/configuration/KanteNumber")

                    'Check parameters
                    Dim checklist As New List(Of IParameterToCheck) From {
                        New ParameterToCheck(xmlRootNode, _document, "pdmweid")}
                    ' The single check is built with the _document object filled above and the
                    ' parameter name pdmweid. It has to stay after that ReadNode, or it would
                    ' receive Nothing.
                    SetChecklist(checklist)

                Case 0
                    Throw New ApplicationException(String.Format(My.Resources.Language.Postprocessor_Msg_WrongXmlFormatMissingNode, xmlRootNode))
                Case Else
                    Throw New ApplicationException(String.Format(My.Resources.Language.Postprocessor_Msg_WrongXmlFormatMoreThanOneNode, xmlRootNode))
            End Select
            nodelist = Nothing
        End Sub

#Region "dokument type"
        ''' <summary>
        ''' Returns Nothing until Init has run its single-match branch. The same holds for every
        ''' property below.
        ''' </summary>
        Friend ReadOnly Property Document As XmlType
            Get
                Return Me._document
            End Get
        End Property

        Private _document As StdXml.XmlType
#End Region
#Region "configuration type"
        Friend ReadOnly Property Configuration As XmlType
            Get
                Return Me._configuration
            End Get
        End Property

        Private _configuration As StdXml.XmlType
#End Region
#Region "attribute type"
        Friend ReadOnly Property Attribute As XmlType
            Get
                Return Me._attribute
            End Get
        End Property

        Private _attribute As StdXml.XmlType
#End Region
#Region "OberflaecheString type"
        Friend ReadOnly Property OberflaecheString As XmlType
            Get
                Return Me._oberflaecheString
            End Get
        End Property

        Private _oberflaecheString As StdXml.XmlType
#End Region
#Region "OberflaecheNumber type"
        Friend ReadOnly Property OberflaecheNumber As XmlType
            Get
                Return Me._oberflaecheNumber
            End Get
        End Property

        Private _oberflaecheNumber As StdXml.XmlType
#End Region
#Region "TraegermaterialString type"
        Friend ReadOnly Property TraegermaterialString As XmlType
            Get
                Return Me._traegermaterialString
            End Get
        End Property

        Private _traegermaterialString As StdXml.XmlType
#End Region
#Region "TraegermaterialNumber type"
        Friend ReadOnly Property TraegermaterialNumber As XmlType
            Get
                Return Me._traegermaterialNumber
            End Get
        End Property

        Private _traegermaterialNumber As StdXml.XmlType
#End Region
#Region "BelagString type"
        Friend ReadOnly Property BelagString As XmlType
            Get
                Return Me._belagString
            End Get
        End Property

        Private _belagString As StdXml.XmlType
#End Region
#Region "BelagNumber type"
        Friend ReadOnly Property BelagNumber As XmlType
            Get
                Return Me._belagNumber
            End Get
        End Property

        Private _belagNumber As StdXml.XmlType
#End Region
#Region "KanteString type"
        Friend ReadOnly Property KanteString As XmlType
            Get
                Return Me._kanteString
            End Get
        End Property

        Private _kanteString As StdXml.XmlType
#End Region
#Region "KanteNumber type"
        Friend ReadOnly Property KanteNumber As XmlType
            Get
                Return Me._kanteNumber
            End Get
        End Property

        Private _kanteNumber As StdXml.XmlType
#End Region
    End Class

End Namespace
