' Writes a typed property value into a SOLIDWORKS file as a workflow action. Run resolves the
' file, name, configuration and value through the context's variables, checks that the file path
' is set, the file exists and the name is non-empty, then passes everything with the chosen Typ to
' DocManPropertyEditor.WriteProperty. Unlike in the read action, Val here is an input, and no
' result is written back to the variables.
Imports QuateTor.Interfaces
Imports System.ComponentModel


<Action("{173A92BB-9315-4003-B9DD-07DD4BD58535}", Name:="WriteProperty", Title:="WriteProperty_Title", Description:="WriteProperty_Description", Category:="DocumentManager_PropertyActions_Category", Position:=29, AllowSubAction:=False)>
Public Class WriteProperty_DocMgr
    Implements IAction

    Private _SolidWorksFile As String = ""
    <Category("Global_Category_Input")>
    <DisplayName("Global_SolidWorksFile_DisplayName")>
    <Description("Global_SolidWorksFile_Description")>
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

    ''' <summary>
    ''' Defaults to Text, matching the DefaultValue attribute, so a write without an explicit type
    ''' is treated as text.
    ''' </summary>
    Private _typ As CustomPropertyType = CustomPropertyType.Text
    <Category("Global_Category_Options")>
    <DisplayName("DocManProperties_Type_DisplayName")>
    <Description("DocManProperties_Type_Description")>
    <DefaultValue("Text")>
    <TypeConverter(GetType(CustomPropertyType))>
    Public Property Typ() As CustomPropertyType
        Get
            Return _typ
        End Get
        Set(value As CustomPropertyType)
            _typ = value
        End Set
    End Property

    Private _name As String = ""
    <Category("Global_Category_Input")>
    <DisplayName("DocManProperties_Name_DisplayName")>
    <Description("DocManProperties_Name_Description")>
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
    <Category("Global_Category_Input")>
    <DisplayName("DocManProperties_Configuration_DisplayName")>
    <Description("DocManProperties_Configuration_Description")>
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
    ''' Starts as Nothing; since Run does not validate the value, an unset or empty value is passed
    ''' to the editor as is.
    ''' </summary>
    Private _val As String
    <Category("Global_Category_Input")>
    <DisplayName("DocManProperties_Value_DisplayName")>
    <Description("DocManProperties_Value_Description")>
    <Variable(False)>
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


        ' Resolving happens before the checks, so validation sees the resolved strings, not the
        ' raw inputs.
        Dim swSolidWorksFile As String = variable.Resolve(SolidWorksFile)
        Dim swName As String = variable.Resolve(Name)
        Dim swConfiguration As String = variable.Resolve(Configuration)
        Dim swValue As String = variable.Resolve(Val)

        If swSolidWorksFile Is Nothing OrElse swSolidWorksFile.Length = 0 Then
            Throw New ApplicationException(My.Resources.Language.Global_Msg_NoVariableForSolidWorksFile)
        End If

        If Not IO.File.Exists(swSolidWorksFile) Then
            ' A missing file raises ApplicationException here, not FileNotFoundException as in the
            ' read and rename actions, so handlers keyed on the file exception type will not catch
            ' it.
            Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_FileNotFoundException, swSolidWorksFile))
        End If

        If (swName Is Nothing OrElse swName.Length = 0) Then
            Throw New ApplicationException(My.Resources.Language.Global_Msg_NameEmptyException)
        End If

        Dim editor As New DocManPropertyEditor
        ' Typ is passed directly without resolving, and the five-argument CustomProperty takes
        ' file, name, value, configuration and type in that order.
        editor.WriteProperty(New CustomProperty(swSolidWorksFile, swName, swValue, swConfiguration, Typ))

    End Sub
End Class
