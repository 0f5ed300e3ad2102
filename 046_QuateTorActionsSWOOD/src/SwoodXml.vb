''' <summary>
''' Implemmentiert ein Objekt, welches min. die XML-Informationde zur
''' Aufnahme in die DB vorhählt.
''' </summary>
Public Class SwoodXmlBomElement
    Implements ISwoodXmlBomElement

    ''' <summary>
    ''' The values array has one slot per name in SwoodXml's index. Calling
    ''' SetBomElementPropertyNames again afterwards moves or removes those slots, which breaks
    ''' lookups on existing elements.
    ''' </summary>
    Private ReadOnly _swoodXml As SwoodXml
    Private ReadOnly _propertyValues As String()
    Private ReadOnly _parent As SwoodXmlBomElement

    Friend Sub New(ByVal swoodXml As SwoodXml, ByVal propertyValues As String(), ByVal parent As SwoodXmlBomElement)
        _swoodXml = swoodXml
        _propertyValues = propertyValues
        _parent = parent
    End Sub

    ''' <summary>
    ''' Liefert den Wert für eine Eigenschaft.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal propertyName As String) As String Implements ISwoodXmlBomElement.Item
        Get
            ' An unknown name throws KeyNotFoundException. A configured name that was not
            ' found in the XML returns Nothing.
            Return _swoodXml.GetPropertyValue(_propertyValues, propertyName)
        End Get
    End Property


    ''' <summary>
    ''' Liefert das Parent des Objekts.
    ''' </summary>
    Public ReadOnly Property Parent As ISwoodXmlBomElement Implements ISwoodXmlBomElement.Parent
        Get
            Return _parent
        End Get
    End Property

End Class

''' <summary>
''' Implementiert ein Objekt, welche min. die Funktionen bereit stellt, um eine
''' Swood-XML-Datei zu importieren um dern Inhalt weiter zu verarbeiten.
''' </summary>
Public Class SwoodXml
    Implements ISwoodXml

    ''' <summary>
    ''' Maps each configured name to its slot in an element's values array. Lookups are
    ''' case-sensitive.
    ''' </summary>
    Private ReadOnly _bomElementPropertyNamesIndex As Dictionary(Of String, Integer) = New Dictionary(Of String, Integer)

    Private _xml As XElement

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Liefert den Wert für eine Eigenschaft.
    ''' </summary>
    Friend Function GetPropertyValue(ByVal propertyValues As String(), ByVal propertyName As String) As String
        Return propertyValues(_bomElementPropertyNamesIndex(propertyName))
    End Function

    ''' <summary>
    ''' Ändert den Wert für eine Eigenschaft.
    ''' </summary>
    Friend Sub SetPropertyValue(ByVal propertyValues As String(), ByVal propertyName As String, value As String)
        ' Unlike GetPropertyValue, unknown names are ignored, so XML content with no
        ' configured name is simply skipped.
        If String.IsNullOrEmpty(propertyName) Then Return
        If Not _bomElementPropertyNamesIndex.ContainsKey(propertyName) Then Return
        propertyValues(_bomElementPropertyNamesIndex(propertyName)) = value
    End Sub

    ''' <summary>
    ''' Definiert das Alias, für das eine XML implementiert ist. Sonderzeichen
    ''' sind zu vermeiden und Case-Sensitive.
    ''' </summary>
    Public Property MetaDataAlias As String Implements ISwoodXml.MetaDataAlias

    ''' <summary>
    ''' Definiert das Alias, für das eine XML implementiert ist. Sonderzeichen
    ''' sind zu vermeiden und Case-Sensitive.
    ''' </summary>
    Public Property ParentChildAlias As String Implements ISwoodXml.ParentChildAlias

    ''' <summary>
    ''' Zu ladende Datei.
    ''' </summary>
    Public Property FileName As String Implements ISwoodXml.FileName

    ''' <summary>
    ''' Die Namen der XML-Elemente.
    ''' </summary>
    Public ReadOnly Property BomElementPropertyNames As System.Collections.Generic.ICollection(Of String) Implements ISwoodXml.BomElementPropertyNames
        Get
            ' Returns a copy, so later changes to the index do not show up in it.
            Return _bomElementPropertyNamesIndex.Keys.ToList.AsReadOnly
        End Get
    End Property

    ''' <summary>
    ''' Setzt die Namen der XML-Elemente.
    ''' </summary>
    ''' <param name="propertyNames">Namen der anzugebenenden Spalten.</param>
    Public Sub SetBomElementPropertyNames(propertyNames As IEnumerable(Of String)) Implements ISwoodXml.SetBomElementPropertyNames
        If propertyNames Is Nothing Then Throw New ArgumentNullException("propertyNames")
        ' Distinct gives each name exactly one slot, numbered 0 to n-1. For example,
        ' {"A","B","A"} gives A=0 and B=1.
        Dim namesToAdd() As String = propertyNames.Distinct.ToArray
        _bomElementPropertyNamesIndex.Clear()
        For index As Integer = 0 To namesToAdd.Count - 1
            _bomElementPropertyNamesIndex(namesToAdd(index)) = index
        Next
    End Sub

    ''' <summary>
    ''' Lädt die anhand von FileName angegebene XML-Datei.
    ''' </summary>
    Public Sub Load() Implements ISwoodXml.Load
        Try
            ' Any failure, including a missing or empty FileName, is rethrown as
            ' XmlLoadException.
            _xml = XElement.Load((FileName))
        Catch ex As Exception
            Throw New XmlLoadException("Das XML-Dokument konnte nicht geladen werden.", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Liefert alle BomElements im XML.
    ''' </summary>
    ''' <returns>Alle BomElements im XML.</returns>
    Public Function GetBomElements() As IEnumerable(Of ISwoodXmlBomElement) Implements ISwoodXml.GetBomElements
        ' Load must be called first.
        If _xml Is Nothing Then Throw New InvalidOperationException("Es ist kein XML-Dokument geladen.")
        ' Only elements named "POS." or "PROJEKT" become BOM elements.
        Dim containerElements As List(Of String) = New List(Of String)(New String() {"POS.", "PROJEKT"})
        Dim result As Dictionary(Of XElement, SwoodXmlBomElement) = New Dictionary(Of XElement, SwoodXmlBomElement)
        ' The sequence is lazy, so values are read and the exception below is raised while
        ' enumerating, not at this call. Descendants runs in document order, so a parent is
        ' registered before its children are reached. The root is not included, so e2.Parent
        ' is never Nothing.
        Return _xml.Descendants.Where(Function(e) e.NodeType = Xml.XmlNodeType.Element And containerElements.Contains(e.Name.LocalName)).Select(
            Function(e2 As XElement) As SwoodXmlBomElement
                ' Slots not found in the XML stay Nothing.
                Dim values(_bomElementPropertyNamesIndex.Count - 1) As String
                For Each element As XElement In e2.Elements
                    ' Value joins the text of all descendants of the child element.
                    SetPropertyValue(values, element.Name.LocalName, element.Value)
                    ' A nested POS. is handled as its own element, so its parameters are not
                    ' copied into this one.
                    If element.Name.LocalName = "POS." Then Continue For
                    ' A parameter or program element with a NAME attribute sets the property
                    ' with that name. Later matches overwrite earlier ones and may overwrite
                    ' the value set above.
                    For Each descenantsOrSelf As XElement In element.DescendantsAndSelf.Where(Function(e) (e.Name.LocalName = "parameter" Or e.Name.LocalName = "program") And e.HasAttributes And e.Attributes.FirstOrDefault(Function(a) a.Name = "NAME") IsNot Nothing)
                        Dim attribue As XAttribute = descenantsOrSelf.Attributes.First(Function(a) a.Name = "NAME")
                        SetPropertyValue(values, attribue.Value, descenantsOrSelf.Value)
                    Next
                Next
                Dim bme As SwoodXmlBomElement

                ' An element whose parent is not POS. is top-level and is registered as a
                ' possible parent. Only these are registered, so a POS. nested two POS. levels
                ' deep ends in the Else branch.
                If e2.Parent IsNot Nothing And e2.Parent.Name.LocalName <> "POS." Then
                    bme = New SwoodXmlBomElement(Me, values, Nothing)
                    result(e2) = bme
                ElseIf e2.Parent IsNot Nothing And result.ContainsKey(e2.Parent) Then
                    bme = New SwoodXmlBomElement(Me, values, result(e2.Parent))
                Else
                    Throw New InvalidOperationException("Es wurde kein Parent für das Element gefunden.")
                End If
                Return bme
            End Function)
    End Function
End Class

''' <summary>
''' Exception für Fehler beim Laden einer XML-Datei.
''' </summary>
Public Class XmlLoadException
    Inherits Exception

    Public Sub New(ByVal message As String, ByVal innerException As Exception)
        MyBase.New(message, innerException)
    End Sub
End Class

''' <summary>
''' Exception für fehlende Spalten.
''' </summary>
Public Class MissingRequiredColumnException
    Inherits Exception

    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub
End Class
