' Builds the export definition for one ERP format: the constructor names the format "Valmetra" for
' the base, then fills a settings object from the base's per-key settings by reflection. When the
' base later calls Init with the format's XML element, eight parameter groups are read from fixed
' paths under it. Each group also holds a second group with its free fields, read from the same
' path plus "/Parameter/FreieFelder". The group properties stay Nothing until Init has run, so
' callers must use them only after it.
Imports SOLROTIA.FrameWork

Namespace SWOODHelper
    ''' <summary>
    ''' Export definition for the Valmetra ERP format. The base is given the format name "Valmetra", and
    ''' the settings are read once the base constructor has finished.
    ''' </summary>
    Friend Class StdXmlValmetra2
        Inherits StdXml2

        ''' <summary>
        ''' Created in the constructor, so it is available before Init has run, unlike the group
        ''' fields below.
        ''' </summary>
        Private _Settings As ValmetraSettings
        Private _projektdaten As XmlParameterGroupValmetra
        Private _hauptpositionsdaten As XmlParameterGroupValmetra
        Private _positionsdaten As XmlParameterGroupValmetra
        Private _teiledaten As XmlParameterGroupValmetra
        Private _teiledatenLayer As XmlParameterGroupValmetra
        ''' <summary>
        ''' The NC group is read from a path nested under Teiledaten, not directly under
        ''' Positionsdaten.
        ''' </summary>
        Private _nc As XmlParameterGroupValmetra
        Private _artikelpositionsdaten As XmlParameterGroupValmetra
        Private _sondermaterialdaten As XmlParameterGroupValmetra


        ''' <summary>
        ''' xmlFile and name go to the base unchanged. Only the format name is fixed here.
        ''' </summary>
        Public Sub New(xmlFile As String, name As String)
            MyBase.New(xmlFile, "Valmetra", name)
            ' Passing Me lets ValmetraSettings look up each key through the base's Setting member,
            ' which the base constructor has already prepared.
            _Settings = New ValmetraSettings(Me)
        End Sub

        Public ReadOnly Property Settings As ValmetraSettings
            Get
                Return _Settings
            End Get
        End Property

        Friend ReadOnly Property Projektdaten As XmlParameterGroupValmetra
            Get
                Return _projektdaten
            End Get
        End Property

        Friend ReadOnly Property Hauptpositionsdaten As XmlParameterGroupValmetra
            Get
                Return _hauptpositionsdaten
            End Get
        End Property

        Friend ReadOnly Property Positionsdaten As XmlParameterGroupValmetra
            Get
                Return _positionsdaten
            End Get
        End Property

        Friend ReadOnly Property Teiledaten As XmlParameterGroupValmetra
            Get
                Return _teiledaten
            End Get
        End Property

        Friend ReadOnly Property TeiledatenLayer As XmlParameterGroupValmetra
            Get
                Return _teiledatenLayer
            End Get
        End Property

        Friend ReadOnly Property NC As XmlParameterGroupValmetra
            Get
                Return _nc
            End Get
        End Property

        Friend ReadOnly Property Artikelpositionsdaten As XmlParameterGroupValmetra
            Get
                Return _artikelpositionsdaten
            End Get
        End Property

        Friend ReadOnly Property Sondermaterialdaten As XmlParameterGroupValmetra
            Get
                Return _sondermaterialdaten
            End Get
        End Property

        ''' <summary>
        ''' Each group follows the same two steps: ReadNode fills the group from its element path
        ''' under nodeErp, then a fresh XmlParameterGroup2 is filled from that path plus
        ''' "/Parameter/FreieFelder". For example, Teiledaten reads
        ''' "Projektdaten/Positionsdaten/Teiledaten", and its free fields come from
        ''' "Projektdaten/Positionsdaten/Teiledaten/Parameter/FreieFelder".
        ''' </summary>
        Friend Overrides Sub Init(xmlDoc As Xml.XmlDocument, nodeErp As Xml.XmlElement)
            _projektdaten = New XmlParameterGroupValmetra
            ReadNode(_projektdaten, nodeErp, "Projektdaten")
            _projektdaten.AdditionalParameter = New XmlParameterGroup2
            ' AdditionalParameter must be assigned before this ReadNode call, because the call
            ' receives the group through that property.
            ReadNode(_projektdaten.AdditionalParameter, nodeErp, "Projektdaten/Parameter/FreieFelder")

            _hauptpositionsdaten = New XmlParameterGroupValmetra
            ReadNode(_hauptpositionsdaten, nodeErp, "Projektdaten/Hauptpositionsdaten")
            _hauptpositionsdaten.AdditionalParameter = New XmlParameterGroup2
            ReadNode(_hauptpositionsdaten.AdditionalParameter, nodeErp, "Projektdaten/Hauptpositionsdaten/Parameter/FreieFelder")

            _positionsdaten = New XmlParameterGroupValmetra
            ReadNode(_positionsdaten, nodeErp, "Projektdaten/Positionsdaten")
            _positionsdaten.AdditionalParameter = New XmlParameterGroup2
            ReadNode(_positionsdaten.AdditionalParameter, nodeErp, "Projektdaten/Positionsdaten/Parameter/FreieFelder")

            _teiledaten = New XmlParameterGroupValmetra
            ReadNode(_teiledaten, nodeErp, "Projektdaten/Positionsdaten/Teiledaten")
            _teiledaten.AdditionalParameter = New XmlParameterGroup2
            ReadNode(_teiledaten.AdditionalParameter, nodeErp, "Projektdaten/Positionsdaten/Teiledaten/Parameter/FreieFelder")

            _teiledatenLayer = New XmlParameterGroupValmetra
            ReadNode(_teiledatenLayer, nodeErp, "Projektdaten/Positionsdaten/TeiledatenLayer")
            _teiledatenLayer.AdditionalParameter = New XmlParameterGroup2
            ReadNode(_teiledatenLayer.AdditionalParameter, nodeErp, "Projektdaten/Positionsdaten/TeiledatenLayer/Parameter/FreieFelder")

            _nc = New XmlParameterGroupValmetra
            ReadNode(_nc, nodeErp, "Projektdaten/Positionsdaten/Teiledaten/NC")
            _nc.AdditionalParameter = New XmlParameterGroup2
            ReadNode(_nc.AdditionalParameter, nodeErp, "Projektdaten/Positionsdaten/Teiledaten/NC/Parameter/FreieFelder")

            ' Artikelpositionsdaten sits directly under Projektdaten, next to Positionsdaten
            ' rather than inside it.
            _artikelpositionsdaten = New XmlParameterGroupValmetra
            ReadNode(_artikelpositionsdaten, nodeErp, "Projektdaten/Artikelpositionsdaten")
            _artikelpositionsdaten.AdditionalParameter = New XmlParameterGroup2
            ReadNode(_artikelpositionsdaten.AdditionalParameter, nodeErp, "Projektdaten/Artikelpositionsdaten/Parameter/FreieFelder")

            ' Sondermaterialdaten is nested under Positionsdaten, even though it is read last.
            _sondermaterialdaten = New XmlParameterGroupValmetra
            ReadNode(_sondermaterialdaten, nodeErp, "Projektdaten/Positionsdaten/Sondermaterialdaten")
            _sondermaterialdaten.AdditionalParameter = New XmlParameterGroup2
            ReadNode(_sondermaterialdaten.AdditionalParameter, nodeErp, "Projektdaten/Positionsdaten/Sondermaterialdaten/Parameter/FreieFelder")
        End Sub

        ''' <summary>
        ''' Adds one slot for a nested free-field group to the base parameter group. Init fills that
        ''' slot for every group it creates.
        ''' </summary>
        Friend Class XmlParameterGroupValmetra
            Inherits XmlParameterGroup2

            Private _AdditionalParameter As IXmlParameterGroup2

            Public Sub New()
                MyBase.New()


            End Sub

            Public Property AdditionalParameter() As IXmlParameterGroup2
                Get
                    Return _AdditionalParameter
                End Get
                Set(ByVal value As IXmlParameterGroup2)
                    _AdditionalParameter = value
                End Set
            End Property

        End Class

        ''' <summary>
        ''' Each public property is filled in the constructor from the setting whose key equals the
        ''' property name. Adding a property therefore adds a setting key, unless the property
        ''' carries SettingsIgnoreAttribute.
        ''' </summary>
        Friend Class ValmetraSettings

            Enum ExportFormatEnum
                C2H
                C2HX
            End Enum

            Enum LaminateEnum
                Vorne_BOTTOM_Hinten_TOP
                Vorne_TOP_Hinten_BOTTOM
            End Enum

            Public Sub New(erp As StdXml2)
                ReadSettings(erp)
            End Sub

            Public Property Format As ExportFormatEnum
            Public Property OutputPath As String
            Public Property MainPosition As Boolean
            Public Property PartLines As Boolean
            Public Property NC As Boolean
            Public Property Layer As Boolean
            Public Property DummyEdge As String
            Public Property CornerProcessing As String
            Public Property PANummer As String
            ''' <summary>
            ''' The initializer runs before the constructor body. Laminate therefore keeps
            ''' Vorne_BOTTOM_Hinten_TOP if its setting fails to convert.
            ''' </summary>
            Public Property Laminate As LaminateEnum = LaminateEnum.Vorne_BOTTOM_Hinten_TOP

            ''' <summary>
            ''' Reflection also covers the enum-typed properties Format and Laminate. The string is
            ''' converted to ExportFormatEnum or LaminateEnum through the property's type.
            ''' </summary>
            Private Sub ReadSettings(erp As StdXml2)
                Dim l = Me.GetType.GetProperties
                Dim d As New Dictionary(Of String, Object)

                For Each p In l
                    ' Properties marked with SettingsIgnoreAttribute are skipped entirely and keep
                    ' their default values.
                    If p.GetCustomAttributes(GetType(Common.Settings.SettingsIgnoreAttribute), False).Count = 0 Then
                        Dim key = p.Name
                        Try
                            ' The raw setting string is converted to the property's declared type,
                            ' such as Boolean for NC or String for OutputPath, before it is
                            ' assigned.
                            Dim v = Common.Settings.ConvertFromString(erp.Setting(key), p.PropertyType)
                            p.SetValue(Me, v, Nothing)
                        Catch ex As Exception
                            ' A failing property only shows a message box. The loop then
                            ' continues, so the remaining properties are still read, and the
                            ' failing one keeps its default.
                            MsgBox(String.Format("Error '{0}' handling property '{1}'", ex.Message, key))
                        End Try
                    End If
                Next
            End Sub

        End Class

    End Class

End Namespace
