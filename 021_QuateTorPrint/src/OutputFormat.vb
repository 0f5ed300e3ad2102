' Holds one print output format: the target printer, paper size and source, orientation, color,
' and a target width and height with offsets, as an object edited in a property grid that raises
' PropertyChanged. Choosing a Printer creates or retargets a PrintDocument and copies that
' printer's default paper source, size, orientation and color into the object. The paper name
' properties, PaperSizeValue and the Width/Height coupling all look up paper data through that
' PrintDocument, so Printer must be set before those lookups return anything but fallbacks. Three
' nested string converters supply drop-down lists of installed printers and of the chosen
' printer's paper sources and sizes. Paper choices are kept as RawKind integers, and their names
' are resolved on demand.
Imports System.ComponentModel
Imports System.Drawing.Printing

Public Class OutputFormat
    Implements INotifyPropertyChanged

    ' Enum for Current Orientation

    Public Enum OrientationEnum
        ''' <summary>
        ''' The Printer setter maps the printer's Landscape default onto these two members.
        ''' </summary>
        <Description("OutputFormat_OrientationEnum_Portrait")> Portrait = 0
        <Description("OutputFormat_OrientationEnum_Landscape")> Landscape = 1
    End Enum

    ' Enum for Rotation
    Public Enum RotationEnum
        ''' <summary>
        ''' Auto is -1 so it cannot collide with a real angle; every other member carries its angle
        ''' in degrees as its value, e.g. Rotate90 = 90.
        ''' </summary>
        <Description("OutputFormat_RotationEnum_Auto")> Auto = -1
        <Description("OutputFormat_RotationEnum_0")> Rotate0 = 0
        <Description("OutputFormat_RotationEnum_90")> Rotate90 = 90
        <Description("OutputFormat_RotationEnum_180")> Rotate180 = 180
        <Description("OutputFormat_RotationEnum_270")> Rotate270 = 270
    End Enum

    ' Converter for Selection-List
    Private Class ListPrintersConverter
        Inherits StringConverter

        ''' <summary>
        ''' Offers an empty entry first so the user can also choose no printer, followed by each
        ''' installed printer name as the system reports it.
        ''' </summary>
        Public Overrides Function GetStandardValues(context As ITypeDescriptorContext) As TypeConverter.StandardValuesCollection
            Dim plist As New List(Of String) From {""}
            plist.AddRange(PrinterSettings.InstalledPrinters.Cast(Of String)())
            Return New StandardValuesCollection(plist)
        End Function

        Public Overrides Function GetStandardValuesSupported(context As ITypeDescriptorContext) As Boolean
            Return True
        End Function

        ''' <summary>
        ''' Exclusive means the list is the full set of accepted values, so the grid shows a fixed
        ''' drop-down instead of a free text field.
        ''' </summary>
        Public Overrides Function GetStandardValuesExclusive(context As ITypeDescriptorContext) As Boolean
            Return True
        End Function
    End Class

    Private Class ListPaperSourcesConverter
        Inherits StringConverter

        Public Overrides Function GetStandardValues(context As ITypeDescriptorContext) As TypeConverter.StandardValuesCollection
            Dim ptlist As New List(Of String) From {""}
            ' Reads the Instance member of the edited object late-bound; for an OutputFormat that
            ' member returns the object itself, or Nothing when its Guid is empty.
            Dim cOutf As OutputFormat = TryCast(context.Instance.Instance, OutputFormat)
            ' Sources are listed only when the selected printer is still installed (compared
            ' case-insensitively); otherwise the list holds just the empty entry.
            If cOutf.Printer.Length > 0 AndAlso PrinterSettings.InstalledPrinters.Cast(Of String)().Contains(cOutf.Printer, StringComparer.OrdinalIgnoreCase) Then
                ' A separate PrintDocument is built here instead of using the object's own, so
                ' building the list leaves the object's state untouched.
                Dim pd As New PrintDocument()
                pd.PrinterSettings.PrinterName = cOutf.Printer
                ' Source names keep the order the driver reports; unlike paper sizes they are not
                ' sorted.
                ptlist.AddRange((From ps As System.Drawing.Printing.PaperSource In pd.PrinterSettings.PaperSources Select ps.SourceName))
            End If
            Return New StandardValuesCollection(ptlist)
        End Function

        Public Overrides Function GetStandardValuesSupported(context As ITypeDescriptorContext) As Boolean
            Return True
        End Function

        Public Overrides Function GetStandardValuesExclusive(context As ITypeDescriptorContext) As Boolean
            Return True
        End Function
    End Class

    Private Class ListPaperSizesConverter
        Inherits StringConverter

        Public Overrides Function GetStandardValues(context As ITypeDescriptorContext) As TypeConverter.StandardValuesCollection
            Dim plist As New List(Of String) From {""}
            Dim cOutf As OutputFormat = TryCast(context.Instance.Instance, OutputFormat)
            ' Same installed-printer check as the paper source list; the empty first entry lets
            ' the user clear the size.
            If cOutf.Printer.Length > 0 AndAlso PrinterSettings.InstalledPrinters.Cast(Of String)().Contains(cOutf.Printer, StringComparer.OrdinalIgnoreCase) Then
                Dim pd As New PrintDocument()
                pd.PrinterSettings.PrinterName = cOutf.Printer
                ' Paper names are sorted alphabetically after the leading empty entry, e.g. {"",
                ' "A4", "Letter"}.
                plist.AddRange((From ps As System.Drawing.Printing.PaperSize In pd.PrinterSettings.PaperSizes Order By ps.PaperName Select ps.PaperName))
            End If
            Return New StandardValuesCollection(plist)
        End Function

        Public Overrides Function GetStandardValuesSupported(context As ITypeDescriptorContext) As Boolean
            Return True
        End Function

        Public Overrides Function GetStandardValuesExclusive(context As ITypeDescriptorContext) As Boolean
            Return True
        End Function
    End Class


    ''' <summary>
    ''' Explicit names picked by the user; an empty name means the getter derives it from the
    ''' RawKind in PaperSize or PaperSource.
    ''' </summary>
    Private _printer As String = ""
    Private _paperSizeName As String = ""
    Private _paperSourceName As String = ""

    ''' <summary>
    ''' Bound to the selected printer by the Printer setter and set back to Nothing when the printer
    ''' is missing or fails; every paper lookup in this class depends on it.
    ''' </summary>
    Private _printDocument As PrintDocument = Nothing

    ''' <summary>
    ''' Target dimensions; with KeepScaling on, each setter rewrites the other one to keep the
    ''' selected paper's aspect ratio.
    ''' </summary>
    Private _width As Double = 0.0
    Private _height As Double = 0.0


    ' Instance
    <IgnoreSave>
    <HideInPropertyGrid>
    Public ReadOnly Property Instance As OutputFormat
        Get
            ' An empty Guid makes the object report no instance, which the converters then receive
            ' as Nothing.
            If String.IsNullOrEmpty(Guid) Then
                Return Nothing
            Else
                Return Me
            End If
        End Get
    End Property

    ' Guid
    Private _Guid As String = $"{{{System.Guid.NewGuid().ToString()}}}"

    ''' <summary>
    ''' Defaults to a freshly generated GUID in braces, so each new instance starts with a non-empty
    ''' Guid and Instance returns itself.
    ''' </summary>
    <Browsable(False)>
    Property Guid As String
        Get
            Return _Guid
        End Get
        Set(ByVal value As String)
            _Guid = value
        End Set
    End Property

    ' Name 
    Private _Name As String = ""

    ''' <summary>
    ''' Edited freely; the setter applies no checks.
    ''' </summary>
    <CategoryOrder("Global_Category_Appearance", CategoryOrderAttribute.CategoryPosition.Position_01)>
    <DisplayName("OutputFormat_Name_DisplayName")>
    <Description("OutputFormat_Name_Description")>
    <Required>
    Property Name As String
        Get
            Return _Name
        End Get
        Set(ByVal value As String)
            _Name = value
        End Set
    End Property

    ' Description
    Private _Description As String = ""

    <CategoryOrder("Global_Category_Appearance", CategoryOrderAttribute.CategoryPosition.Position_01)>
    <DisplayName("OutputFormat_Description_DisplayName")>
    <Description("OutputFormat_Description_Description")>
    <DefaultValue("")>
    Property Description As String
        Get
            Return _Description
        End Get
        Set(ByVal value As String)
            _Description = value
        End Set
    End Property

    ' Width
    <CategoryOrder("OutputFormat_Category_Properties", CategoryOrderAttribute.CategoryPosition.Position_02)>
    <DisplayName("OutputFormat_Width_DisplayName")>
    <Description("OutputFormat_Width_Description")>
    <DefaultValue(0)>
    Property Width As Double
        Get
            Return _width
        End Get

        Set(ByVal value As Double)
            ' The new width is stored before any rescaling, so it is kept even when no matching
            ' paper is found.
            _width = value
            If KeepScaling Then
                ' Zero clears the other dimension too, so Width and Height end up either both
                ' unset or both set.
                If value = 0 Then
                    If Height <> 0 Then
                        _height = 0.0
                        NotifyPropertyChanged("Height")
                    End If
                Else
                    ' Rescaling needs a bound printer and a selected paper size; without them
                    ' Height keeps its previous value.
                    If _printDocument IsNot Nothing AndAlso PaperSize > 0 Then
                        ' Finds the paper by RawKind among the printer's sizes; if several share
                        ' it, the first one is used.
                        Dim sl As IEnumerable(Of System.Drawing.Printing.PaperSize) = From ps As System.Drawing.Printing.PaperSize In _printDocument.PrinterSettings.PaperSizes Where ps.RawKind.Equals(PaperSize)
                        If sl.Count > 0 Then
                            Dim psz As System.Drawing.Printing.PaperSize = sl.First
                            ' PaperSize dimensions are in hundredths of an inch, so multiplying by
                            ' 0.254 gives millimetres, rounded to whole mm before taking the
                            ' ratio. For 827 x 1169 this gives 210 x 297 mm, and Width 105 yields
                            ' Height (105/210)*297 = 148.5.
                            Dim nheight As Double = Math.Round((value / Math.Round(psz.Width * 0.254)) * Math.Round(psz.Height * 0.254), 1)
                            ' PropertyChanged is raised for Height only when the value really
                            ' changes; the Width change itself is not announced.
                            If nheight <> Height Then
                                _height = nheight
                                NotifyPropertyChanged("Height")
                            End If
                            psz = Nothing
                        End If
                    End If
                End If
            End If
        End Set
    End Property

    ' Height
    <CategoryOrder("OutputFormat_Category_Properties", CategoryOrderAttribute.CategoryPosition.Position_02)>
    <DisplayName("OutputFormat_Height_DisplayName")>
    <Description("OutputFormat_Height_Description")>
    <DefaultValue(0)>
    Property Height As Double
        Get
            Return _height
        End Get

        Set(ByVal value As Double)
            ' Mirrors the Width setter with the roles swapped, including the zero case and the
            ' conditions for rescaling.
            _height = value
            If KeepScaling Then
                If value = 0 Then
                    If Width <> 0 Then
                        _width = 0.0
                        NotifyPropertyChanged("Width")
                    End If
                Else
                    If _printDocument IsNot Nothing AndAlso PaperSize > 0 Then
                        Dim sl As IEnumerable(Of System.Drawing.Printing.PaperSize) = From ps As System.Drawing.Printing.PaperSize In _printDocument.PrinterSettings.PaperSizes Where ps.RawKind.Equals(PaperSize)
                        If sl.Count > 0 Then
                            Dim psz As System.Drawing.Printing.PaperSize = sl.First
                            ' Same conversion as for Width: on 210 x 297 mm paper, Height 148.5
                            ' gives Width (148.5/297)*210 = 105.0.
                            Dim nwidth As Double = Math.Round((value / Math.Round(psz.Height * 0.254)) * Math.Round(psz.Width * 0.254), 1)
                            If nwidth <> Width Then
                                _width = nwidth
                                NotifyPropertyChanged("Width")
                            End If
                            psz = Nothing
                        End If
                    End If
                End If
            End If
        End Set
    End Property

    ' OffsetX
    Private _OffsetX As Double

    ''' <summary>
    ''' Stored as given; the offsets take no part in the Width/Height scaling.
    ''' </summary>
    <CategoryOrder("OutputFormat_Category_Properties", CategoryOrderAttribute.CategoryPosition.Position_02)>
    <DisplayName("OutputFormat_OffsetX_DisplayName")>
    <Description("OutputFormat_OffsetX_Description")>
    <DefaultValue(0)>
    Property OffsetX As Double
        Get
            Return _OffsetX
        End Get
        Set(ByVal value As Double)
            _OffsetX = value
        End Set
    End Property

    ' OffsetY
    Private _OffsetY As Double

    <CategoryOrder("OutputFormat_Category_Properties", CategoryOrderAttribute.CategoryPosition.Position_02)>
    <DisplayName("OutputFormat_OffsetY_DisplayName")>
    <Description("OutputFormat_OffsetY_Description")>
    <DefaultValue(0)>
    Property OffsetY As Double
        Get
            Return _OffsetY
        End Get
        Set(ByVal value As Double)
            _OffsetY = value
        End Set
    End Property

    ' KeepScaling 
    Private _KeepScaling As Boolean = True

    ''' <summary>
    ''' Read by the Width and Height setters only at set time, so switching it on later does not
    ''' rescale values already stored.
    ''' </summary>
    <CategoryOrder("OutputFormat_Category_Properties", CategoryOrderAttribute.CategoryPosition.Position_02)>
    <DisplayName("OutputFormat_KeepScaling_DisplayName")>
    <Description("OutputFormat_KeepScaling_Description")>
    <DefaultValue(True)>
    Property KeepScaling As Boolean
        Get
            Return _KeepScaling
        End Get
        Set(ByVal value As Boolean)
            _KeepScaling = value
        End Set
    End Property

    ' Rotation
    Private _Rotation As RotationEnum = RotationEnum.Auto

    ''' <summary>
    ''' Starts as Auto; for every other member the enum value is the angle in degrees.
    ''' </summary>
    <CategoryOrder("OutputFormat_Category_Properties", CategoryOrderAttribute.CategoryPosition.Position_02)>
    <DisplayName("OutputFormat_Rotation_DisplayName")>
    <Description("OutputFormat_Rotation_Description")>
    Property Rotation As RotationEnum
        Get
            Return _Rotation
        End Get
        Set(ByVal value As RotationEnum)
            _Rotation = value
        End Set
    End Property


    ' Printer
    <CategoryOrder("Global_Category_Printer", CategoryOrderAttribute.CategoryPosition.Position_03)>
    <DisplayName("OutputFormat_Printer_DisplayName")>
    <Description("OutputFormat_Printer_Description")>
    <PropertyOrder(1)>
    <Required>
    <TypeConverter(GetType(ListPrintersConverter))>
    Property Printer As String
        Get
            Return _printer
        End Get
        Set(ByVal value As String)
            ' If Printer Value has changed ...
            If _printer <> value Then
                ' ... or it selected/deselected
                If Not String.IsNullOrEmpty(_printer) Then
                    ' Names from the previous printer may not exist on the new one, so they are
                    ' cleared; when no printer was set before, names already present are kept.
                    _paperSizeName = ""
                    _paperSourceName = ""
                End If
                ' Set Printer
                _printer = value
                ' Any failure while querying the printer leaves the same state as an uninstalled
                ' printer: PaperSource 0 and no PrintDocument.
                Try
                    ' Check if Printer is installed
                    If PrinterSettings.InstalledPrinters.Cast(Of String)().Contains(value, StringComparer.OrdinalIgnoreCase) = False Then
                        ' Only PaperSource is reset in this branch; PaperSize, Orientation and
                        ' Color keep their earlier values.
                        PaperSource = 0
                        _printDocument = Nothing
                    Else
                        ' Check if printer is already set active. If not ...
                        If _printDocument Is Nothing Then
                            ' ... create a PrintDocument object ...
                            _printDocument = New PrintDocument
                        End If
                        ' ... and set it to the selected printer
                        _printDocument.PrinterSettings.PrinterName = value
                        ' The printer's defaults overwrite the RawKinds, orientation and color, so
                        ' selecting an installed printer discards earlier choices of these; Width
                        ' and Height are not rescaled.
                        PaperSource = _printDocument.DefaultPageSettings.PaperSource.RawKind
                        PaperSize = _printDocument.DefaultPageSettings.PaperSize.RawKind
                        ' IIf returns Object, hence the CType back to the enum.
                        Orientation = CType(IIf(_printDocument.DefaultPageSettings.Landscape, OrientationEnum.Landscape, OrientationEnum.Portrait), OrientationEnum)
                        Color = _printDocument.DefaultPageSettings.Color
                    End If
                Catch e As Exception
                    PaperSource = 0
                    _printDocument = Nothing
                End Try
            End If
        End Set
    End Property

    ' Color
    Private _Color As Boolean = False

    ''' <summary>
    ''' Overwritten with the printer's default color setting whenever Printer changes to an
    ''' installed printer.
    ''' </summary>
    <CategoryOrder("Global_Category_Printer", CategoryOrderAttribute.CategoryPosition.Position_03)>
    <DisplayName("OutputFormat_Color_DisplayName")>
    <Description("OutputFormat_Color_Description")>
    <PropertyOrder(2)>
    Property Color As Boolean
        Get
            Return _Color
        End Get
        Set(ByVal value As Boolean)
            _Color = value
        End Set
    End Property

    ' DpiHorizontal
    Private _DpiHorizontal As Integer = 600

    ''' <summary>
    ''' Defaults to 600 and is not taken from the printer when Printer changes; Browsable false
    ''' hides it from the grid.
    ''' </summary>
    <CategoryOrder("Global_Category_Printer", CategoryOrderAttribute.CategoryPosition.Position_03)>
    <DisplayName("OutputFormat_DpiHorizontal_DisplayName")>
    <Description("OutputFormat_DpiHorizontal_Description")>
    <PropertyOrder(3)>
    <Browsable(False)>
    Property DpiHorizontal As Integer
        Get
            Return _DpiHorizontal
        End Get
        Set(ByVal value As Integer)
            _DpiHorizontal = value
        End Set
    End Property

    ' DpiVertical
    Private _DpiVertical As Integer = 600

    <CategoryOrder("Global_Category_Printer", CategoryOrderAttribute.CategoryPosition.Position_03)>
    <DisplayName("OutputFormat_DpiVertical_DisplayName")>
    <Description("OutputFormat_DpiVertical_Description")>
    <PropertyOrder(4)>
    <Browsable(False)>
    Property DpiVertical As Integer
        Get
            Return _DpiVertical
        End Get
        Set(ByVal value As Integer)
            _DpiVertical = value
        End Set
    End Property

    ' Orientation
    Private _Orientation As OrientationEnum = OrientationEnum.Portrait

    ''' <summary>
    ''' Filled from the printer's Landscape default when Printer changes; it is hidden from the
    ''' grid.
    ''' </summary>
    <CategoryOrder("Global_Category_Paper", CategoryOrderAttribute.CategoryPosition.Position_04)>
    <DisplayName("OutputFormat_Landscape_DisplayName")>
    <Description("OutputFormat_Landscape_Description")>
    <PropertyOrder(4)>
    <Browsable(False)>
    Property Orientation As OrientationEnum
        Get
            Return _Orientation
        End Get
        Set(ByVal value As OrientationEnum)
            _Orientation = value
        End Set
    End Property

    ' PaperSourceName
    <CategoryOrder("Global_Category_Paper", CategoryOrderAttribute.CategoryPosition.Position_04)>
    <DisplayName("OutputFormat_PaperSource_DisplayName")>
    <Description("OutputFormat_PaperSource_Description")>
    <PropertyOrder(2)>
    <TypeConverter(GetType(ListPaperSourcesConverter))>
    <IgnoreSave>
    Property PaperSourceName As String
        Get
            ' A name chosen by the user takes priority; otherwise the name is derived from the
            ' PaperSource RawKind.
            If String.IsNullOrEmpty(_paperSourceName) Then
                If PaperSource > 0 Then
                    If _printDocument IsNot Nothing Then
                        Try
                            ' Looks the RawKind up among the bound printer's sources; errors from
                            ' the printer are caught and fall through to the numeric fallback.
                            Dim sl As IEnumerable(Of String) = _printDocument.PrinterSettings.PaperSources.Cast(Of System.Drawing.Printing.PaperSource)().Where(Function(ps) ps.RawKind.Equals(PaperSource)).Select(Function(ps) ps.SourceName)
                            If sl.Count > 0 Then
                                Return sl.First
                            End If
                        Catch e As Exception
                        End Try
                    End If
                    ' Used when no printer is bound or no source matches: the raw number as text,
                    ' e.g. "7".
                    Return PaperSource.ToString()
                Else
                    Return ""
                End If
            Else
                Return _paperSourceName
            End If
        End Get
        Set(ByVal value As String)
            _paperSourceName = value
            ' In VB a Nothing string compares equal to "", so clearing with Nothing also sets
            ' PaperSource to 0. Without a bound printer the name is stored but no RawKind can be
            ' resolved.
            If _printDocument Is Nothing Or value = "" Then
                PaperSource = 0
            Else
                Dim sl As IEnumerable(Of Integer) = _printDocument.PrinterSettings.PaperSources.Cast(Of System.Drawing.Printing.PaperSource)().Where(Function(ps) ps.SourceName.Equals(value, StringComparison.OrdinalIgnoreCase)).Select(Function(ps) ps.RawKind)
                ' The name is matched case-insensitively and the first match wins; an unknown name
                ' is still stored but leaves PaperSource at its previous value.
                If sl.Count > 0 Then
                    PaperSource = sl(0)
                End If
            End If
        End Set
    End Property

    ' PaperSouce Value
    <[ReadOnly](True)>
    <Browsable(False)>
    Property PaperSource As Integer

    ' PaperSize Value
    <[ReadOnly](True)>
    <Browsable(False)>
    Property PaperSize As Integer

    ' PaperSizeValue
    <CategoryOrder("Global_Category_Paper", CategoryOrderAttribute.CategoryPosition.Position_04)>
    <DisplayName("OutputFormat_PaperSizeValue_DisplayName")>
    <Description("OutputFormat_PaperSizeValue_Description")>
    <PropertyOrder(3)>
    <IgnoreSave>
    <[ReadOnly](True)>
    Public ReadOnly Property PaperSizeValue As System.Drawing.Size
        Get
            ' Reports the selected paper in whole millimetres from hundredths of an inch, with
            ' CInt rounding to the nearest value, so 827 x 1169 becomes 210 x 297. (0,0) means no
            ' size selected, no printer bound, no match, or a printer error.
            If PaperSize > 0 Then
                If _printDocument IsNot Nothing Then
                    Try
                        Dim dl As IEnumerable(Of Size) = _printDocument.PrinterSettings.PaperSizes.Cast(Of System.Drawing.Printing.PaperSize)().Where(Function(ps) ps.RawKind.Equals(PaperSize)).Select(Function(ps) New Size(CInt(ps.Width * 0.254), CInt(ps.Height * 0.254)))
                        If dl.Count > 0 Then
                            Return dl(0)
                        End If
                    Catch e As Exception
                    End Try
                End If
            End If
            Return New Size(0, 0)
        End Get
    End Property

    ' PaperSizeName
    <CategoryOrder("Global_Category_Paper", CategoryOrderAttribute.CategoryPosition.Position_04)>
    <DisplayName("OutputFormat_PaperSize_DisplayName")>
    <Description("OutputFormat_PaperSize_Description")>
    <PropertyOrder(1)>
    <TypeConverter(GetType(ListPaperSizesConverter))>
    <Required>
    <IgnoreSave>
    Property PaperSizeName As String
        Get
            ' Resolves the name in the same order as PaperSourceName, but against the printer's
            ' paper sizes.
            If String.IsNullOrEmpty(_paperSizeName) Then
                If PaperSize > 0 Then
                    If _printDocument IsNot Nothing Then
                        Try
                            Dim sl As IEnumerable(Of String) = _printDocument.PrinterSettings.PaperSizes.Cast(Of System.Drawing.Printing.PaperSize)().Where(Function(ps) ps.RawKind.Equals(PaperSize)).Select(Function(ps) ps.PaperName)
                            If sl.Count > 0 Then
                                Return sl(0)
                            End If
                        Catch e As Exception
                        End Try
                    End If
                    Return PaperSize.ToString()
                Else
                    Return ""
                End If
            Else
                Return _paperSizeName
            End If
        End Get
        Set(ByVal value As String)
            ' Only the RawKind changes here; Width and Height are not rescaled to fit the new
            ' paper.
            _paperSizeName = value
            If _printDocument Is Nothing Or value = "" Then
                PaperSize = 0
            Else
                Dim sl As IEnumerable(Of Integer) = _printDocument.PrinterSettings.PaperSizes.Cast(Of System.Drawing.Printing.PaperSize)().Where(Function(ps) ps.PaperName.Equals(value, StringComparison.OrdinalIgnoreCase)).Select(Function(ps) ps.RawKind)
                ' Names are matched case-insensitively and the first match wins; an unknown name
                ' leaves PaperSize unchanged.
                If sl.Count > 0 Then
                    PaperSize = sl(0)
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' In this class the event is raised only from the Width and Height setters, each announcing
    ''' the other dimension after rescaling it.
    ''' </summary>
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Passes the property name exactly as given, so callers must spell it like the property, e.g.
    ''' "Height".
    ''' </summary>
    Private Sub NotifyPropertyChanged(ByVal info As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(info))
    End Sub

End Class
