' Renames a property in a SOLIDWORKS file as a workflow action. Run resolves the file, current
' name, new name and configuration through the context's variables, rejects an empty file path, a
' missing file, and an empty current or new name, then passes all four to
' DocManPropertyEditor.RenameProperty through a four-argument CustomProperty. Nothing is written
' back to the variables, and exceptions from the editor propagate unwrapped, unlike in the read
' action.
Imports QuateTor.Interfaces
Imports System.ComponentModel


<Action("{9F465A89-021F-4048-8F15-513BEFBAFC15}", Name:="RenameProperty", Title:="RenameProperty_Title", Description:="RenameProperty_Description", Category:="DocumentManager_PropertyActions_Category", Position:=32, AllowSubAction:=False)>
Public Class RenameProperty_DocMgr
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

    Private _newName As String = ""
    <Category("Global_Category_Input")>
    <DisplayName("Neuer Name")>
    <Description("Neuer Name der Dateieigenschaft.")>
    <Required()>
    <Variable(False)>
    Public Property NewName() As String
        Get
            Return _newName
        End Get
        Set(value As String)
            _newName = value
        End Set
    End Property

    Private _name As String = ""
    <Category("Global_Category_Input")>
    <DisplayName("DocManProperties_Name_Description")>
    <Description("Name der Dateieigenschaft")>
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

    ''' <summary>
    ''' Optional input; no check in Run enforces it, so an empty value reaches the editor as is.
    ''' </summary>
    Private _configuration As String = ""
    <Category("Global_Category_Input")>
    <DisplayName("DocManProperties_Configuration_Description")>
    <Description("Name der Konfiguration für konfigurationsspez. Dateieigenschaft. Leeres Feld für benutzerdef. Dateieigenschaft.")>
    <Variable(False)>
    Public Property Configuration() As String
        Get
            Return _configuration
        End Get
        Set(value As String)
            _configuration = value
        End Set
    End Property

    Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run

        Dim variable As IVariable = context.Variable

        ' Resolution happens before every check, so a variable reference that resolves to empty
        ' text fails the matching check below.
        Dim swSolidWorksFile As String = variable.Resolve(SolidWorksFile)
        Dim swName As String = variable.Resolve(Name)
        Dim swNewName As String = variable.Resolve(NewName)
        Dim swConfiguration As String = variable.Resolve(Configuration)

        If swSolidWorksFile Is Nothing OrElse swSolidWorksFile.Length = 0 Then
            Throw New ApplicationException(My.Resources.Language.Global_Msg_NoVariableForSolidWorksFile)
        End If

        ' A missing file raises FileNotFoundException with the resolved path in its message.
        If Not IO.File.Exists(swSolidWorksFile) Then
            Throw New IO.FileNotFoundException(String.Format(My.Resources.Language.Global_Msg_FileNotFoundException, swSolidWorksFile))
        End If

        If (swName Is Nothing OrElse swName.Length = 0) Then
            Throw New ApplicationException(My.Resources.Language.Global_Msg_NameEmptyException)
        End If

        ' Both names must be non-empty; the code does not compare them, so an identical new name
        ' still goes to the editor.
        If (swNewName Is Nothing OrElse swNewName.Length = 0) Then
            Throw New ApplicationException(My.Resources.Language.Global_Msg_NewNameEmptyException)
        End If

        Dim editor As New DocManPropertyEditor
        ' Argument order is file, current name, new name, configuration; no Try block surrounds
        ' this call, so editor exceptions surface as raised.
        editor.RenameProperty(New CustomProperty(swSolidWorksFile, swName, swNewName, swConfiguration))

    End Sub
End Class
