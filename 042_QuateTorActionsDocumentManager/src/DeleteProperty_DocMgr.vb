' Deletes custom properties from a SolidWorks document through DocManPropertyEditor, using four
' inputs that are resolved from workflow variables when Run starts. A literal name and
' configuration delete one property. A name of "*" deletes every property of the chosen
' configuration except those matching Exclusion, and a configuration of "*" repeats the work for
' each configuration the editor lists. The editor opens the document again for each listing and
' delete, so Clear is called between calls and again in Finally to close whatever is still open.
Imports QuateTor.Interfaces
Imports QuateTor.Actions.DocumentManager.My.Resources
Imports System.ComponentModel

<Action("{51B0159C-E27E-4CC4-88D6-D28E8D70249C}", Name:="DeleteProperty",
    Title:="DeleteProperty_Title", Description:="DeleteProperty_Description", Category:="DocumentManager_PropertyActions_Category", AllowSubAction:=False, Position:=31)>
Public Class DeleteProperty_DocMgr
    Implements IAction

  ''' <summary>
  ''' Holds the raw input; Run resolves it through the variable context before checking that the
  ''' file exists.
  ''' </summary>
  Private _solidWorksFile As String = String.Empty

  <Category("Global_Category_Input")>
  <DisplayName("Global_SolidWorksFile_DisplayName")>
  <Description("Global_SolidWorksFile_Description")>
  <Variable(False)>
  <Required>
  Public Property SolidWorksFile() As String
    Get
      Return _solidWorksFile
    End Get
    Set(value As String)
      _solidWorksFile = value
    End Set
  End Property


  ''' <summary>
  ''' The single value "*" selects every property in the targeted configuration, filtered by
  ''' Exclusion.
  ''' </summary>
  Private _name As String = String.Empty
  <Category("Global_Category_Input")>
  <DisplayName("DocManProperties_Name_DisplayName")>
  <Description("DeleteProperty_Name_Description")>
  <Required>
  <Variable(False)>
  Public Property Name() As String
    Get
      Return _name
    End Get
    Set(value As String)
      _name = value
    End Set
  End Property


  ''' <summary>
  ''' Empty targets document-level properties, because the editor treats an empty configuration as
  ''' not configuration-specific; "*" visits each configuration.
  ''' </summary>
  Private _configuration As String = String.Empty
  <Category("Global_Category_Input")>
  <DisplayName("DocManProperties_Configuration_DisplayName")>
  <Description("DeleteProperty_Configuration_Description")>
  <Variable(False)>
  Public Property Configuration() As String
    Get
      Return _configuration
    End Get
    Set(value As String)
      _configuration = value
    End Set
  End Property

  ''' <summary>
  ''' Either one variable reference such as "%Keep%" whose stored value may be a list of Like
  ''' patterns, or text resolved to one pattern; it is consulted only when Name is "*".
  ''' </summary>
  Private _exclusion As String = String.Empty
  <Category("Global_Category_Input")>
  <DisplayName("DocManProperties_Exclusion_DisplayName")>
  <Description("DocManProperties_Exclusion_Description")>
  <Variable(False)>
  Public Property Exclusion() As String
    Get
      Return _exclusion
    End Get
    Set(value As String)
      _exclusion = value
    End Set
  End Property


  ''' <summary>
  ''' Resolves and validates the inputs, then takes one of three paths: every configuration, every
  ''' property of one configuration, or a single property.
  ''' </summary>
  Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run
    Dim file As String
    Dim propertyName As String
    Dim config As String
    Dim exclusionValue As Object
    With context.Variable
      file = .Resolve(SolidWorksFile)
      propertyName = .Resolve(Me.Name)
      config = .Resolve(Configuration)

      ' A value with exactly two percent signs, one at each end, names one variable, so its stored
      ' object (possibly a List(Of Object)) is fetched with Get. Anything else, e.g. "%A%_%B%"
      ' with four signs, goes through Resolve.
      If Not String.IsNullOrEmpty(Me.Exclusion) AndAlso Me.Exclusion.StartsWith("%") AndAlso Me.Exclusion.EndsWith("%") AndAlso StringCount(Me.Exclusion, "%"c, False) = 2 Then
        exclusionValue = .Get(Me.Exclusion)
      Else
        exclusionValue = .Resolve(Me.Exclusion)
      End If

    End With

    ' The file must be given and must exist on disk before any editor call, and an empty resolved
    ' name is rejected the same way.
    If file Is Nothing OrElse file.Length = 0 Then
      Throw New ApplicationException(Language.Global_Msg_NoVariableForSolidWorksFile)
    End If
    If Not System.IO.File.Exists(file) Then
      Throw New System.IO.FileNotFoundException(String.Format(Language.Global_Msg_FileNotFoundException, file))
    End If
    If propertyName Is Nothing OrElse propertyName.Length = 0 Then
      Throw New ApplicationException(Language.Global_Msg_NameEmptyException)
    End If
    Dim docMgr As New DocManPropertyEditor()
    Dim isExcluded As Boolean = False
    ' "*" becomes an empty string for the editor. There an empty configuration means document
    ' level, and the empty name marks the wildcard case tested below.
    Dim nameTemp = propertyName
        Dim configTemp = config
        If (propertyName = "*") Then
            nameTemp = ""
        End If
        If (config = "*") Then
            configTemp = ""
        End If
    Try
    If config = "*" Then
            Dim configurations As String()
            ' Listing opens the document, and Clear before each later call closes it so the next
            ' call can reopen it for its configuration.
            configurations = docMgr.GetConfigurationNames(New CustomProperty(file, nameTemp, configTemp))
            Dim properties() As String
            If Not configurations Is Nothing Then
                For Each configName As String In configurations
                    docMgr.Clear()
                    properties = docMgr.GetCustomPropertyNames(New CustomProperty(file, nameTemp, configName))
                    If Not properties Is Nothing Then
                        For Each prop As String In properties
                            ' With a literal name, only a property whose name equals it is deleted
                            ' in each configuration; exclusions play no role here.
                            If Not (nameTemp = String.Empty) Then
                                If nameTemp = prop Then
                                    docMgr.Clear()
                                    docMgr.DeleteProperty(New CustomProperty(file, prop, configName))
                                End If
                            Else
                                ' Like uses each exclusion entry as the pattern and the property
                                ' name as the text tested. Any match leaves the property in
                                ' place.
                                If TypeOf exclusionValue Is List(Of Object) Then
                                    ' For example, with patterns "Part*" and "Rev", "PartNo" is
                                    ' kept and "Material" is deleted.
                                    For i As Integer = 0 To exclusionValue.Count - 1
                                        If prop Like exclusionValue(i) Then
                                            isExcluded = True
                                        End If
                                    Next
                                    If Not isExcluded Then
                                            docMgr.Clear()
                                            docMgr.DeleteProperty(New CustomProperty(file, prop, configName))
                                    End If
                                    ' Reset here so that one property's match does not carry over
                                    ' to the next name.
                                    isExcluded = False
                                ElseIf TypeOf exclusionValue Is String Then
                                    If Not prop Like exclusionValue Then
                                        docMgr.Clear()
                                        docMgr.DeleteProperty(New CustomProperty(file, prop, configName))
                                    End If
                                End If
                            End If
                        Next
                    End If
                Next
            End If
        ElseIf propertyName = "*" Then
            ' Name "*" with a fixed configuration, or an empty one meaning document level, applies
            ' the same exclusion rules once to that property list.
            Dim properties() As String
            properties = docMgr.GetCustomPropertyNames(New CustomProperty(file, nameTemp, configTemp))
            If Not properties Is Nothing Then
                For Each prop As String In properties
                    If TypeOf exclusionValue Is List(Of Object) Then
                        For i As Integer = 0 To exclusionValue.Count - 1
                            If prop Like exclusionValue(i) Then
                                isExcluded = True
                            End If
                        Next
                        If Not isExcluded Then
                            docMgr.Clear()
                            docMgr.DeleteProperty(New CustomProperty(file, prop, configTemp))
                        End If
                        isExcluded = False
                    ElseIf TypeOf exclusionValue Is String Then
                        If Not prop Like exclusionValue Then
                            docMgr.Clear()
                            docMgr.DeleteProperty(New CustomProperty(file, prop, configTemp))
                        End If
                    End If
                Next
            End If
        Else
            ' Single delete; the editor throws if the property is missing in the chosen scope.
            docMgr.DeleteProperty(New CustomProperty(file, nameTemp, configTemp))
        End If
        Catch ex As Exception
            Throw ex
        Finally
            docMgr.Clear()
        End Try
    End Sub

    ''' <summary>
    ''' Counts occurrences of c after lowering both when casesensitive is False; for example,
    ''' "%Var%" with '%' gives 2.
    ''' </summary>
    Private Function StringCount(ByVal text As String, ByVal c As Char, ByVal casesensitive As Boolean) As Integer
        If Not casesensitive Then
            text = text.ToLower()
            c = c.ToString().ToLower().First()
        End If
        Return (From ch As Char In text Where ch = c Select ch).Count()
    End Function
End Class
