' Deletes custom properties from the active SOLIDWORKS document through SwxPropertyEditor. Run
' first resolves Name, Configuration and Exclusion through the context variables, then takes the
' SldWorks object from the variable named by SolidWorks. One of three paths follows. A
' configuration of "*" walks every configuration. A name of "*" walks all properties of one
' configuration. Otherwise exactly one property is deleted. Exclusion patterns, either a list or a
' single Like pattern, are applied only when all properties are being deleted.
Imports System.ComponentModel
Imports SOLROTIA.FrameWork.SolidWorks
Imports QuateTor.Interfaces
Imports SolidWorks.Interop.sldworks

<Action("{43AF637B-2F9D-4D95-8BB8-84A5A0816229}",
		Name:="DeleteProperty",
		Title:="DeleteProperty_Title",
		Description:="DeleteProperty_Description",
		Category:="Global_Category_SolidWorksProperty",
		Position:=27, AllowSubAction:=False)>
Public Class DeleteProperty
	Implements IAction

	''' <summary>
	''' Empty strings instead of Nothing give Resolve a defined input for the optional fields.
	''' </summary>
	Public Sub New()
	  SolidWorks = "SOLIDWORKS"
		Name = String.Empty
		Configuration = String.Empty
		Exclusion = String.Empty
	End Sub

  <CategoryOrder("Global_Category_Input", 1)>
	<DisplayName("Global_SolidWorks_DisplayName")>
	<Description("PropertyActions_SolidWorks_Description")>
	<DefaultValue("SOLIDWORKS")>
	<PropertyOrder(1)>
	<Variable(True)>
	<Required>
	Public Property SolidWorks As String

	''' <summary>
	''' The value "*" selects every property, subject to the exclusion patterns.
	''' </summary>
	<CategoryOrder("Global_Category_Input", 1)>
	<DisplayName("PropertyActions_Name_DisplayName")>
	<Description("DeleteProperty_Name_Description")>
	<PropertyOrder(2)>
	<Required>
	<Variable(False)>
	Public Property Name As String

  ''' <summary>
  ''' The value "*" selects every configuration of the active document.
  ''' </summary>
  <CategoryOrder("Global_Category_Input", 1)>
	<DisplayName("PropertyActions_Configuration_DisplayName")>
	<Description("DeleteProperty_Configuration_Description")>
	<PropertyOrder(3)>
	<Variable(False)>
	Public Property Configuration As String

  ''' <summary>
  ''' Either a bare variable reference whose stored object, possibly a List(Of Object), is fetched
  ''' unchanged, or text that is resolved into one Like pattern.
  ''' </summary>
  <CategoryOrder("Global_Category_Input", 1)>
	<DisplayName("PropertyActions_Exclusion_DisplayName")>
	<Description("PropertyActions_Exclusion_Description")>
	<PropertyOrder(4)>
	<Variable(False)>
	Public Property Exclusion As String

	Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run
    Dim exclusionValue = Nothing
    Dim resolvedName As String
    Dim resolvedConfig As String

    With context.Variable
			resolvedName = .Resolve(Name)
			resolvedConfig = .Resolve(Configuration)

      ' Exactly two percent signs at both ends mark a single variable reference. "%Keep%" is
      ' fetched with Get, while "%A%%B%" has four signs and is resolved as text.
      If Exclusion IsNot Nothing AndAlso Exclusion.StartsWith("%") AndAlso Exclusion.EndsWith("%") AndAlso StringCount(Exclusion, "%"C, True) = 2 Then
        exclusionValue = .Get(Exclusion)
      Else
        exclusionValue = .Resolve(Exclusion)
      End If

		End With

    If SolidWorks Is Nothing OrElse SolidWorks.Length = 0 Then Throw New ApplicationException(My.Resources.Language.Global_Msg_NoVariableForSolidWorks)

    If context.Variable.Get(SolidWorks) Is Nothing Then Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoRunningSolidWorksInVariable, SolidWorks))

    Dim _swApp As SldWorks
    Try
      _swApp = CType(context.Variable.Get(SolidWorks), SldWorks)
		Catch ex As Exception
			Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoSolidWorksInVariable, SolidWorks))
		End Try

    If resolvedName Is Nothing OrElse resolvedName.Length = 0 Then Throw New ApplicationException(My.Resources.Language.Global_Msg_NameEmptyException)

    Try
      _swApp = CType(context.Variable.Get(SolidWorks), SldWorks)
    Catch ex As Exception
      Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoSolidWorksInVariable, SolidWorks))
    End Try

    Dim swModel As ModelDoc2
    swModel = _swApp.ActiveDoc
    If swModel Is Nothing Then Throw New ApplicationException(My.Resources.Language.Global_Msg_NoDocumentOpenToEdit)

    Dim swPropertyEditor As New SwxPropertyEditor(_swApp)

    Dim IsExclude As Boolean = False

    Dim ActualName As String = resolvedName
    Dim ActualConfiguration As String = resolvedConfig

    ' An empty ActualName tells the per-configuration loop to delete all properties except the
    ' excluded ones.
    If resolvedName = "*" Then
      ActualName = ""
    End If
    If resolvedConfig = "*" Then
      ActualConfiguration = ""
    End If

    ' This branch never touches document-level properties; only each configuration's own
    ' CustomPropertyManager is read. If GetConfigurationNames returns Nothing, Run ends without
    ' deleting anything.
    If resolvedConfig = "*" Then
      Dim configNames() As String = swModel.GetConfigurationNames
      If configNames Is Nothing = False Then
        Dim propertyNames() As String
        For Each configName As String In configNames
          propertyNames = swModel.GetConfigurationByName(configName).CustomPropertyManager.GetNames
          If propertyNames Is Nothing = False Then
            For Each propertyName As String In propertyNames
              ' A concrete name is deleted in every configuration where it exists, and exclusions
              ' are ignored.
              If Not ActualName = String.Empty Then
                If ActualName = propertyName Then
                  swPropertyEditor.DeleteProperty(New CustomProperty(swModel.GetPathName, ActualName, configName))
                End If
              Else
                ' A property is kept if any pattern in the list matches. With {"Desc*", "Part*"},
                ' "PartNo" is kept and "Weight" is deleted.
                If TypeOf exclusionValue Is List(Of Object) Then
                  For index As Integer = 0 To CType(exclusionValue, List(Of Object)).Count - 1
                    ' Each exclusion entry is the Like pattern and the property name the text
                    ' tested; Option Compare decides case.
                    If propertyName Like CStr(exclusionValue(index)) Then
                      IsExclude = True
                    End If
                  Next
                  If IsExclude = False Then
                    swPropertyEditor.DeleteProperty(New CustomProperty(swModel.GetPathName, propertyName, configName))
                  End If
                  ' IsExclude is shared across iterations, so it must be reset for each property.
                  IsExclude = False
                ElseIf TypeOf exclusionValue Is String Then
                  ' If exclusionValue is neither a list nor a string, such as Nothing from Get, no
                  ' property is deleted here.
                  If Not propertyName Like exclusionValue Then
                    swPropertyEditor.DeleteProperty(New CustomProperty(swModel.GetPathName, propertyName, configName))
                  End If
                End If
              End If
            Next
          End If
        Next
        Exit Sub
      End If
    ElseIf resolvedName = "*" Then
      ' Uses the resolved configuration name, which is never "*" here, and applies the same
      ' exclusion rules as the loop above.
      Dim propertyNames() As String = swModel.Extension.CustomPropertyManager(ActualConfiguration).GetNames
      If propertyNames Is Nothing = False Then
        For Each propertyName As String In propertyNames
          If TypeOf exclusionValue Is List(Of Object) Then
            For index As Integer = 0 To CType(exclusionValue, List(Of Object)).Count - 1
              If propertyName Like CStr(exclusionValue(index)) Then
                IsExclude = True
              End If
            Next
            If IsExclude = False Then
              swPropertyEditor.DeleteProperty(New CustomProperty(swModel.GetPathName, propertyName, ActualConfiguration))
            End If
            IsExclude = False
          ElseIf TypeOf exclusionValue Is String Then
            ' A single pattern keeps only the properties it matches and deletes all others.
            If Not propertyName Like exclusionValue Then
              swPropertyEditor.DeleteProperty(New CustomProperty(swModel.GetPathName, propertyName, ActualConfiguration))
            End If
          End If
        Next
        Exit Sub
      End If
    Else
      ' A single named property in one configuration; an empty resolvedConfig addresses the document
      ' level.
      swPropertyEditor.DeleteProperty(New CustomProperty(swModel.GetPathName, resolvedName, resolvedConfig))
    End If

  End Sub

  ''' <summary>
  ''' Counts occurrences of c in text. When casesensitive is False, both are lowered first. "%Keep%"
  ''' with '%' gives 2.
  ''' </summary>
  Private Function StringCount(ByVal text As String, ByVal c As Char, ByVal casesensitive As Boolean) As Integer
    Dim ch As Char = c
    If Not casesensitive Then
      text = text.ToLower
      ch = ch.ToString.ToLower.First
    End If
    Return Aggregate x In text Where x = ch Select x Into Count()
  End Function

End Class
