' Reads one custom property of the active SolidWorks document and stores its raw text and its
' evaluated value in run-context variables. Run takes the SldWorks object from the variable named
' by SolidWorks and resolves the property name and configuration. It then builds a property editor
' on that object, which reads the property twice by the document's path. Each result is written
' only when Val or EvaluatedVal names a target variable.
Imports System.ComponentModel

Imports QuateTor.Interfaces

Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.sldworks

<[Action]("{1A02C00D-3707-4E29-9DA7-9C4DB5EE6A01}", Name:="ReadProperty" _
          , Title:=NameOf(My.Resources.Language.ReadProperty_Title) _
          , Category:=NameOf(My.Resources.Language.Global_Category_SolidWorksProperty) _
          , Description:=NameOf(My.Resources.Language.ReadProperty_Description) _
          , Position:=26 _
          , AllowSubAction:=False)>
Public Class ReadProperty
    Implements IAction
    
    ''' <summary>
    ''' Holds the name of the context variable that carries the running SldWorks object, not the
    ''' object itself; Run looks the object up by this name.
    ''' </summary>
    <CategoryOrder(NameOf(My.Resources.Language.Global_Category_Input), 1), DisplayName(NameOf(My.Resources.Language.Global_SolidWorks_DisplayName)),
    Description(NameOf(My.Resources.Language.PropertyActions_SolidWorks_Description)),
    PropertyOrder(1),
    Variable(),
    [Required](),
    DefaultValue("SOLIDWORKS")>
    Public Property [SolidWorks] As [String] = "SOLIDWORKS"


    <CategoryOrder(NameOf(My.Resources.Language.Global_Category_Input), 1), DisplayName(NameOf(My.Resources.Language.PropertyActions_Name_DisplayName)),
    Description(NameOf(My.Resources.Language.PropertyActions_Name_Description)),
    PropertyOrder(2),
    [Required](),
    Variable(False)>
    Public Property [Name] As [String] = String.Empty

    <CategoryOrder(NameOf(My.Resources.Language.Global_Category_Input), 1), DisplayName(NameOf(My.Resources.Language.PropertyActions_Configuration_DisplayName)),
   Description(NameOf(My.Resources.Language.PropertyActions_Configuration_Description)),
   PropertyOrder(3),
   Variable(False)>
    Public Property [Configuration] As [String] = String.Empty

    ''' <summary>
    ''' Name of the variable that receives the raw property text; if left empty, the value is still
    ''' read but discarded.
    ''' </summary>
    <CategoryOrder(NameOf(My.Resources.Language.Global_Category_Output), 2), DisplayName(NameOf(My.Resources.Language.PropertyActions_Value_DisplayName)),
    Description(NameOf(My.Resources.Language.PropertyActions_Value_Description)),
    PropertyOrder(1),
    Variable()>
    Public Property Val As [String] = String.Empty

    ''' <summary>
    ''' Name of the variable that receives the evaluated value; an empty name skips the write, as
    ''' with Val.
    ''' </summary>
    <CategoryOrder(NameOf(My.Resources.Language.Global_Category_Output), 2), DisplayName(NameOf(My.Resources.Language.PropertyActions_EvaluatedValue_DisplayName)),
    Description(NameOf(My.Resources.Language.PropertyActions_EvaluatedValue_Description)),
    PropertyOrder(2),
    Variable()>
    Public Property EvaluatedVal As [String] = String.Empty

    Public Sub Run(context As Interfaces.IRunContext, options As Interfaces.IRunOptions) Implements Interfaces.IAction.Run
        Dim swApp As SldWorks
        Dim result As String = String.Empty
        Dim EvaluatedResult As String = String.Empty

        ' The checks run in order: missing variable name, then an empty variable, then a wrong
        ' type. Each case gets its own message.
        If SolidWorks Is Nothing OrElse SolidWorks.Length = 0 Then Throw New ApplicationException(My.Resources.Language.Global_Msg_NoVariableForSolidWorks)
        If context.Variable.Get(SolidWorks) Is Nothing Then Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoRunningSolidWorksInVariable, SolidWorks))
        Try
            ' DirectCast throws when the variable holds something other than SldWorks; the catch
            ' rethrows it with a message naming the variable.
            swApp = DirectCast(context.Variable.Get(SolidWorks), SldWorks)
        Catch ex As Exception
            Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoSolidWorksInVariable, SolidWorks))
        End Try

        ' Name and Configuration may hold variable references, so both are resolved first. An
        ' empty resolved name stops the action, while an empty configuration is passed on
        ' unchanged.
        Dim resolvedName As String = context.Variable.Resolve([Name])
        Dim resolvedConfig As String = context.Variable.Resolve([Configuration])

        If resolvedName Is Nothing OrElse resolvedName.Length = 0 Then Throw New ApplicationException(My.Resources.Language.Global_Msg_NameEmptyException)

        Dim swDoc As ModelDoc2 = swApp.ActiveDoc
        If swDoc Is Nothing Then Throw New ApplicationException(My.Resources.Language.Global_Msg_NoDocumentOpenToEdit)

        Dim editor As SOLROTIA.FrameWork.SolidWorks.SwxPropertyEditor = New SOLROTIA.FrameWork.SolidWorks.SwxPropertyEditor(swApp)

        ' Both reads address the property by the same path, name and configuration, each through
        ' its own CustomProperty.
        result = editor.ReadProperty(New SOLROTIA.FrameWork.SolidWorks.CustomProperty(swDoc.GetPathName(), resolvedName, resolvedConfig))
        EvaluatedResult = editor.ReadEvaluatedProperty(New SOLROTIA.FrameWork.SolidWorks.CustomProperty(swDoc.GetPathName(), resolvedName, resolvedConfig))

        If Not String.IsNullOrEmpty(Me.Val) Then
            context.Variable.[Set](Me.Val, result)
        End If

        If Not String.IsNullOrEmpty(Me.EvaluatedVal) Then
            context.Variable.[Set](Me.EvaluatedVal, EvaluatedResult)
        End If
    End Sub
End Class
