' Reads one custom or configuration property from a SOLIDWORKS file as a workflow action and hands
' the text result to a workflow variable. Run resolves the file, name and configuration inputs
' through the context's variables, checks the file and the name, then builds a CustomProperty and
' asks DocManPropertyEditor for its value. Any editor failure is rethrown as an
' ApplicationException that carries the original as its inner exception.
Imports QuateTor.Interfaces
Imports System.ComponentModel


<Action("{A396A226-D3EE-4D3F-978B-3BCB610D2319}", Name:="ReadProperty", Title:="ReadProperty_Title", Description:="ReadProperty_Description", Category:="DocumentManager_PropertyActions_Category", Position:=30, AllowSubAction:=False)>
Public Class ReadProperty_DocMgr
    Implements IAction

    Private _SolidWorksFile As String = ""
    <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.First)>
    <DisplayName("Global_SolidWorksFile_DisplayName")>
    <Description("Global_SolidWorksFile_Description")>
    <PropertyOrder(1)>
    <Required()>
    <Variable(False)>
    Public Property SolidWorksFile() As String
        Get
            Return _SolidWorksFile
        End Get
        Set(value As String)
            _SolidWorksFile = value
        End Set
    End Property

    Private _name As String = ""
    <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.First)>
    <DisplayName("DocManProperties_Name_DisplayName")>
    <Description("DocManProperties_Name_Description")>
    <PropertyOrder(2)>
    <Required()>
    <Variable(False)>
    Public Property Name() As String
        Get
            Return _name
        End Get
        Set(value As String)
            _name = value
        End Set
    End Property

    Private _configuration As String = ""
    <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.First)>
    <DisplayName("DocManProperties_Configuration_DisplayName")>
    <Description("DocManProperties_Configuration_Description")>
    <PropertyOrder(2)>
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
    ''' Unlike the inputs, this field has no initial value, so it stays Nothing until the designer
    ''' sets it; it is marked Variable(True) and is the target passed to Set at the end of Run.
    ''' </summary>
    Private _val As String
    <CategoryOrder("Global_Category_Output", CategoryOrderAttribute.CategoryPosition.Second)>
    <DisplayName("DocManProperties_Value_DisplayName")>
    <Description("DocManProperties_Value_Description")>
    <PropertyOrder(1)>
    <Variable(True)>
    Public Property Val() As String
        Get
            Return _val
        End Get
        Set(value As String)
            _val = value
        End Set
    End Property

    Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run

        Dim variable As IVariable = context.Variable


        ' Each input is resolved before validation, so the checks below apply to the resolved text
        ' rather than to what the designer typed.
        Dim swSolidWorksFile As String = variable.Resolve(SolidWorksFile)
        Dim swName As String = variable.Resolve(Name)
        Dim swConfiguration As String = variable.Resolve(Configuration)

        If swSolidWorksFile Is Nothing OrElse swSolidWorksFile.Length = 0 Then
            Throw New ApplicationException(My.Resources.Language.Global_Msg_NoVariableForSolidWorksFile)
        End If

        ' Only existence is checked here; the extension is not, so a file of any type passes this
        ' point.
        If Not IO.File.Exists(swSolidWorksFile) Then
            Throw New IO.FileNotFoundException(String.Format(My.Resources.Language.Global_Msg_FileNotFoundException, swSolidWorksFile))
        End If

        ' Configuration is not validated, so an empty or Nothing result goes to the editor
        ' unchanged.
        If (swName Is Nothing OrElse swName.Length = 0) Then
            Throw New ApplicationException(My.Resources.Language.Global_Msg_NameEmptyException)
        End If

        Dim editor As New DocManPropertyEditor
        Dim res As String = Nothing
        Try
            res = editor.ReadProperty(New CustomProperty(swSolidWorksFile, swName, swConfiguration))

        Catch ex As Exception
            ' Wrapping keeps the editor's message while giving callers one exception type, with
            ' the original kept as InnerException.
            Throw New ApplicationException(ex.Message, ex)
        End Try
        context.Variable.Set(Val, res)
    End Sub
End Class
