' Writes resolved text to a file, either replacing its content or appending to it. Run resolves
' the path and the text through the run context, maps TextEncodingEnum to a .NET Encoding and
' optionally adds a line break. It then picks one of four File calls, based on the Append flag and
' on whether the encoding is Utf8WithoutBom. All settings are plain properties with constructor
' defaults of UTF-8 without BOM, overwrite and no line break.
Imports QuateTor.Interfaces
Imports System.ComponentModel
Imports System.IO
Imports System.Text

<Action("{6426B5EC-DA7D-469E-9CD3-63A91269747B}", Name:="WriteFile", Title:="WriteFile_Title", Description:="WriteFile_Description", Category:="CommonFileSystem_Category", UseTimeout:=False, Position:=21)>
Public Class WriteFile
    Implements IAction

    Public Sub New()
        Me.FilePath = ""
        Me.Text = ""
        Me.TextEncoding = TextEncodingEnum.Utf8WithoutBom
        Me.Append = False
        Me.LineBreak = False
    End Sub

    Private _FilePath As String
    <CategoryOrder("Global_Category_Input", 1)>
    <DisplayName("WriteFile_FilePath_DisplayName")>
    <Description("WriteFile_FilePath_Description")>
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

    ''' <summary>
    ''' May contain variable references. Unlike Text in ReadFile, this is the content to write,
    ''' resolved in Run, not a variable name.
    ''' </summary>
    Private _Text As String
    <CategoryOrder("Global_Category_Input", 1)>
    <DisplayName("WriteFile_Text_DisplayName")>
    <Description("WriteFile_Text_Description")>
    <PropertyOrder(2)>
    <Variable(False)>
    Public Property Text() As String
        Get
            Return Me._Text
        End Get
        Set(ByVal value As String)
            Me._Text = value
        End Set
    End Property

    Private _TextEncoding As TextEncodingEnum
    <CategoryOrder("Global_Category_Options", 2)>
    <DisplayName("WriteFile_Encoding_DisplayName")>
    <Description("WriteFile_Encoding_Description")>
    <PropertyOrder(1)>
    Public Property TextEncoding() As TextEncodingEnum
        Get
            Return Me._TextEncoding
        End Get
        Set(ByVal value As TextEncodingEnum)
            Me._TextEncoding = value
        End Set
    End Property

    Private _Append As Boolean
    <CategoryOrder("Global_Category_Options", 2)>
    <DisplayName("WriteFile_Append_DisplayName")>
    <Description("WriteFile_Append_Description")>
    <PropertyOrder(2)>
    Public Property Append() As Boolean
        Get
            Return Me._Append
        End Get
        Set(ByVal value As Boolean)
            Me._Append = value
        End Set
    End Property

    Private _LineBreak As Boolean
    <CategoryOrder("Global_Category_Options", 2)>
    <DisplayName("WriteFile_LineBreak_DisplayName")>
    <Description("WriteFile_LineBreak_Description")>
    <PropertyOrder(3)>
    Public Property LineBreak() As Boolean
        Get
            Return Me._LineBreak
        End Get
        Set(ByVal value As Boolean)
            Me._LineBreak = value
        End Set
    End Property

    ''' <summary>
    ''' Same members and numbers as the enum in ReadFile, but a separate type, so the two must be
    ''' kept in step by hand.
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
        Dim newText As String = context.Variable.Resolve(Me.Text)

        ' Unicode is only the starting value. Utf8WithoutBom (4) matches no case and leaves it,
        ' but that value takes the calls without an encoding below, so enc then goes unused.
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

        ' The break goes after the text, so with Append set each run adds one line: writing "abc"
        ' twice gives "abc" on two separate lines, ending with a newline.
        If Me.LineBreak Then newText += Environment.NewLine

        ' AppendAllText creates the file when it does not exist, so Append also works for a first
        ' write.
        If Me.Append Then
            If Me.TextEncoding = TextEncodingEnum.Utf8WithoutBom Then
                IO.File.AppendAllText(fileFullName, newText)
            Else
                IO.File.AppendAllText(fileFullName, newText, enc)
            End If

        Else
            ' The overloads without an encoding write UTF-8 without a byte order mark, whereas
            ' Encoding.UTF8 passed explicitly writes one at the start of the file.
            If Me.TextEncoding = TextEncodingEnum.Utf8WithoutBom Then
                IO.File.WriteAllText(fileFullName, newText)
            Else
                IO.File.WriteAllText(fileFullName, newText, enc)
            End If
        End If

    End Sub

End Class
