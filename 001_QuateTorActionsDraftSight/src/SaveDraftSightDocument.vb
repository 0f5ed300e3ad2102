' Saves the active document of a DraftSight application that an earlier action stored in a
' run-context variable. A blank resolved path saves in place, while any other path uses SaveAs2
' with the chosen format. A nonzero save code raises an exception, and success logs the document's
' path.
Imports QuateTor.Interfaces
Imports System.ComponentModel
Imports DraftSight.Interop.dsAutomation

<ActionAttribute("{BDE9B3A7-0AAF-447C-BBC1-8BF846F29124}", Name:="Save Draftsight Document",
  Title:="DraftSight_SaveDSDoc_Title", Description:="DraftSight_SaveDSDoc_Description", Category:="Global_Category_DraftSightDocument",
  Position:=2, UseTimeout:=True)>
Public Class SaveDraftSightDocument
  Implements IAction

  <CategoryOrder("Global_Category_Input", 1), DisplayName("Global_DraftSight_DisplayName"), Description("Global_DraftSight_Description"), DefaultValue("DraftSight"), PropertyOrder(1), Variable(True), Required> Public Property DraftSight As String = "DraftSight"
  ''' <summary>
  ''' Resolved through the context before use; a blank result selects an in-place save rather than
  ''' failing.
  ''' </summary>
  <CategoryOrder("Global_Category_Input", 1), DisplayName("DraftSight_SaveDSDoc_DocumentPath_DisplayName"), Description("DraftSight_SaveDSDoc_DocumentPath_Description"), PropertyOrder(2), Variable(False), Required> Public Property DocumentPath As String
  ''' <summary>
  ''' DefaultValue(0) matches R2010_Default, whose value is 0.
  ''' </summary>
  <CategoryOrder("Global_Category_Options", 2), DisplayName("DraftSight_SaveDSDoc_SaveAsOption_DisplayName"), Description("DraftSight_SaveDSDoc_SaveAsOption_Description"), DefaultValue(0), PropertyOrder(1)> Public Property SaveAsOption As DocumentSaveAsOption_e = DocumentSaveAsOption_e.R2010_Default

  Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run
    ' Rejects an empty variable name before any lookup; the message is formatted with that empty
    ' name.
    If (DraftSight Is Nothing OrElse DraftSight.Length = 0) Then Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoRunningDraftSightInVariable, DraftSight))

    ' A stored value that can't be cast to Application throws here, before the Nothing check
    ' below.
    Dim dsApp = CType(context.Variable.Get(DraftSight), Application)
    If dsApp Is Nothing Then Throw New ApplicationException(My.Resources.Language.Global_Msg_NoRunningDraftSightInVariable)

    Dim FilePath = context.Variable.Resolve(DocumentPath)
    Dim dsDoc = dsApp.GetActiveDocument()
    If dsDoc Is Nothing Then Throw New ApplicationException(My.Resources.Language.DraftSight_OpenDSDoc_Msg_DocumentCouldNotBeFound)
    Dim saveError As dsDocumentSaveError_e
    If (String.IsNullOrWhiteSpace(FilePath)) Then
      ' Save returns its error code directly, while SaveAs2 reports it through the last ByRef
      ' argument; both paths fill saveError.
      saveError = dsDoc.Save()
    Else
      ' Only the numeric value of SaveAsOption reaches SaveAs2, so this enum's numbers must match
      ' the interop's option values.
      dsDoc.SaveAs2(FilePath, SaveAsOption, True, saveError)
    End If
    ' Zero counts as success; any other code is inserted into the message so the failing value is
    ' visible.
    If (saveError <> 0) Then Throw New ApplicationException(String.Format(My.Resources.Language.DraftSight_SaveDSDoc_Msg_DocumentCouldNotBeSaved, saveError))

    ' The path is read after the save, so for SaveAs2 it is the document's path as DraftSight
    ' reports it at that point.
    context.Log(QuateTor.Interfaces.IRunContext.LogLevel.Trace, $"Document saved: {dsDoc.GetPathName()}")
  End Sub

  ''' <summary>
  ''' The Description strings are resource keys used for display, and members are listed by name,
  ''' not by value.
  ''' </summary>
  Public Enum DocumentSaveAsOption_e
    ''' <summary>
    ''' The leading underscore avoids the Visual Basic keyword Default; this member is 23 and
    ''' differs from R2010_Default, which is 0.
    ''' </summary>
    <Description("DraftSight_SaveDSDoc_SaveAsOption_Enum_Default")> _Default = 23
    <Description("DraftSight_SaveDSDoc_SaveAsOption_Enum_R12_ASCII_DXF")> R12_ASCII_DXF = 14
    <Description("DraftSight_SaveDSDoc_SaveAsOption_Enum_R12_BINARY_DXF")> R12_BINARY_DXF = 21
    <Description("DraftSight_SaveDSDoc_SaveAsOption_Enum_R12_DWG")> R12_DWG = 7
    <Description("DraftSight_SaveDSDoc_SaveAsOption_Enum_R13_ASCII_DXF")> R13_ASCII_DXF = 13
    <Description("DraftSight_SaveDSDoc_SaveAsOption_Enum_R13_BINARY_DXF")> R13_BINARY_DXF = 20
    <Description("DraftSight_SaveDSDoc_SaveAsOption_Enum_R13_DWG")> R13_DWG = 6
    <Description("DraftSight_SaveDSDoc_SaveAsOption_Enum_R14_ASCII_DXF")> R14_ASCII_DXF = 12
    <Description("DraftSight_SaveDSDoc_SaveAsOption_Enum_R14_BINARY_DXF")> R14_BINARY_DXF = 19
    <Description("DraftSight_SaveDSDoc_SaveAsOption_Enum_R14_DWG")> R14_DWG = 5
    <Description("DraftSight_SaveDSDoc_SaveAsOption_Enum_R2000_R2002_ASCII_DXF")> R2000_R2002_ASCII_DXF = 11
    <Description("DraftSight_SaveDSDoc_SaveAsOption_Enum_R2000_R2002_BINARY_DXF")> R2000_R2002_BINARY_DXF = 18
    <Description("DraftSight_SaveDSDoc_SaveAsOption_Enum_R2000_R2002_DWG")> R2000_R2002_DWG = 4
    <Description("DraftSight_SaveDSDoc_SaveAsOption_Enum_R2004_R2006_ASCII_DXF")> R2004_R2006_ASCII_DXF = 10
    <Description("DraftSight_SaveDSDoc_SaveAsOption_Enum_R2004_R2006_BINARY_DXF")> R2004_R2006_BINARY_DXF = 17
    <Description("DraftSight_SaveDSDoc_SaveAsOption_Enum_R2004_R2006_DWG")> R2004_R2006_DWG = 3
    <Description("DraftSight_SaveDSDoc_SaveAsOption_Enum_R2007_R2009_ASCII_DXF")> R2007_R2009_ASCII_DXF = 9
    <Description("DraftSight_SaveDSDoc_SaveAsOption_Enum_R2007_R2009_BINARY_DXF")> R2007_R2009_BINARY_DXF = 16
    <Description("DraftSight_SaveDSDoc_SaveAsOption_Enum_R2007_R2009_DWG")> R2007_R2009_DWG = 2
    <Description("DraftSight_SaveDSDoc_SaveAsOption_Enum_R2010_ASCII_DXF")> R2010_ASCII_DXF = 8
    <Description("DraftSight_SaveDSDoc_SaveAsOption_Enum_R2010_BINARY_DXF")> R2010_BINARY_DXF = 15
    <Description("DraftSight_SaveDSDoc_SaveAsOption_Enum_R2010_Default")> R2010_Default = 0
    <Description("DraftSight_SaveDSDoc_SaveAsOption_Enum_R2010_DWG")> R2010_DWG = 1
    <Description("DraftSight_SaveDSDoc_SaveAsOption_Enum_R2013_ASCII_DXF")> R2013_ASCII_DXF = 25
    <Description("DraftSight_SaveDSDoc_SaveAsOption_Enum_R2013_BINARY_DXF")> R2013_BINARY_DXF = 26
    <Description("DraftSight_SaveDSDoc_SaveAsOption_Enum_R2013_DWG")> R2013_DWG = 24
    <Description("DraftSight_SaveDSDoc_SaveAsOption_Enum_R2018_ASCII_DXF")> R2018_ASCII_DXF = 29
    <Description("DraftSight_SaveDSDoc_SaveAsOption_Enum_R2018_BINARY_DXF")> R2018_BINARY_DXF = 30
    <Description("DraftSight_SaveDSDoc_SaveAsOption_Enum_R2018_DWG")> R2018_DWG = 28
    <Description("DraftSight_SaveDSDoc_SaveAsOption_Enum_STANDARDS_DWS")> STANDARDS_DWS = 27
    <Description("DraftSight_SaveDSDoc_SaveAsOption_Enum_TEMPLATE_DWT")> TEMPLATE_DWT = 22
  End Enum

End Class
