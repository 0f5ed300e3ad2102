' Declares two ERP XML contracts. One exposes parent-child row fields, each typed as
' IXmlParameter. The other describes a named type located by an XPath, whose parameter list can be
' searched by name.
Namespace ERP
Friend Interface IXmlParentChild

  Property Dateiname As IXmlParameter

  Property Konfiguration As IXmlParameter

  Property Zuschnittselement As IXmlParameter

  Property Position As IXmlParameter

  Property PositionAusgabe As IXmlParameter

  Property PositionPosNr As IXmlParameter

  Property PositionLfdNr As IXmlParameter

  Property Menge As IXmlParameter

  Property MengeAusgabe As IXmlParameter

  Property Zeilentyp As IXmlParameter

  Property TeilzeileNeu As IXmlParameter

  Property GesamtMenge As IXmlParameter

  Property Menge2teEbene As IXmlParameter

  Property Menge3teEbene As IXmlParameter

End Interface
Friend Interface IXmlType
  ''' <summary>
  ''' Setzt geht entsprechend der Version von 1 oder 0 nach '1' oder 'X' hoch
  ''' </summary>
  Property Zeilentyp As String

  Property ZeilentypId As String

  ''' <summary>
  ''' ReadOnly only stops the list reference from being replaced; callers can still add or remove
  ''' parameters in it.
  ''' </summary>
  ReadOnly Property Parameter As List(Of IXmlParameter)

  Function GetParameterByName(name As String) As IXmlParameter

  Property Name As String

  Property Xpath As String

End Interface
End Namespace
