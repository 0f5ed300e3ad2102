' Replaces the sheet format on each sheet of the active SOLIDWORKS drawing with a template chosen
' by that sheet's paper size. Run checks the variable holding the SldWorks object, the active
' document and that the document is a drawing. It then stores the run context in _context and
' hands the drawing to ExchangeDrawingsSheetFormat. That method walks the sheet names, maps each
' paper size to one of the six Format properties, and resolves and completes the path through
' _context. It then reapplies the sheet's own size, scale and projection settings together with
' the new template through SetupSheet5. Sheets with no mapped format are logged and skipped, while
' a missing template file or a failed setup throws.
Imports QuateTor.Interfaces
Imports System.ComponentModel
Imports System.IO
Imports System.Reflection
Imports SolidWorks.Interop.swconst

<Action("{8CA4F3F2-61F6-4FBA-A071-F81931DEC261}",
        Name:="ReplaceSheetFormat",
        Title:="ReplaceSheetFormat_Title",
        Description:="ReplaceSheetFormat_Description",
        Category:="Beta\SOLIDWORKS",
        Position:=0,
        AllowSubAction:=False,
        UseTimeout:=True)>
Public Class ReplaceSheetFormat
    Implements IAction
#Region "Input"
#Region "SolidWorks"
    ''' <summary>
    ''' Name of the context variable expected to hold the SldWorks object. Run looks it up with
    ''' _context.Variable.Get.
    ''' </summary>
    Private _SolidWorks As String = "SOLIDWORKS"

    <CategoryOrderAttribute("Global_Category_Input", 1)>
    <DisplayName("Global_SolidWorks_DisplayName")>
    <Description("Global_SolidWorks_Description")>
    <DefaultValue("SOLIDWORKS")>
    <PropertyOrder(1)>
    <Variable(True)>
    <RequiredAttribute>
    Public Property SolidWorks As String
        Get
            Return _SolidWorks
        End Get
        Set(value As String)
            _SolidWorks = value
        End Set
    End Property
#End Region

#Region "FormatA0"
    ''' <summary>
    ''' Template for sheets whose paper size is swDwgPaperA0size. Like the other Format properties,
    ''' it goes through Variable.Resolve and then PathCompletion, and a sheet is skipped only when
    ''' that chain returns an empty string.
    ''' </summary>
    Private _FormatA0 As String = String.Empty

    <CategoryOrderAttribute("Global_Category_Input", 1)>
    <DisplayName("ReplaceSheetFormat_FormatA0_DisplayName")>
    <Description("ReplaceSheetFormat_FormatA0_Description")>
    <PropertyOrder(2)>
    <Variable(False)>
    Public Property FormatA0 As String
        Get
            Return _FormatA0
        End Get
        Set(value As String)
            _FormatA0 = value
        End Set
    End Property
#End Region

#Region "FormatA1"
    Private _FormatA1 As String = String.Empty

    <CategoryOrderAttribute("Global_Category_Input", 1)>
    <DisplayName("ReplaceSheetFormat_FormatA1_DisplayName")>
    <Description("ReplaceSheetFormat_FormatA1_Description")>
    <PropertyOrder(3)>
    <Variable(False)>
    Public Property FormatA1 As String
        Get
            Return _FormatA1
        End Get
        Set(value As String)
            _FormatA1 = value
        End Set
    End Property
#End Region

#Region "FormatA2"
    Private _FormatA2 As String = String.Empty

    <CategoryOrderAttribute("Global_Category_Input", 1)>
    <DisplayName("ReplaceSheetFormat_FormatA2_DisplayName")>
    <Description("ReplaceSheetFormat_FormatA2_Description")>
    <PropertyOrder(4)>
    <Variable(False)>
    Public Property FormatA2 As String
        Get
            Return _FormatA2
        End Get
        Set(value As String)
            _FormatA2 = value
        End Set
    End Property
#End Region

#Region "FormatA3"
    Private _FormatA3 As String = String.Empty

    <CategoryOrderAttribute("Global_Category_Input", 1)>
    <DisplayName("ReplaceSheetFormat_FormatA3_DisplayName")>
    <Description("ReplaceSheetFormat_FormatA3_Description")>
    <PropertyOrder(5)>
    <Variable(False)>
    Public Property FormatA3 As String
        Get
            Return _FormatA3
        End Get
        Set(value As String)
            _FormatA3 = value
        End Set
    End Property
#End Region

#Region "FormatA4q"
    ''' <summary>
    ''' Used for swDwgPaperA4size, while FormatA4h below is used for swDwgPaperA4sizeVertical, so
    ''' the two A4 orientations can take different templates.
    ''' </summary>
    Private _FormatA4q As String = String.Empty

    <CategoryOrderAttribute("Global_Category_Input", 1)>
    <DisplayName("ReplaceSheetFormat_FormatA4q_DisplayName")>
    <Description("ReplaceSheetFormat_FormatA4q_Description")>
    <PropertyOrder(6)>
    <Variable(False)>
    Public Property FormatA4q As String
        Get
            Return _FormatA4q
        End Get
        Set(value As String)
            _FormatA4q = value
        End Set
    End Property
#End Region

#Region "FormatA4h"
    Private _FormatA4h As String = String.Empty

    <CategoryOrderAttribute("Global_Category_Input", 1)>
    <DisplayName("ReplaceSheetFormat_FormatA4h_DisplayName")>
    <Description("ReplaceSheetFormat_FormatA4h_Description")>
    <PropertyOrder(7)>
    <Variable(False)>
    Public Property FormatA4h As String
        Get
            Return _FormatA4h
        End Get
        Set(value As String)
            _FormatA4h = value
        End Set
    End Property
#End Region

#End Region

#Region "Options"
    ''' <summary>
    ''' Passed as the last argument of both SetupSheet5 calls, so it also applies to the
    ''' intermediate dummy-format step.
    ''' </summary>
    Private _DeleteModifiedNotes As Boolean = False
    <CategoryOrderAttribute("Global_Category_Options", 1)>
    <DisplayName("ReplaceSheetFormat_DeleteModifiedNotes_DisplayName")>
    <Description("ReplaceSheetFormat_DeleteModifiedNotes_Description")>
    <PropertyOrder(1)>
    Public Property DeleteModifiedNotes As Boolean
        Get
            Return _DeleteModifiedNotes
        End Get
        Set(value As Boolean)
            _DeleteModifiedNotes = value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Assigned at the start of Run and read by ExchangeDrawingsSheetFormat for variable
    ''' resolution, path completion and logging. That method therefore relies on Run having set it
    ''' first.
    ''' </summary>
    Private _context As IRunContext

    Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run

        _context = context

        ' Check if the variable was entered
        If String.IsNullOrEmpty(SolidWorks) Then
            Throw New ApplicationException(My.Resources.Language.Global_Msg_NoVariableForSolidWorks)
        End If

        ' Check if the variable contains an object
        If _context.Variable.Get(SolidWorks) Is Nothing Then
            Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoRunningSolidWorksInVariable, SolidWorks))
        End If

        ' Check if the object is an Solidworks object
        Dim swApp As SolidWorks.Interop.sldworks.SldWorks
        Dim swDraw As SolidWorks.Interop.sldworks.DrawingDoc
        Try
            swApp = _context.Variable.Get(SolidWorks)
        Catch ex As Exception
            Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoSolidWorksInVariable, SolidWorks))
        End Try

        ' Check if there is a active document
        Dim swModel As SolidWorks.Interop.sldworks.ModelDoc2 = swApp.ActiveDoc
        If swModel Is Nothing Then
            Throw New ApplicationException(My.Resources.Language.Global_Msg_NoDocumentOpen)
        End If

        ' Check if the documents is a drawing
        If Not swModel.GetType = swDocumentTypes_e.swDocDRAWING Then
            Throw New ApplicationException(My.Resources.Language.ReplaceSheetFormat_Msg_NoDrawingActive)
        End If

        ' The assignment relies on the document also being a DrawingDoc, which the type check
        ' above establishes.
        swDraw = swModel
        ExchangeDrawingsSheetFormat(swDraw)
    End Sub

#Region "ExchangeDrawingsSheetFormat"
    Private Sub ExchangeDrawingsSheetFormat(swDrw As SolidWorks.Interop.sldworks.DrawingDoc)
        ' define variable
        Dim aSheetNames As String() = swDrw.GetSheetNames
        ' Remembered so the originally active sheet can be reactivated, because ActivateSheet
        ' below switches the active sheet for each sheet processed.
        Dim StartSheet As String = CType(swDrw.GetCurrentSheet, SolidWorks.Interop.sldworks.Sheet).GetName
        For Each Sheet As String In aSheetNames
            ' Activate Sheet
            swDrw.ActivateSheet(Sheet)
            ' GetProperties returns the sheet's settings as Doubles. Index 0 is read as the paper
            ' size and indices 2 to 6 as scale numerator, scale denominator, first-angle flag,
            ' width and height, and the sheet is set up again from these same values.
            Dim aSheetProperties As Double() = swDrw.Sheet(Sheet).GetProperties
            Dim PaperSize As swDwgPaperSizes_e = aSheetProperties(0)
            Dim aTemplate As String = swDrw.Sheet(Sheet).GetTemplateName
            Dim Visibility As Boolean = swDrw.Sheet(Sheet).SheetFormatVisible
            ' New format for the sheet
            Dim NewTemplate As String = String.Empty
            ' Check paper size
            Select Case PaperSize
                Case swDwgPaperSizes_e.swDwgPaperA0size
                    ' A0-Format
                    NewTemplate = _context.PathCompletion(_context.Variable.Resolve(FormatA0))
                Case swDwgPaperSizes_e.swDwgPaperA1size
                    ' A1-Format
                    NewTemplate = _context.PathCompletion(_context.Variable.Resolve(FormatA1))
                Case swDwgPaperSizes_e.swDwgPaperA2size
                    ' A2-Format
                    NewTemplate = _context.PathCompletion(_context.Variable.Resolve(FormatA2))
                Case swDwgPaperSizes_e.swDwgPaperA3size
                    ' A3-Format
                    NewTemplate = _context.PathCompletion(_context.Variable.Resolve(FormatA3))
                Case swDwgPaperSizes_e.swDwgPaperA4size
                    ' A4-Format Querformat
                    NewTemplate = _context.PathCompletion(_context.Variable.Resolve(FormatA4q))
                Case swDwgPaperSizes_e.swDwgPaperA4sizeVertical
                    ' A4-Format Hochformat
                    NewTemplate = _context.PathCompletion(_context.Variable.Resolve(FormatA4h))
            End Select

            ' Is there a format defined?
            If String.IsNullOrEmpty(NewTemplate) Then
                _context.Log(IRunContext.LogLevel.Info, My.Resources.Language.ReplaceSheetFormat_Msg_NoSheetFormatDefined)
                Continue For
            End If

            ' Get the start folder
            Dim currentLocation As String
            Dim DummySheetFormatInFolder As String
            ' The dummy format is looked up in a SOLIDWORKS subfolder beside the executing
            ' assembly. CodeBase is a URI, so its LocalPath is taken to get a file path.
            currentLocation = Path.GetDirectoryName(Path.GetFullPath(New Uri(Assembly.GetExecutingAssembly().CodeBase).LocalPath))
            DummySheetFormatInFolder = Path.Combine(currentLocation, "SOLIDWORKS\" + "dummy.slddrt")

            ' same Format in that case nested
            If String.Compare(NewTemplate, aTemplate, True) = 0 Then
                If Not File.Exists(DummySheetFormatInFolder) Then
                    Throw New ApplicationException(String.Format(My.Resources.Language.ReplaceSheetFormat_Msg_SheetFormatNotExists, DummySheetFormatInFolder))
                End If
                ' The paper size, scale, projection and dimensions are passed back unchanged. The
                ' template-type argument is always swDwgTemplateCustom, and the template path
                ' comes from the dummy file.
                swDrw.SetupSheet5(Sheet,
                                  aSheetProperties(0),
                                  swDwgTemplateData_e.swDwgTemplateCustom,
                                  aSheetProperties(2), ' Scale numerator
                                  aSheetProperties(3), ' Scale denominator
                                  CBool(aSheetProperties(4)), ' First angle
                                  DummySheetFormatInFolder, ' template
                                  aSheetProperties(5), ' Width
                                  aSheetProperties(6), ' Height
                                  swDrw.Sheet(Sheet).CustomPropertyView, ' View
                                  DeleteModifiedNotes)
            End If

            ' This check comes after the dummy step. When the target file is missing but matches
            ' the current template name, the sheet already carries the dummy format when this
            ' throws.
            If Not File.Exists(NewTemplate) Then
                Throw New ApplicationException(String.Format(My.Resources.Language.ReplaceSheetFormat_Msg_SheetFormatNotExists, NewTemplate))
            End If

            ' A True return logs success at Info level. False throws, and the remaining sheets are
            ' not processed, while earlier sheets keep their new formats.
            If swDrw.SetupSheet5(Sheet,
                                 aSheetProperties(0),
                                 swDwgTemplateData_e.swDwgTemplateCustom,
                                 aSheetProperties(2), ' Scale numerator
                                 aSheetProperties(3), ' Scale denominator
                                 CBool(aSheetProperties(4)), ' First angle
                                 NewTemplate, ' template
                                 aSheetProperties(5), ' Width
                                 aSheetProperties(6), ' Height
                                 swDrw.Sheet(Sheet).CustomPropertyView, ' View
                                 DeleteModifiedNotes) Then

                _context.Log(IRunContext.LogLevel.Info, My.Resources.Language.ReplaceSheetFormat_Msg_SheetFormatSetSuccessfully)
            Else
                Throw New ApplicationException(My.Resources.Language.ReplaceSheetFormat_Msg_SheetFormatSetError)
            End If

            ' Runs after each sheet that reaches this point, so the starting sheet is reactivated
            ' and the drawing is force-rebuilt once per processed sheet.
            swDrw.ActivateSheet(StartSheet)
            CType(swDrw, SolidWorks.Interop.sldworks.ModelDoc2).ForceRebuild3(True)
        Next
    End Sub
#End Region

End Class
