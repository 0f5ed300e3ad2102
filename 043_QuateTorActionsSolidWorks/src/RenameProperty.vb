' Renames a custom property on the document that is active in a SOLIDWORKS application held in a
' run variable. The properties hold the variable name, the current property name, a configuration
' and the new name. Run resolves the three text inputs through the run's variable object and
' validates them, the application and the active document. It then bundles the document path and
' names into a CustomProperty for SwxPropertyEditor.RenameProperty to apply.
Imports System.ComponentModel
Imports QuateTor.Interfaces
Imports QuateTor.Interfaces.CategoryOrderAttribute
Imports SolidWorks.Interop.sldworks
Imports QuateTor.Interfaces.ActionAttribute

<ActionAttribute(
    "{FB6909BE-9184-40DA-A13D-9D89D9ADFAA0}",
    Name := "RenameProperty",
    Title := "RenameProperty_Title",
    Description := "RenameProperty_Description",
    Category := "Global_Category_SolidWorksProperty",
    Position := 28,
    AllowSubAction := False)>
Public Class RenameProperty
Implements Interfaces.IAction
#Region " Working Values "

''' <summary>
''' The name fields start empty, so an action that has not been configured fails the empty-name
''' check in Run instead of renaming anything.
''' </summary>
Private _SolidWorks As String = "SOLIDWORKS"
Private _Name As String = String.Empty
Private _Configuration As String = String.Empty
Private _NewName As String = String.Empty

#End Region

#Region " SolidWorks "

<Interfaces.CategoryOrderAttribute(
    "Global_Category_Input",
    Interfaces.CategoryOrderAttribute.CategoryPosition.Second)>
<DisplayName("Global_SolidWorks_DisplayName")>
<Description("PropertyActions_SolidWorks_Description")>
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
<Interfaces.CategoryOrderAttribute("Global_Category_Input", Interfaces.CategoryOrderAttribute.CategoryPosition.Second)>
<DisplayName("PropertyActions_Name_DisplayName")>
<Description("PropertyActions_Name_Description")>
<Interfaces.PropertyOrderAttribute(2)>
<Interfaces.RequiredAttribute()>
<Interfaces.VariableAttribute(False)>
Public Property Name As String
    Get
        Return Me._Name
    End Get
    Set(ByVal value As String)
        Me._Name = value
    End Set
End Property
#End Region

#Region " Configuration "

''' <summary>
''' Not marked as required and not checked in Run; an empty value is passed to CustomProperty
''' unchanged.
''' </summary>
<Interfaces.CategoryOrderAttribute("Global_Category_Input", Interfaces.CategoryOrderAttribute.CategoryPosition.Second)>
<DisplayName("PropertyActions_Configuration_DisplayName")>
<Description("PropertyActions_Configuration_Description")>
<Interfaces.PropertyOrderAttribute(3)>
<Interfaces.VariableAttribute(False)>
Public Property Configuration As String
    Get
        Return Me._Configuration
    End Get
    Set(ByVal value As String)
        Me._Configuration = value
    End Set
End Property

#End Region

#Region " New Name "

<Interfaces.CategoryOrderAttribute("Global_Category_Input", Interfaces.CategoryOrderAttribute.CategoryPosition.Second)>
<DisplayName("PropertyActions_NewName_DisplayName")>
<Description("PropertyActions_NewName_Description")>
<Interfaces.PropertyOrderAttribute(4)>
<Interfaces.RequiredAttribute()>
<Interfaces.VariableAttribute(False)>
Public Property NewName As String
    Get
        Return Me._NewName
    End Get
    Set(ByVal value As String)
        Me._NewName = value
    End Set
End Property

#End Region

#Region " Rename Custom Property "

Public Sub Run(context As Interfaces.IRunContext, options As Interfaces.IRunOptions) Implements Interfaces.IAction.Run
    Dim vm As Interfaces.IVariable = context.Variable

    ' Inputs are resolved before any check, so the empty test below applies to the resolved text.
    ' A name that resolves to an empty string is rejected just like one left blank.
    Dim New_Name As String = vm.Resolve(Me.NewName)
    Dim Original_Name As String = vm.Resolve(Me.Name)
    Dim Configuration As String = vm.Resolve(Me.Configuration)

    ' The variable name is checked as entered, not resolved; when it is empty, the message is
    ' formatted with that empty name.
    If String.IsNullOrEmpty(Me.SolidWorks) Then
        Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoRunningSolidWorksInVariable, Me.SolidWorks))
    End If

    If String.IsNullOrEmpty(Original_Name) OrElse String.IsNullOrEmpty(New_Name) Then
        Throw New ApplicationException(My.Resources.Language.Global_Msg_NameEmptyException)
    End If

    Dim SwApp As SldWorks
    Try
        ' A lookup or cast failure becomes the no-SolidWorks message, while a lookup that returns
        ' Nothing is caught below with the no-running message.
        SwApp = context.Variable.Get(Me.SolidWorks)
    Catch ex As Exception
        Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoSolidWorksInVariable, Me.SolidWorks))
    End Try

    If SwApp Is Nothing Then
        Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoRunningSolidWorksInVariable, Me.SolidWorks))
    End If

    Dim SwDoc As ModelDoc2
    ' The rename targets whatever document is active when Run executes, not a document chosen by
    ' path. With no document open, Run stops before the editor is created.
    SwDoc = SwApp.ActiveDoc()
    If SwDoc Is Nothing Then
        Throw New ApplicationException(My.Resources.Language.Global_Msg_NoDocumentOpenToEdit)
    End If

    Dim editor As New SwxPropertyEditor(SwApp)

    ' The document's current path, both names and the resolved configuration go into one
    ' CustomProperty, which is all the editor receives about the target.
    Dim prop As New CustomProperty(SwDoc.GetPathName(), Original_Name, New_Name, Configuration)

    editor.RenameProperty(prop)

End Sub

#End Region
End Class
