' Applies a set of PDF export preferences to a running SOLIDWORKS application held in a run
' variable. Each public option property holds one setting, with its initial value matching its
' DefaultValue attribute, and the attributes order the options for display. Run reads the variable
' name from SolidWorks, rejects a missing name or a missing object, and then writes every option
' to the application under its matching preference id.
Imports System.ComponentModel
Imports QuateTor.Interfaces
Imports QuateTor.Interfaces.CategoryOrderAttribute
Imports QuateTor.Interfaces.ActionAttribute
Imports SolidWorks.Interop.sldworks

''' <summary>
''' Declares the action to the host with a fixed GUID and with its name, title, description and
''' category strings; Position places it within that category.
''' </summary>
<Interfaces.ActionAttribute(
"{1378339D-614C-4E15-B67F-66E4F42B9DAA}",
Name := "PDFExportoptions",
Title := "PDFExportoptions_Title",
Description := "PDFExportoptions_Description",
Category := "Global_Category_SolidWorksOptions",
UseTimeout := True,
Position := 1
)>
Public Class PDFExportoptions
    Implements Interfaces.IAction

    ''' <summary>
    ''' These are the preference ids passed to SetUserPreferenceToggle or
    ''' SetUserPreferenceIntegerValue in Run, one for each option property, as the comment above
    ''' each property records. The two Dpi ids take integers and the rest take Booleans.
    ''' </summary>
    Private Const swPDF_Colour As Integer = 323
    Private Const swPDF_EmbedFonts As Integer = 324
    Private Const swPDF_HighQuality As Integer = 325
    Private Const swPDF_PrintHeader As Integer = 326
    Private Const swPDF_PrintLineWeight As Integer = 327
    Private Const swPDF_IncludeLayers As Integer = 581
    Private Const swPDF_GeometryDpi As Integer = 534
    Private Const swPDF_OleDpi As Integer = 535
    Private Const swPDF_ShadedEdgesHighQuality As Integer = 720
    Private Const swPDF_IncludeDrawingsPaperColor As Integer = 773
    Private Const swPDF_IncludeBookmark As Integer = 673

    ''' <summary>
    ''' Holds the name of the run variable that contains the SldWorks object, not the object itself.
    ''' The initial value matches the DefaultValue attribute, so an untouched action looks up the
    ''' same variable.
    ''' </summary>
    Private _SolidWorks As String =  "SOLIDWORKS"

    ''' <summary>
    ''' Marked as required, but Run still rejects Nothing or an empty string itself before any
    ''' lookup.
    ''' </summary>
    <Interfaces.CategoryOrderAttribute(
    "Global_Category_Input",
    CategoryPosition.Second
    )>
    <DisplayName("Global_SolidWorks_DisplayName")>
    <Description("Global_SolidWorks_Description")>
    <DefaultValue("SOLIDWORKS")>
    <Interfaces.PropertyOrderAttribute(1)>
    <Interfaces.VariableAttribute(True)>
    <Interfaces.RequiredAttribute()>
    Public Property SolidWorks As String
        Get
            Return Me._SolidWorks
        End Get
        Set(ByVal value As String)
            Me._SolidWorks = value
        End Set
    End Property

    'swPDF_Colour
    <Interfaces.CategoryOrderAttribute(
    "Global_Category_Options",
    CategoryPosition.Third
    )>
    <DisplayName("PDFExportoptions_InColour_DisplayName")>
    <Description("PDFExportoptions_InColour_Description")>
    <DefaultValue(True)>
    <Interfaces.PropertyOrderAttribute(1)>
    Public Property InColour As Boolean = True

    'swPDF_EmbedFonts
    <Interfaces.CategoryOrderAttribute(
    "Global_Category_Options",
    CategoryPosition.Third
    )>
    <DisplayName("PDFExportoptions_EmbedFonts_DisplayName")>
    <Description("PDFExportoptions_EmbedFonts_Description")>
    <DefaultValue(True)>
    <Interfaces.PropertyOrderAttribute(2)>
    Public Property EmbedFonts As Boolean = True

    'swPDF_HighQuality
    <Interfaces.CategoryOrderAttribute(
    "Global_Category_Options",
    CategoryPosition.Third
    )>
    <DisplayName("PDFExportoptions_HighQuality_DisplayName")>
    <Description("PDFExportoptions_HighQuality_Description")>
    <DefaultValue(False)>
    <Interfaces.PropertyOrderAttribute(3)>
    Public Property HighQuality As Boolean = False

    'swPDF_GeometryDpi
    <Interfaces.CategoryOrderAttribute(
    "Global_Category_Options",
    CategoryPosition.Third
    )>
    <DisplayName("PDFExportoptions_GeometryDpi_DisplayName")>
    <Description("PDFExportoptions_GeometryDpi_Description")>
    <DefaultValue(Resolution.Dpi96)>
    <Interfaces.PropertyOrderAttribute(4)>
    Public Property GeometryDpi As Resolution = Resolution.Dpi96

    'swPDF_OleDpi
    <Interfaces.CategoryOrderAttribute(
    "Global_Category_Options",
    CategoryPosition.Third
    )>
    <DisplayName("PDFExportoptions_OleDpi_DisplayName")>
    <Description("PDFExportoptions_OleDpi_Description")>
    <DefaultValue(Resolution.Dpi96)>
    <Interfaces.PropertyOrderAttribute(5)>
    Public Property OleDpi As Resolution = Resolution.Dpi96

    'swPDF_ShadedEdgesHighQuality
    <Interfaces.CategoryOrderAttribute(
    "Global_Category_Options",
    CategoryPosition.Third
    )>
    <DisplayName("PDFExportoptions_ShadedEdgesHighQuality_DisplayName")>
    <Description("PDFExportoptions_ShadedEdgesHighQuality_Description")>
    <DefaultValue(False)>
    <Interfaces.PropertyOrderAttribute(6)>
    Public Property ShadedEdgesHighQuality As Boolean = False

    'swPDF_PrintHeader
    <Interfaces.CategoryOrderAttribute(
    "Global_Category_Options",
    CategoryPosition.Third
    )>
    <DisplayName("PDFExportoptions_PrintHeader_DisplayName")>
    <Description("PDFExportoptions_PrintHeader_Description")>
    <DefaultValue(False)>
    <Interfaces.PropertyOrderAttribute(7)>
    Public Property PrintHeader As Boolean = False

    'swPDF_PrintLineWeight
    <Interfaces.CategoryOrderAttribute(
    "Global_Category_Options",
    CategoryPosition.Third
    )>
    <DisplayName("PDFExportoptions_PrintLineWeights_DisplayName")>
    <Description("PDFExportoptions_PrintLineWeights_Description")>
    <DefaultValue(True)>
    <Interfaces.PropertyOrderAttribute(8)>
    Public Property PrintLineWeights As Boolean = True

    'swPDF_IncludeLayers
    <Interfaces.CategoryOrderAttribute(
    "Global_Category_Options",
    CategoryPosition.Third
    )>
    <DisplayName("PDFExportoptions_IncludeLayers_DisplayName")>
    <Description("PDFExportoptions_IncludeLayers_Description")>
    <DefaultValue(False)>
    <Interfaces.PropertyOrderAttribute(9)>
    Public Property IncludeLayers As Boolean = False

    'swPDF_IncludeDrawingsPaperColor
    <Interfaces.CategoryOrderAttribute(
    "Global_Category_Options",
    CategoryPosition.Third
    )>
    <DisplayName("PDFExportoptions_IncludeDrawingsPaperColor_DisplayName")>
    <Description("PDFExportoptions_IncludeDrawingsPaperColor_Description")>
    <DefaultValue(False)>
    <Interfaces.PropertyOrderAttribute(10)>
    Public Property IncludeDrawingsPaperColor As Boolean = False

    'swPDF_IncludeBookmark
    <Interfaces.CategoryOrderAttribute(
    "Global_Category_Options",
    CategoryPosition.Third
    )>
    <DisplayName("PDFExportoptions_IncludeBookmarks_DisplayName")>
    <Description("PDFExportoptions_IncludeBookmarks_Description")>
    <DefaultValue(False)>
    <Interfaces.PropertyOrderAttribute(11)>
    Public Property IncludeBookmarks As Boolean = False

    ''' <summary>
    ''' Validates the variable name, fetches the application and then pushes all eleven options.
    ''' Every check comes before the first write, so a failed lookup leaves the preferences
    ''' unchanged.
    ''' </summary>
    Public Sub Run(ByVal context As IRunContext, ByVal options As IRunOptions) Implements Interfaces.IAction.Run

        Dim iGeometryDpi As Integer = Convert.ToInt32(context.Variable.Get(GeometryDpi))
        Dim iOleDpi As Integer = Convert.ToInt32(context.Variable.Get(OleDpi))

        ' An empty name gets the no-variable message, which differs from the message used when the
        ' name exists but holds nothing.
        If Me.SolidWorks Is Nothing OrElse Me.SolidWorks.Length = 0 Then
            Throw New ApplicationException(My.Resources.Language.Global_Msg_NoVariableForSolidWorks)
        End If

        ' A name that resolves to Nothing gets the no-running-SolidWorks message, with the name
        ' formatted in so the user sees which variable was empty.
        If context.Variable.Get(Me.SolidWorks) Is Nothing Then
            Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoRunningSolidWorksInVariable, Me.SolidWorks))
        End If

        Dim SwApp As SldWorks
        Try
            ' The fetched value is assigned to an SldWorks reference. Any exception from this
            ' lookup or assignment, for instance a stored value of another type, is rethrown as an
            ' ApplicationException naming the variable.
            SwApp = context.Variable.Get(Me.SolidWorks)
        Catch ex As Exception
            Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoSolidWorksInVariable, Me.SolidWorks))
        End Try

        ' Each Boolean option is sent as a toggle under its own id. If a call throws partway
        ' through, the preferences written before it stay applied.
        SwApp.SetUserPreferenceToggle(swPDF_Colour, InColour)
        SwApp.SetUserPreferenceToggle(swPDF_EmbedFonts, EmbedFonts)
        SwApp.SetUserPreferenceToggle(swPDF_HighQuality, HighQuality)
        SwApp.SetUserPreferenceToggle(swPDF_PrintHeader, PrintHeader)
        SwApp.SetUserPreferenceToggle(swPDF_PrintLineWeight, PrintLineWeights)
        SwApp.SetUserPreferenceToggle(swPDF_IncludeLayers, IncludeLayers)
        ' The enum is passed as its underlying Integer, so Dpi300 sets the preference to 300.
        SwApp.SetUserPreferenceIntegerValue(swPDF_GeometryDpi, GeometryDpi)
        SwApp.SetUserPreferenceIntegerValue(swPDF_OleDpi, OleDpi)
        SwApp.SetUserPreferenceToggle(swPDF_ShadedEdgesHighQuality, ShadedEdgesHighQuality)
        SwApp.SetUserPreferenceToggle(swPDF_IncludeDrawingsPaperColor, IncludeDrawingsPaperColor)
        SwApp.SetUserPreferenceToggle(swPDF_IncludeBookmark, IncludeBookmarks)

    End Sub

    'Creating the Enum List
    Enum Resolution
        ''' <summary>
        ''' Each member's value equals the DPI it names, and its Description holds the same number
        ''' as text, so the label shown and the integer sent match.
        ''' </summary>
        <Description("96")> Dpi96 = 96
        <Description("200")> Dpi200 = 200
        <Description("300")> Dpi300 = 300
        <Description("600")> Dpi600 = 600
    End Enum

End Class
