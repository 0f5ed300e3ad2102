' Sorts the table-link entries of a StdXmlPre2 configuration into one set per SWOOD category,
' reachable both as typed properties and by export name. The constructor splits each link name at
' its dots, picks a set from the first segment, and stores the last segment together with the
' target table and field. It then requires a HerkunftZeile metadata link in the project, assembly,
' part and multibody sets and copies that link's attribute into RowOriginAttribute. Finally it
' registers every set under its export name for case-insensitive lookup through Contains and
' GetSet.
Imports QuateTor.Interfaces.Common
Imports QuateTor.Actions.SWOOD.SWOODHelper
Namespace SWOODHelper
Friend Class TableLinkSets2
    Private Const CRowOrigin As String = "HerkunftZeile"

    ''' <summary>
    ''' The property initializers run before this body, so every set exists before the loop adds
    ''' links to it.
    ''' </summary>
    Sub New(erp As StdXmlPre2)
        For Each tablelink As StdXml2.XmlTableLinkItem2 In erp.tableLinkItems
            ' For "Bauteil.Laenge" the category is "Bauteil" and the field is "Laenge". A name
            ' without a dot gives the whole name to both, and with "a.b.c" the middle segment is
            ' dropped.
            Dim parts() As String = tablelink.Name.Split(New Char() {"."c})
            Dim category As String = parts.First
            Dim field As String = parts.Last

            Dim linkSet As TableLinkSet2 = Nothing
            ' A category not listed here leaves linkSet as Nothing, so the entry is skipped
            ' without an error.
            Select Case category
                Case "Baugruppe" : linkSet = Me.Assembly
                Case "Bauteil" : linkSet = Me.Part
                Case "Beläge" : linkSet = Me.Laminate
                Case "Dokumente" : linkSet = Me.Document
                Case "Kanten" : linkSet = Me.Edge
                Case "Layer" : linkSet = Me.Layer
                Case "Multibody" : linkSet = Me.Multibody
                Case "Oberflächen" : linkSet = Me.Surface
                Case "Produktionsauftrag" : linkSet = Me.Project
                Case "Profile" : linkSet = Me.Profile
                Case "Programme" : linkSet = Me.Program
                Case "Reportoptionen" : linkSet = Me.Reportoption
                Case "Träger" : linkSet = Me.Stock
            End Select
            If Not linkSet Is Nothing Then
                linkSet.Add(field, tablelink.Table, tablelink.Field)
            End If
        Next
        ' These checks run only after every link is loaded, so the order of entries in the
        ' configuration does not matter. A missing origin link aborts construction.
        If Not Me.Project.Contains(CRowOrigin, TableEnum.MetaData) Then Throw New ApplicationException("Die Eintragung 'Produktionsauftrag.HerkunftZeile' fehlt in der SWOODHelper.xml")
        Me.Project.RowOriginAttribute = Me.Project.Attribute(CRowOrigin, TableEnum.MetaData)
        If Not Me.Assembly.Contains(CRowOrigin, TableEnum.MetaData) Then Throw New ApplicationException("Die Eintragung 'Baugruppe.HerkunftZeile' fehlt in der SWOODHelper.xml")
        Me.Assembly.RowOriginAttribute = Me.Assembly.Attribute(CRowOrigin, TableEnum.MetaData)
        If Not Me.Part.Contains(CRowOrigin, TableEnum.MetaData) Then Throw New ApplicationException("Die Eintragung 'Bauteil.HerkunftZeile' fehlt in der SWOODHelper.xml")
        Me.Part.RowOriginAttribute = Me.Part.Attribute(CRowOrigin, TableEnum.MetaData)
        If Not Me.Multibody.Contains(CRowOrigin, TableEnum.MetaData) Then Throw New ApplicationException("Die Eintragung 'Multibody.HerkunftZeile' fehlt in der SWOODHelper.xml")
        Me.Multibody.RowOriginAttribute = Me.Multibody.Attribute(CRowOrigin, TableEnum.MetaData)
        ' The export keys differ from the category names used above (for example "Teile" rather
        ' than "Bauteil"). Dictionary.Add throws if a key is repeated.
        Me._items.Add("Produktionsauftrag", Me.Project)
        Me._items.Add("Baugruppen", Me.Assembly)
        Me._items.Add("Teile", Me.Part)
        Me._items.Add("KANTEN", Me.Edge)
        Me._items.Add("OBERFLAECHEN", Me.Surface)
        Me._items.Add("BELAEGE", Me.Laminate)
        Me._items.Add("TRAEGER", Me.Stock)
        Me._items.Add("LAYER", Me.Layer)
        Me._items.Add("PROFILE", Me.Profile)
        Me._items.Add("PROGRAMME", Me.Program)
        Me._items.Add("DOKUMENTE", Me.Document)
        Me._items.Add("REPORTOPTIONEN", Me.Reportoption)
        Me._items.Add("KOERPER", Me.Multibody)
    End Sub

    ''' <summary>
    ''' The comparer ignores case, so GetSet("teile") returns the same set as GetSet("Teile").
    ''' </summary>
    Private _items As New Dictionary(Of String, TableLinkSet2)(StringComparer.InvariantCultureIgnoreCase)
    Public ReadOnly Property Project As TableLinkSet2 = New TableLinkSet2
    Public ReadOnly Property Assembly As TableLinkSet2 = New TableLinkSet2
    Public ReadOnly Property Part As TableLinkSet2 = New TableLinkSet2
    Public ReadOnly Property Multibody As TableLinkSet2 = New TableLinkSet2
    Public ReadOnly Property Edge As TableLinkSet2 = New TableLinkSet2
    Public ReadOnly Property Surface As TableLinkSet2 = New TableLinkSet2
    Public ReadOnly Property Laminate As TableLinkSet2 = New TableLinkSet2
    Public ReadOnly Property Stock As TableLinkSet2 = New TableLinkSet2
    Public ReadOnly Property Layer As TableLinkSet2 = New TableLinkSet2
    Public ReadOnly Property Profile As TableLinkSet2 = New TableLinkSet2
    Public ReadOnly Property Program As TableLinkSet2 = New TableLinkSet2
    Public ReadOnly Property Document As TableLinkSet2 = New TableLinkSet2
    Public ReadOnly Property Reportoption As TableLinkSet2 = New TableLinkSet2

    Public Function Contains(ByVal name As String) As Boolean
        Return Me._items.ContainsKey(name)
    End Function

    ''' <summary>
    ''' Returns Nothing instead of throwing for an unknown name, so callers must check the result.
    ''' </summary>
    Public Function GetSet(ByVal name As String) As TableLinkSet2
        If Me.Contains(name) Then
            Return Me._items(name)
        Else
            Return Nothing
        End If
    End Function

    Public Class TableLinkSet2
        Private _Items As New List(Of TableLinkSetItem2)

        Public ReadOnly Property Items As List(Of TableLinkSetItem2)
            Get
                Return Me._Items
            End Get
        End Property

        ''' <summary>
        ''' Duplicate names are not rejected; Attribute returns only the first matching entry.
        ''' </summary>
        Sub Add(name As String, table As TableEnum, attribute As String)
            Me.Items.Add(New TableLinkSetItem2(name, table, attribute))
        End Sub

        ''' <summary>
        ''' Set only by the outer constructor, for the four sets that require an origin link; the
        ''' other sets keep Nothing.
        ''' </summary>
        Public Property RowOriginAttribute As String

        Public Function Contains(name As String, table As TableEnum) As Boolean
            ' The name comparison ignores case, but the table must match exactly.
            Return Me.Items.Where(Function(item) item.Name.Equals(name, StringComparison.InvariantCultureIgnoreCase) AndAlso item.Table = table).Any
        End Function

        Public Function Attribute(name As String, table As TableEnum) As String
            ' The first entry that matches both name and table wins. When nothing matches, the
            ' empty string is returned, the same result as a link whose attribute is empty.
            Dim item As TableLinkSetItem2 = Me.Items.Where(Function(l) l.Name.Equals(name, StringComparison.InvariantCultureIgnoreCase) AndAlso l.Table = table).FirstOrDefault
            If Not item Is Nothing Then
                Return item.Attribute
            Else
                Return String.Empty
            End If
        End Function
    End Class

    ''' <summary>
    ''' One mapping from a local field name to a table and an attribute in that table.
    ''' </summary>
    Public Class TableLinkSetItem2
        Sub New(name As String, table As TableEnum, attribute As String)
            Me.Name = name
            Me.Table = table
            Me.Attribute = attribute
        End Sub

        Public Property Name As String
        Public Property Table As TableEnum
        Public Property Attribute As String
    End Class
End Class
End Namespace
