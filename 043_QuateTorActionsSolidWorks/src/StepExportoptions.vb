' Writes STEP export preferences into a running SOLIDWORKS instance. The SolidWorks property names
' a context variable, and Run looks that variable up and casts it to SldWorks. It then pushes the
' version, the export style and three toggles as user preferences. Enum values are sent as their
' integers, so StepAp203 sends 203 and WireFrame sends 1.
Imports QuateTor.Interfaces
Imports System.ComponentModel

<QuateTor.Interfaces.Action("{44BA45C9-143C-4397-A65D-497224E94D25}", Name:="StepExportOptions", Title:="StepExportoptions_Title", Description:="StepExportoptions_Description", Category:="Global_Category_SolidWorksOptions", UseTimeout:=False, Position:=2)>
Public Class StepExportoptions
  Implements QuateTor.Interfaces.IAction

#Region "Nested Types..."

  ''' <summary>
  ''' Each value equals its AP number and is sent unchanged as the version preference.
  ''' </summary>
  Enum StepVersion
    <Description("StepExportoptions_StepAp203_Displayname")>
    StepAp203 = 203
    <Description("StepExportoptions_StepAp214_Displayname")>
    StepAp214 = 214
  End Enum

  ''' <summary>
  ''' The values 0, 1 and 2 are sent unchanged as the export-style preference.
  ''' </summary>
  Enum ExportMethod
    <Description("StepExportoptions_Surfacegeometry_Displayname")>
    Surfacegeometry = 0
    <Description("StepExportoptions_WireFrame_Displayname")>
    WireFrame = 1
    <Description("StepExportoptions_ExportSketchElements_Displayname")>
    ExportSketchElements = 2
  End Enum
#End Region


  ''' <summary>
  ''' Holds the name of a context variable, not the application object; the default looks up a
  ''' variable named SOLIDWORKS.
  ''' </summary>
  <CategoryOrder("Global_Category_Input", 1)>
  <DisplayName("Global_SolidWorks_DisplayName")>
  <Description("Global_SolidWorks_Description")>
  <DefaultValue("SOLIDWORKS")>
  <Variable(True)>
  <PropertyOrder(1)>
  <Required()>
  Public Property SolidWorks As String = "SOLIDWORKS"

  <CategoryOrder("Global_Category_Options", 2)>
  <DisplayName("StepExportoptions_Version_Displayname")>
  <Description("StepExportoptions_Version_Description")>
  <DefaultValue(StepVersion.StepAp203)>
  <PropertyOrder(1)>
  <Required()>
  Public Property Version As StepVersion = StepVersion.StepAp203

  <CategoryOrder("Global_Category_Options", 2)>
  <DisplayName("StepExportoptions_Exportstyle_Displayname")>
  <Description("StepExportoptions_Exportstyle_Description")>
  <PropertyOrder(2)>
  <Required()>
  Public Property Exportstyle As ExportMethod = ExportMethod.Surfacegeometry

  <CategoryOrder("Global_Category_Options", 2)>
  <DisplayName("StepExportoptions_ExportProperties_Displayname")>
  <Description("StepExportoptions_ExportProperties_Description")>
  <DefaultValue(True)>
  <PropertyOrder(3)>
  Public Property ExportProperties As Boolean = True

  <CategoryOrder("Global_Category_Options", 2)>
  <DisplayName("StepExportoptions_SplitPeriodicFaces_Displayname")>
  <Description("StepExportoptions_SplitPeriodicFaces_Description")>
  <DefaultValue(True)>
  <PropertyOrder(4)>
  Public Property SplitPeriodicFaces As Boolean = True

  <CategoryOrder("Global_Category_Options", 2)>
  <DisplayName("StepExportoptions_ExportEDCurveFeat_Displayname")>
  <Description("StepExportoptions_ExportEDCurveFeat_Description")>
  <DefaultValue(False)>
  <PropertyOrder(5)>
  Public Property ExportEDCurveFeat() As Boolean = False


  ''' <summary>
  ''' An empty name, a missing variable and a value of the wrong type each raise a different message
  ''' before any preference is set.
  ''' </summary>
  Public Sub Run(context As QuateTor.Interfaces.IRunContext, options As QuateTor.Interfaces.IRunOptions) Implements QuateTor.Interfaces.IAction.Run
    If String.IsNullOrEmpty(SolidWorks) Then
      Throw New ApplicationException(My.Resources.Language.Global_Msg_NoVariableForSolidWorks)
    Else
      If (context.Variable.[Get](SolidWorks) Is Nothing) Then Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoRunningSolidWorksInVariable, SolidWorks))
    End If
    Dim sw As Global.SolidWorks.Interop.sldworks.SldWorks
    Try
      sw = CType(context.Variable.[Get](SolidWorks), Global.SolidWorks.Interop.sldworks.SldWorks)
    Catch ex As Exception
      Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoSolidWorksInVariable, SolidWorks))
    End Try

    sw.SetUserPreferenceIntegerValue(75, CInt(Version))
    sw.SetUserPreferenceIntegerValue(142, CInt(Exportstyle))
    sw.SetUserPreferenceToggle(397, ExportProperties)
    sw.SetUserPreferenceToggle(396, SplitPeriodicFaces)
    ' A failure of this last toggle is ignored, so Run still succeeds when the instance rejects
    ' it, and the four earlier settings stay applied.
    Try
      sw.SetUserPreferenceToggle(497, ExportEDCurveFeat)
    Catch ex As Exception

    End Try

  End Sub

End Class
