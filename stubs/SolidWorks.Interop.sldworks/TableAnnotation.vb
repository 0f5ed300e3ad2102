' Stand-in for the CAD host's BOM tables (SolidWorks.Interop.sldworks TableAnnotation, BomTableAnnotation,
' BomFeature, BomTableSortData). A table inserted into a document lists the components of the model
' (the model itself for a part): item number, part number (file name) and quantity; indented tables
' number the sub-assemblies' children 1.1, 1.2, ...
Imports SolidWorks.Interop.swconst

Namespace SolidWorks.Interop.sldworks

    Partial Public Interface ITableAnnotation
        ReadOnly Property ColumnCount As Integer
        ReadOnly Property RowCount As Integer
        Function GetColumnType(Index As Integer) As Integer
        Function GetColumnTitle(Index As Integer) As String
        ReadOnly Property Text(Row As Integer, Column As Integer) As String
    End Interface

    Partial Public Interface TableAnnotation
        Inherits ITableAnnotation
    End Interface

    Partial Public Interface BomTableAnnotation
        ReadOnly Property BomFeature As BomFeature
        Function GetBomTableSortData() As Object
        Function Sort(SortData As BomTableSortData) As Boolean
        Function GetComponents2(Row As Integer, Configuration As String) As Object
    End Interface

    Partial Public Interface BomTableSortData
        Property DoNotChangeItemNumber As Boolean
    End Interface

    Partial Public Class BomTableSortDataClass
        Implements BomTableSortData
        Public Property DoNotChangeItemNumber As Boolean Implements BomTableSortData.DoNotChangeItemNumber
    End Class

    Partial Public Class BomTableAnnotationClass
        Implements TableAnnotation, BomTableAnnotation

        Private Shared ReadOnly Titles As String() = {"ITEM NO.", "PART NUMBER", "QTY."}
        Private Shared ReadOnly Types As Integer() = {202, 201, 203}
        Friend Name As String
        Friend ReadOnly Rows As New List(Of (Item As String, PartNumber As String, Components As List(Of Object)))
        Private ReadOnly _feature As BomFeatureClass

        Private Sub New(owner As ModelDoc2Class, configuration As String)
            _feature = New BomFeatureClass(owner, Me, configuration)
        End Sub

        ''' <summary>Builds the table from the model and adds it to the owner document (drawing or the model itself).</summary>
        Friend Shared Function Insert(owner As ModelDoc2Class, model As ModelDoc2Class, template As String, bomType As Integer, configuration As String) As BomTableAnnotationClass
            Dim table As New BomTableAnnotationClass(owner, configuration)
            table.Name = "Bill of Materials" & (owner.Tables.Count + 1)
            Dim asm = TryCast(model, AssemblyDocClass)
            If asm Is Nothing Then
                table.Rows.Add(("1", IO.Path.GetFileNameWithoutExtension(model.GetPathName()), New List(Of Object)))
            Else
                table.AddRows(asm, asm.Xml, "", bomType)
            End If
            owner.Tables.Add(table)
            Return table
        End Function

        Private Sub AddRows(asm As AssemblyDocClass, parent As XElement, prefix As String, bomType As Integer)
            Dim comps = If(bomType = swBomType_e.swBomType_PartsOnly,
                           parent.Descendants("Component").Where(Function(c) Not c.Elements("Component").Any()),
                           parent.Elements("Component")).
                        Where(Function(c) c.Attribute("Suppression")?.Value <> "0")
            Dim nr = 0
            For Each group In comps.GroupBy(Function(c) If(c.Attribute("Path")?.Value, c.Attribute("Name")?.Value), StringComparer.OrdinalIgnoreCase)
                nr += 1
                Dim item = If(prefix = "", nr.ToString(), prefix & "." & nr)
                Rows.Add((item, IO.Path.GetFileNameWithoutExtension(group.Key), group.Select(Function(c) CObj(New Component2Class(asm, c))).ToList()))
                If bomType = swBomType_e.swBomType_Indented Then AddRows(asm, group.First(), item, bomType)
            Next
        End Sub

        Public ReadOnly Property ColumnCount As Integer Implements ITableAnnotation.ColumnCount
            Get
                Return Titles.Length
            End Get
        End Property

        Public ReadOnly Property RowCount As Integer Implements ITableAnnotation.RowCount
            Get
                Return Rows.Count + 1
            End Get
        End Property

        Public Function GetColumnType(Index As Integer) As Integer Implements ITableAnnotation.GetColumnType
            Return Types(Index)
        End Function

        Public Function GetColumnTitle(Index As Integer) As String Implements ITableAnnotation.GetColumnTitle
            Return Titles(Index)
        End Function

        ''' <summary>Row 0 is the header row.</summary>
        Public ReadOnly Property Text(Row As Integer, Column As Integer) As String Implements ITableAnnotation.Text
            Get
                If Row = 0 Then Return Titles(Column)
                Dim r = Rows(Row - 1)
                Return If(Column = 0, r.Item, If(Column = 1, r.PartNumber, Math.Max(1, r.Components.Count).ToString()))
            End Get
        End Property

        Public ReadOnly Property BomFeature As BomFeature Implements BomTableAnnotation.BomFeature
            Get
                Return _feature
            End Get
        End Property

        Public Function GetBomTableSortData() As Object Implements BomTableAnnotation.GetBomTableSortData
            Return New BomTableSortDataClass()
        End Function

        ''' <summary>Sorts the rows by item number (numerically, level by level); the numbers stay unless asked.</summary>
        Public Function Sort(SortData As BomTableSortData) As Boolean Implements BomTableAnnotation.Sort
            ' SortData is not read, so DoNotChangeItemNumber has no effect and rows are always
            ' ordered by item number; each dot-separated part is padded to six digits, so "1.10"
            ' sorts after "1.9".
            Dim sorted = Rows.OrderBy(Function(r) String.Join(".", r.Item.Split("."c).Select(Function(p) p.PadLeft(6, "0"c)))).ToList()
            Rows.Clear()
            Rows.AddRange(sorted)
            Return True
        End Function

        ''' <summary>
        ''' Configuration is ignored; the same components are returned for any configuration name.
        ''' </summary>
        Public Function GetComponents2(Row As Integer, Configuration As String) As Object Implements BomTableAnnotation.GetComponents2
            If Row < 1 OrElse Row > Rows.Count Then Return Nothing
            Return Rows(Row - 1).Components.ToArray()
        End Function

    End Class

    Partial Public Interface BomFeature
        Property PartConfigurationGrouping As Integer
        Function GetTableAnnotations() As Object
        Function GetFeature() As Object
        Function GetConfigurations(OnlyVisible As Boolean, ByRef Visible As Object) As Object
    End Interface

    Partial Public Class BomFeatureClass
        Implements BomFeature

        Private ReadOnly _owner As ModelDoc2Class
        Private ReadOnly _table As BomTableAnnotationClass
        Private ReadOnly _configuration As String

        Friend Sub New(owner As ModelDoc2Class, table As BomTableAnnotationClass, configuration As String)
            _owner = owner
            _table = table
            _configuration = If(configuration, "")
        End Sub

        ''' <summary>
        ''' Only stored; setting it does not regroup the table's rows as it does in SolidWorks.
        ''' </summary>
        Public Property PartConfigurationGrouping As Integer Implements BomFeature.PartConfigurationGrouping

        Public Function GetTableAnnotations() As Object Implements BomFeature.GetTableAnnotations
            Return New Object() {_table}
        End Function

        Public Function GetFeature() As Object Implements BomFeature.GetFeature
            Return New FeatureClass(_owner, Nothing, _table)
        End Function

        Public Function GetConfigurations(OnlyVisible As Boolean, ByRef Visible As Object) As Object Implements BomFeature.GetConfigurations
            ' OnlyVisible is ignored: exactly one configuration is returned, the one given at
            ' insertion (empty when none was), and it is always marked visible.
            Visible = New Boolean() {True}
            Return New String() {_configuration}
        End Function

    End Class

End Namespace
