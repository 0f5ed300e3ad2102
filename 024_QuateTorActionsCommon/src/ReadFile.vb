' Reads a whole text file into a workflow variable. Run resolves the configured path through the
' run context, checks that the file exists and that an output variable name is set, and maps the
' chosen TextEncodingEnum value to a .NET Encoding. It then reads the file in one call and stores
' the string under the variable named by Text. The constructor gives the properties defaults, so a
' new action starts as UTF-8 without BOM with a preset output variable name.
Imports QuateTor.Interfaces
Imports System.ComponentModel
Imports System.IO
Imports System.Text

<Action("{7F55BD6C-FFA2-4581-B06B-8E1A8D81D29D}", Name:="ReadFile", Title:="ReadFile_Title", Description:="ReadFile_Description", Category:="CommonFileSystem_Category", UseTimeout:=False, Position:=20)>
Public Class ReadFile
    Implements IAction

    Public Sub New()
        Me.FilePath = ""
        Me.TextEncoding = TextEncodingEnum.Utf8WithoutBom
        Me.Text = My.Resources.Language.ReadFile_Text_DefaultValue
    End Sub

    ''' <summary>
    ''' Path as entered, possibly holding variable references; Run resolves it and completes it to a
    ''' full path before use.
    ''' </summary>
    Private _FilePath As String
    <CategoryOrder("Global_Category_Input", 1)>
    <DisplayName("ReadFile_FilePath_DisplayName")>
    <Description("ReadFile_FilePath_Description")>
    <PropertyOrder(1)>
    <Variable(False)>
    <Required()>
    Public Property FilePath() As String
        Get
            Return Me._FilePath
        End Get
        Set(ByVal value As String)
            Me._FilePath = value
        End Set
    End Property

    Private _TextEncoding As TextEncodingEnum
    <CategoryOrder("Global_Category_Options", 2)>
    <DisplayName("ReadFile_Encoding_DisplayName")>
    <Description("ReadFile_Encoding_Description")>
    <PropertyOrder(1)>
    Public Property TextEncoding() As TextEncodingEnum
        Get
            Return Me._TextEncoding
        End Get
        Set(ByVal value As TextEncodingEnum)
            Me._TextEncoding = value
        End Set
    End Property

    ''' <summary>
    ''' Name of the variable that receives the file content, not the content itself; Run refuses to
    ''' read when it is null or empty.
    ''' </summary>
    Private _Text As String
    <CategoryOrder("Global_Category_Output", 3)>
    <DisplayName("ReadFile_Text_DisplayName")>
    <Description("ReadFile_Text_Description")>
    <PropertyOrder(1)>
    <Variable(True)>
    <Required()>
    Public Property Text() As String
        Get
            Return Me._Text
        End Get
        Set(ByVal value As String)
            Me._Text = value
        End Set
    End Property

    ''' <summary>
    ''' Utf8WithoutBom has no Encoding of its own in Run; it is handled by the read overload that
    ''' takes no encoding.
    ''' </summary>
    Public Enum TextEncodingEnum
        <Description("Unicode")>
        Unicode = 0
        <Description("ANSI")>
        Ansi = 1
        <Description("ASCII")>
        Ascii = 2
        <Description("UTF-7")>
        Utf7 = 3
        <Description("UTF-8")>
        Utf8WithoutBom = 4
        <Description("UTF-8-BOM")>
        Utf8 = 5
        <Description("UTF-32")>
        Utf32 = 6
        <Description("Big-Endian-Unicode")>
        BigEndianUnicode = 7
    End Enum

    Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run
        Dim fileFullName As String = context.PathCompletion(context.Variable.Resolve(Me.FilePath))

        ' The existence check comes first, so a missing file is reported even when Text is also
        ' empty.
        If Not System.IO.File.Exists(fileFullName) Then
            Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_FileNotFound, fileFullName))
        End If

        If String.IsNullOrEmpty(Me.Text) Then
            Throw New ApplicationException(My.Resources.Language.ReadFile_Msg_NoVariableInText)
        End If

        ' Unicode is only a starting value that every member except Utf8WithoutBom overwrites. For
        ' Utf8WithoutBom (4) no case matches, enc stays Unicode, and the read below ignores it.
        Dim enc As Encoding = Encoding.Unicode
        Select Case Me.TextEncoding
            Case TextEncodingEnum.Unicode
                enc = Encoding.Unicode
            Case TextEncodingEnum.BigEndianUnicode
                enc = Encoding.BigEndianUnicode
            Case TextEncodingEnum.Ansi
                enc = Encoding.Default
            Case TextEncodingEnum.Ascii
                enc = Encoding.ASCII
            Case TextEncodingEnum.Utf7
                enc = Encoding.UTF7
            Case TextEncodingEnum.Utf8
                enc = Encoding.UTF8
            Case TextEncodingEnum.Utf32
                enc = Encoding.UTF32
        End Select

        Dim content As String
        ' ReadAllText without an encoding detects a byte order mark and otherwise reads UTF-8, so
        ' it handles UTF-8 files with or without a BOM.
        If Me.TextEncoding = TextEncodingEnum.Utf8WithoutBom Then
            content = IO.File.ReadAllText(fileFullName)
        Else
            content = IO.File.ReadAllText(fileFullName, enc)
        End If

        context.Variable.Set(Me.Text, content)

    End Sub

End Class
