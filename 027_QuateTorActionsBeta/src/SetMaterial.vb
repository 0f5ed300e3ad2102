' Assigns a named material from a material database to the active SOLIDWORKS part, either in every
' configuration or only in the active one. Run first checks that the SolidWorks property names a
' run variable holding a SldWorks object. It then resolves the database and material names through
' the run context's variables. When a non-empty material name is given, each targeted
' configuration first gets an empty material and then the requested one. Nothing happens if there
' is no active document or it is not a part.
Imports System.ComponentModel
Imports QuateTor.Interfaces
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

<Action("{5C3C7371-F854-4C9D-B284-FDDB9C1105FC}",
        Name:="Set Model Material",
        Title:="SetModelMaterial_Title",
        Description:="SetModelMaterial_Description",
        Category:="Beta\SOLIDWORKS",
        Position:=1,
        UseTimeout:=True)>
Public Class SetMaterial
  Implements IAction

  ''' <summary>
  ''' Name of the run variable that holds the SOLIDWORKS application object, not the object itself;
  ''' Run looks it up through context.Variable.Get.
  ''' </summary>
  Private _SolidWorks As String = "SOLIDWORKS"
  Private _allConfigs As Boolean = True
  Private _MaterialName As String
  Private _MaterialDataBaseName As String

  <Category("Global_Category_Input")>
  <DisplayName("PropertyActions_SolidWorks_DisplayName")>
  <Description("Global_Str_VariableForSolidWorks")>
  <DefaultValue("SOLIDWORKS")>
  <Variable(True)>
  <Required()>
  Public Property SolidWorks() As String
    Get
      Return _SolidWorks
    End Get
    Set(ByVal value As String)
      _SolidWorks = value
    End Set
  End Property

  <Category("Global_Category_Input")>
  <DisplayName("SetModelMaterial_MaterialName_DisplayName")>
  <Description("SetModelMaterial_MaterialName_Description")>
  <Variable(False)>
  Public Property MaterialName() As String
    Get
      Return _MaterialName
    End Get
    Set(ByVal value As String)
      _MaterialName = value
    End Set
  End Property

  <Category("Global_Category_Input")>
  <DisplayName("SetModelMaterial_MaterialDataBaseName_DisplayName")>
  <Description("SetModelMaterial_MaterialDataBaseName_Description")>
  <Variable(False)>
  Public Property MaterialDataBaseName() As String
    Get
      Return _MaterialDataBaseName
    End Get
    Set(ByVal value As String)
      _MaterialDataBaseName = value
    End Set
  End Property

  <Category("Global_Category_Options")>
  <DisplayName("SetModelMaterial_AllConfigs_DisplayName")>
  <Description("SetModelMaterial_AllConfigs_Description")>
  <DefaultValue(True)>
  Public Property AllConfigs() As Boolean
    Get
      Return _allConfigs
    End Get
    Set(ByVal value As Boolean)
      _allConfigs = value
    End Set
  End Property

  Public Sub Run(ByVal context As IRunContext, ByVal options As IRunOptions) Implements IAction.Run

    ' The checks run in order: the variable name must be non-empty, the variable must hold a
    ' value, and that value must cast to SldWorks. Each failure throws an ApplicationException
    ' naming the variable.
    If Me.SolidWorks Is Nothing OrElse Me.SolidWorks.Length = 0 Then
      Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoSolidWorksInVariable, Me.SolidWorks))
    End If

    If context.Variable.Get(Me.SolidWorks) Is Nothing Then
      Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoRunningSolidWorksInVariable, Me.SolidWorks))
    End If

    ' Lay references the SOLIDWORKS object.
    Dim swApp As SldWorks
    Try
      ' DirectCast throws when the stored value is not a SldWorks instance, and the Catch turns
      ' that into the same message as an empty variable name.
      swApp = DirectCast(context.Variable.Get(Me.SolidWorks), SldWorks)
    Catch ex As Exception
      Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoSolidWorksInVariable, Me.SolidWorks))
    End Try

    Dim strMatDB As String = context.Variable.Resolve(MaterialDataBaseName)
    ' The extension is compared case-insensitively, so "Custom" becomes "Custom.sldmat" while
    ' "Lib.SLDMAT" is kept unchanged.
    If Not strMatDB.ToLower.EndsWith(".sldmat") Then
      strMatDB &= ".sldmat"
    End If

    Dim strMatName As String = context.Variable.Resolve(MaterialName)

    ' Lay references the part document.
    Dim swPart As ModelDoc2 = CType(swApp.ActiveDoc, ModelDoc2)
    ' With no active document, or with a drawing or assembly active, Run returns without error and
    ' without changing anything.
    If swPart IsNot Nothing AndAlso swPart.GetType = swDocumentTypes_e.swDocPART Then

      ' Lay sets the material for the part document.
      Dim mySetMaterialPartDoc As PartDoc = CType(swPart, PartDoc)

      If AllConfigs Then
        ' All configurations

        ' Lay gets names of all configurations.

        Dim vConfNames As String() = swPart.GetConfigurationNames()

        ' Lay sets the material for all configurations.
        Dim strConfigName As String
        ' The first pass gives every configuration an empty material name, so all are cleared
        ' before the second loop assigns the new one. When the resolved material name is empty,
        ' this pass is skipped and the second pass alone sets the empty name.
        For Each strConfigName In vConfNames
          If Not String.IsNullOrEmpty(strMatName) Then
            mySetMaterialPartDoc.SetMaterialPropertyName2(strConfigName, strMatDB, String.Empty)
          End If
        Next

        For Each strConfigName In vConfNames
          mySetMaterialPartDoc.SetMaterialPropertyName2(strConfigName, strMatDB, strMatName)
        Next

      Else
        ' Active configuration

        If Not String.IsNullOrEmpty(strMatName) Then
          ' Same clear-then-assign order as the all-configurations branch, limited to the
          ' configuration that is active when Run is called.
          mySetMaterialPartDoc.SetMaterialPropertyName2(swPart.IGetActiveConfiguration.Name, strMatDB, "")
        End If

        mySetMaterialPartDoc.SetMaterialPropertyName2(swPart.IGetActiveConfiguration.Name, strMatDB, strMatName)
      End If
    End If

  End Sub

End Class
