Namespace ERP
''' <summary>
''' Each property is one BOM field, held as an IXmlParameter that carries the field's table, column,
''' default value and format settings.
''' </summary>
Friend Interface IXmlMetaData
    ''' <summary>
    ''' Every member is a read-write property of the same type, so an implementing class must supply
    ''' both a getter and a setter for each one; because the interface is Friend, it can only be
    ''' used inside its own assembly.
    ''' </summary>
    Property Dateiname As IXmlParameter
    Property Konfiguration As IXmlParameter
    Property Zuschnittselement As IXmlParameter
    Property DateitypSwx As IXmlParameter
    Property Stuecklistentyp As IXmlParameter
    Property Stuecklistenexplorer As IXmlParameter
    Property MengeManuell As IXmlParameter
    Property PANummer As IXmlParameter
    Property PNummer As IXmlParameter
    Property BMenge As IXmlParameter
    Property BMengeVon As IXmlParameter
    Property Tiefe As IXmlParameter
    Property Breite As IXmlParameter
    Property Hoehe As IXmlParameter
    Property Laenge As IXmlParameter
    Property Dicke As IXmlParameter
    Property BreiteLaenge As IXmlParameter
    Property TiefeBreite As IXmlParameter
    Property HoeheDicke As IXmlParameter
    Property KantenVorBelag As IXmlParameter
    Property KantenEckeVL As IXmlParameter
    Property KantenEckeVR As IXmlParameter
    Property KantenEckeHL As IXmlParameter
    Property KantenEckeHR As IXmlParameter
    Property Beschreibung As IXmlParameter
    Property Artikelnummer As IXmlParameter

    ''' <summary>
    ''' Blank lines split the members into groups from here on, but the interface sets no order or
    ''' dependency between them, so an implementer may fill each property on its own.
    ''' </summary>
    Property Reihenfolge As IXmlParameter
    Property Zeilentyp As IXmlParameter
    Property ZeilentypId As IXmlParameter
    Property Artikel As IXmlParameter

    Property FertigLaenge As IXmlParameter
    Property FertigBreite As IXmlParameter
    Property FertigDicke As IXmlParameter
    Property KantenbearbeitungAnfang As IXmlParameter
    Property KantenbearbeitungEnde As IXmlParameter
    Property KantenbearbeitungOben As IXmlParameter
    Property KantenbearbeitungUnten As IXmlParameter
    Property Kantenreferenz As IXmlParameter

    ''' <summary>
    ''' Adding a property here forces every implementing class to add a matching IXmlParameter
    ''' property, or compilation fails.
    ''' </summary>
    Property Maserung As IXmlParameter
    Property Faserrichtung As IXmlParameter

End Interface

End Namespace
