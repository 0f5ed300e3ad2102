' Stand-in for DevComponents.Editors.DateTimeAdv.DateTimeInput (DevComponents.DotNetBar2): a date
' picker whose Value may be empty (Date.MinValue), with the drop-down calendar's and buttons'
' settings kept as given. Also the style enumerations and style members it is set up with.
Imports System.Drawing
Imports System.Windows.Forms

Namespace DevComponents.DotNetBar

    Public Enum eDotNetBarStyle
        OfficeXP
        Office2003
        VS2005
        Office2007
        StyleManagerControlled
    End Enum

    Public Enum eColorSchemePart
        None
        BarBackground
        BarBackground2
        BarDockedBorder
    End Enum

    Public Enum eStyleBorderType
        None
        SingleLine
    End Enum

    Public Enum eShortcut
        None
        AltDown
    End Enum

    Public Class LocalizeEventArgs
        Inherits EventArgs
        Public Property Key As String
        Public Property LocalizedValue As String
        Public Property Handled As Boolean
    End Class

    Public Delegate Sub DotNetBarManager_LocalizeStringEventHandler(sender As Object, e As LocalizeEventArgs)

    Partial Public Class ElementStyle
        Public Property BackColorSchemePart As eColorSchemePart
        Public Property BackColor2SchemePart As eColorSchemePart
        Public Property BorderTop As eStyleBorderType
        Public Property BorderTopColorSchemePart As eColorSchemePart
        Public Property BorderTopWidth As Integer
        Public Property BorderColor As Color = Color.Empty
        Public Property BorderColor2 As Color = Color.Empty
    End Class

    Public Class ElementStyleClassKeys
        Public Const DateTimeInputBackgroundKey As String = "DateTimeInputBackground"
    End Class

End Namespace

Namespace DevComponents.Editors

    Public Class InputButtonSettings
        Public Property Visible As Boolean
        Public Property Shortcut As DevComponents.DotNetBar.eShortcut
    End Class

End Namespace

Namespace DevComponents.Editors.DateTimeAdv

    Public Class MonthCalendarAdv
        Public Property AnnuallyMarkedDates As Date() = {}
        Public Property MarkedDates As Date() = {}
        Public Property MonthlyMarkedDates As Date() = {}
        Public Property WeeklyMarkedDays As DayOfWeek() = {}
        Public Property BackgroundStyle As New DevComponents.DotNetBar.ElementStyle
        Public Property CommandsBackgroundStyle As New DevComponents.DotNetBar.ElementStyle
        Public Property NavigationBackgroundStyle As New DevComponents.DotNetBar.ElementStyle
        Public Property CalendarDimensions As New Size(1, 1)
        Public Property ClearButtonVisible As Boolean
        Public Property TodayButtonVisible As Boolean
        Public Property ShowWeekNumbers As Boolean
        Public Property DisplayMonth As Date = Date.Today
        Public Property FirstDayOfWeek As DayOfWeek = DayOfWeek.Monday
    End Class

    Public Class DateTimeInput
        Inherits DateTimePicker

        Private _empty As Boolean

        Public Sub New()
            ShowCheckBox = True
        End Sub

        Public ReadOnly Property BackgroundStyle As New DevComponents.DotNetBar.ElementStyle
        Public ReadOnly Property ButtonClear As New DevComponents.Editors.InputButtonSettings
        Public ReadOnly Property ButtonDropDown As New DevComponents.Editors.InputButtonSettings
        Public ReadOnly Property MonthCalendar As New MonthCalendarAdv
        Public Property IsPopupCalendarOpen As Boolean
        Public Property Style As DevComponents.DotNetBar.eDotNetBarStyle

        Public Event LocalizeString As DevComponents.DotNetBar.DotNetBarManager_LocalizeStringEventHandler

        ''' <summary>The date, or Date.MinValue when the input is empty (its check box cleared).</summary>
        Public Shadows Property Value As Date
            Get
                If _empty OrElse Not Checked Then Return Date.MinValue
                Return MyBase.Value
            End Get
            Set(v As Date)
                Dim wasEmpty = _empty
                _empty = v < MinDate OrElse v > MaxDate
                If _empty Then
                    Checked = False
                    If Not wasEmpty Then OnValueChanged(EventArgs.Empty)
                Else
                    Checked = True
                    MyBase.Value = v
                End If
            End Set
        End Property

        Protected Overrides Sub OnValueChanged(e As EventArgs)
            If Checked Then _empty = False
            MyBase.OnValueChanged(e)
        End Sub

        ''' <summary>Asks the owner for a caption of the control (e.g. "monthcalendar_todaybutton").</summary>
        Protected Function Localize(key As String, text As String) As String
            Dim e As New DevComponents.DotNetBar.LocalizeEventArgs With {.Key = key, .LocalizedValue = text}
            RaiseEvent LocalizeString(Me, e)
            Return If(e.Handled, e.LocalizedValue, text)
        End Function

    End Class

End Namespace

Namespace DevComponents.DotNetBar.Rendering

    Public Enum eOffice2007ColorScheme
        Blue
        Black
        Silver
    End Enum

    Public Class GradientColorTable
        Public Property Start As Color
        Public Property [End] As Color
        Public Property GradientAngle As Integer = 90
        Public Sub New()
        End Sub
        Public Sub New(color As Color)
            Start = color
        End Sub
        Public Sub New(start As Color, [end] As Color)
            Me.Start = start
            Me.End = [end]
        End Sub
    End Class

    Public Class LinearGradientColorTable
        Inherits GradientColorTable
        Public Sub New(color As Color)
            MyBase.New(color)
        End Sub
        Public Sub New(start As Color, [end] As Color)
            MyBase.New(start, [end])
        End Sub
    End Class

    Public Class SideBarColorTable
        Public Property Background As LinearGradientColorTable
        Public Property SideBarPanelItemMouseOver As GradientColorTable
    End Class

    Public Class ColorScheme
        Public Property BarBackground As Color
        Public Property BarBackground2 As Color
        Public Property BarDockedBorder As Color
    End Class

    Public Class Office2007ButtonItemStateColorTable
        Public Property Text As Color
        Public Property ExpandLight As Color
        Public Property ExpandBackground As Color
        Public Property OuterBorderWidth As Integer = 1
        Public Property TopBackground As LinearGradientColorTable
        Public Property TopBackgroundHighlight As LinearGradientColorTable
        Public Property BottomBackground As LinearGradientColorTable
        Public Property BottomBackgroundHighlight As LinearGradientColorTable
        Public Property OuterBorder As LinearGradientColorTable
        Public Property InnerBorder As LinearGradientColorTable
    End Class

    Public Class Office2007ButtonItemColorTable
        Public ReadOnly Property [Default] As New Office2007ButtonItemStateColorTable
        Public ReadOnly Property MouseOver As New Office2007ButtonItemStateColorTable
        Public ReadOnly Property Pressed As New Office2007ButtonItemStateColorTable
        Public ReadOnly Property Checked As New Office2007ButtonItemStateColorTable
    End Class

    ''' <summary>Named styles; a name asked for the first time gets a new style.</summary>
    Public Class ElementStyleDictionary
        Inherits Dictionary(Of String, ElementStyle)
        Default Public Shadows ReadOnly Property Item(key As String) As ElementStyle
            Get
                If Not ContainsKey(key) Then MyBase.Item(key) = New ElementStyle With {.Name = key}
                Return MyBase.Item(key)
            End Get
        End Property
    End Class

    Public Class Office2007ColorTable
        Public ReadOnly Property ColorScheme As eOffice2007ColorScheme
        Public ReadOnly Property SideBar As New SideBarColorTable
        Public ReadOnly Property LegacyColors As New ColorScheme
        Public ReadOnly Property ButtonItemColors As New List(Of Office2007ButtonItemColorTable) From {New Office2007ButtonItemColorTable}
        Public ReadOnly Property StyleClasses As New ElementStyleDictionary
        Public Sub New(scheme As eOffice2007ColorScheme)
            ColorScheme = scheme
        End Sub
    End Class

    Public Class BaseRenderer
    End Class

    Public Class Office2007Renderer
        Inherits BaseRenderer
        Public Property ColorTable As New Office2007ColorTable(eOffice2007ColorScheme.Blue)
    End Class

End Namespace

Namespace DevComponents.DotNetBar

    Public Class GlobalManager
        Public Shared Property Renderer As Rendering.BaseRenderer = New Rendering.Office2007Renderer
    End Class

End Namespace
