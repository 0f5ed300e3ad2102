' Declares the contracts for reading XML settings. IStdXml2 is the entry point: it returns named
' settings, fills a parameter group from an XmlElement and an XPath, and exposes grouped field
' mappings for preprocessor, documents and additional lines. Every mapping field is an
' IXmlTableLinkItem2, which pairs a TableEnum table with a field name. Parameters hold one value
' object per level (project, assembly, part, multibody), and each value object has a value and a
' default.
Imports System.Xml

Namespace SWOODHelper
Friend Interface IStdXml2

  Function Setting(name As String) As String

  ''' <summary>
  ''' As a Sub it returns nothing, so whatever it reads must end up in the passed group or in the
  ''' implementer's own state.
  ''' </summary>
  Sub ReadNode(paraGroup As IXmlParameterGroup2, mainNode As XmlElement, xpath As String)

  ''' <summary>
  ''' Looks up a single mapping by name; the grouped properties below expose the same
  ''' IXmlTableLinkItem2 type.
  ''' </summary>
  Function TableLink(name As String) As IXmlTableLinkItem2

  ReadOnly Property HerkunftZeile As IXmlHerkunftZeile2

  ReadOnly Property Preprocessor As IXmlPreprocessor2

  ReadOnly Property Documents As IXmlDocuments2

  ReadOnly Property AdditionalLines As IXmlAdditionalLines2

End Interface
''' <summary>
''' Each field is a table link, so every additional-line column maps to a table and a field.
''' </summary>
Friend Interface IXmlAdditionalLines2

  Property Zeilentyp As IXmlTableLinkItem2

  Property ZeilentypID As IXmlTableLinkItem2

  Property Artikel As IXmlTableLinkItem2

  Property FertigLaenge As IXmlTableLinkItem2

  Property FertigBreite As IXmlTableLinkItem2

  Property FertigDicke As IXmlTableLinkItem2

  Property Kanten_Reihenfolge As IXmlTableLinkItem2

  Property Kanten_Referenz As IXmlTableLinkItem2

  Property Kanten_KantenbearbeitungAnfang As IXmlTableLinkItem2

  Property Kanten_KantenbearbeitungEnde As IXmlTableLinkItem2

  Property Kanten_KantenbearbeitungOben As IXmlTableLinkItem2

  Property Kanten_KantenbearbeitungUnten As IXmlTableLinkItem2

  Property Programme_Maschine As IXmlTableLinkItem2

End Interface
Friend Interface IXmlDocuments2

  Property Dateiname As IXmlTableLinkItem2

  Property Konfiguration As IXmlTableLinkItem2

  Property Zuschnittselement As IXmlTableLinkItem2

  Property HerkunftZeile As IXmlTableLinkItem2

  Property DateitypSWX As IXmlTableLinkItem2

  Property Stuecklistentyp As IXmlTableLinkItem2

  Property Beschreibung As IXmlTableLinkItem2

  Property PNummer As IXmlTableLinkItem2

  Property BMenge As IXmlTableLinkItem2

  Property BMengeVon As IXmlTableLinkItem2

  Property Laenge As IXmlTableLinkItem2

  Property Dicke As IXmlTableLinkItem2

  Property Breite As IXmlTableLinkItem2

  Property Tiefe As IXmlTableLinkItem2

  Property Hoehe As IXmlTableLinkItem2

  Property BreiteLaenge As IXmlTableLinkItem2

  Property TiefeBreite As IXmlTableLinkItem2

  Property HoeheDicke As IXmlTableLinkItem2

  Property Artikelnummer As IXmlTableLinkItem2

  Property Stuecklistenexplorer As IXmlTableLinkItem2

  Property KantenVorBelag As IXmlTableLinkItem2

  Property KantenEckeVL As IXmlTableLinkItem2

  Property KantenEckeVR As IXmlTableLinkItem2

  Property KantenEckeHL As IXmlTableLinkItem2

  Property KantenEckeHR As IXmlTableLinkItem2

  Property Position As IXmlTableLinkItem2

  Property Menge As IXmlTableLinkItem2

End Interface
''' <summary>
''' Read-only strings for the same four levels that IXmlParameter2 carries values for.
''' </summary>
Friend Interface IXmlHerkunftZeile2

  ReadOnly Property Projekt As String

  ReadOnly Property Bauteil As String

  ReadOnly Property Baugruppe As String

  ReadOnly Property Multibody As String

End Interface
''' <summary>
''' Name and NodeName are separate strings, so a parameter's identifier need not match its XML
''' element name.
''' </summary>
Friend Interface IXmlParameter2

  Property Name As String

  Property Required As Boolean

  Property Project As IXmlParameterValue2

  Property Assembly As IXmlParameterValue2

  Property Part As IXmlParameterValue2

  Property Multibody As IXmlParameterValue2

  Property NodeName As String

End Interface
Friend Interface IXmlParameterGroup2

  Property Name As String

  ''' <summary>
  ''' ReadOnly fixes only the list reference; its entries stay changeable, and GetParameterByName
  ''' searches them by name.
  ''' </summary>
  ReadOnly Property Parameter As List(Of IXmlParameter2)

  Function GetParameterByName(name As String) As IXmlParameter2

  Property Xpath As String

End Interface
Friend Interface IXmlParameterSettings2

  Property Name As String

  Property Value As String

End Interface
''' <summary>
''' Stores the read value and its default as separate strings.
''' </summary>
Friend Interface IXmlParameterValue2

  Property Value As String

  Property Defaultvalue As String

End Interface
Friend Interface IXmlPreprocessor2

  Property Dateiname As IXmlTableLinkItem2

  Property Konfigurationsname As IXmlTableLinkItem2

  Property Zuschnittselement As IXmlTableLinkItem2

  Property Position As IXmlTableLinkItem2

  Property Menge As IXmlTableLinkItem2

  Property Zeilentyp As IXmlTableLinkItem2

  Property PositionAusgabe As IXmlTableLinkItem2

  Property PositionPosNr As IXmlTableLinkItem2

  Property PositionLfdNr As IXmlTableLinkItem2

  Property MengeAusgabe As IXmlTableLinkItem2

  Property TeilzeileNeu As IXmlTableLinkItem2

  Property GesamtMenge As IXmlTableLinkItem2

  Property Menge2teEbene As IXmlTableLinkItem2

  Property Menge3teEbene As IXmlTableLinkItem2

End Interface
''' <summary>
''' Table names which data set, metadata or parent-child, the Field belongs to.
''' </summary>
Friend Interface IXmlTableLinkItem2

  Property Name As String

  Property Table As TableEnum

  Property Field As String

  Function Attribute() As Integer

End Interface
''' <summary>
''' Read-only strings, one per row kind: project, position and the part-data subsections.
''' </summary>
Friend Interface IXmlZeilentyp2

  ReadOnly Property Projektdaten As String

  ReadOnly Property Positionsdaten As String

  ReadOnly Property Teiledaten As String

  ReadOnly Property TeiledatenLayer As String

  ReadOnly Property TeiledatenTraeger As String

  ReadOnly Property TeiledatenBelaege As String

  ReadOnly Property TeiledatenDokumente As String

  ReadOnly Property TeiledatenKanten As String

  ReadOnly Property TeiledatenOberflaechen As String

  ReadOnly Property TeiledatenProfile As String

  ReadOnly Property TeiledatenProgramme As String

  ReadOnly Property TeiledatenReportoptionen As String

End Interface
''' <summary>
''' Undefined is the first member, so it is 0 and is the value any unset TableEnum field holds.
''' </summary>
Public Enum TableEnum
  Undefined
  MetaData
  ParentChild
End Enum
End Namespace
