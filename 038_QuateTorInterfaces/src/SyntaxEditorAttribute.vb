' Describes an editor for a property: the syntax flags, the input kind flags, a title, a file
' dialog title and filter, and an AsEditorAttribute flag. The full constructor keeps each default
' string when given Nothing or an empty string. The title-only constructor uses plain text for
' syntax and input, blanks both dialog strings, and leaves AsEditorAttribute False.
Imports System.ComponentModel

<AttributeUsage(AttributeTargets.Property)>
Public Class SyntaxEditorAttribute
    Inherits Attribute

    ''' <summary>
    ''' Text=1 and File=2 combine, so 3 allows both. None and NoVariable are 0, meaning neither.
    ''' </summary>
    <Flags()>
    Public Enum IoType
        <Description("Text ist möglich")>
        Text = 1
        <Description("Datei ist möglich")>
        File = 2
        ' Names of other versions of this contract: a text value, or a file path
        None = 0
        NoVariable = 0
        Input = Text
        xInput = Text
        Output = Text
        Read = Text
        Variable = Text
        IoByVariable = Text
        FilePath = File
        Open = File
        WriteWithDialog = File
    End Enum

    ''' <summary>
    ''' Text is 0, so HasFlag(Text) is true for any value. Other kinds combine as bits, for example
    ''' SQL Or Xml = 9.
    ''' </summary>
    <Flags()>
    Public Enum SyntaxType
        Text = 0
        SQL = 1
        VisualBasic = 2
        CSharp = 4
        Xml = 8
        JavaScript = 16
        ' Names of other versions of this contract
        None = Text
        [String] = Text
        OpenFile = Text
        T_SQL = SQL
        VB = VisualBasic
        VisualBasicScript = VisualBasic
        Cs = CSharp
        Js = JavaScript
    End Enum

    ''' <summary>
    ''' These are the defaults used when a constructor is passed an empty string.
    ''' </summary>
    Private _Title As String = "Editor"

    Private _FileDialogTitle As String = "Dateiauswahl (*.*)"
    Private _FileDialogFilter As String = "Alle Dateien (*.*)|*.*"

    Private _Syntax As SyntaxType = SyntaxType.Text
    Private _Io As IoType = IoType.Text

    Private _AsEditorAttribute As Boolean = False

    ''' <summary>
    ''' AsEditorAttribute is set only here; the other constructor never changes it.
    ''' </summary>
    Public Sub New(ByVal syntax As SyntaxType, ByVal io As IoType, ByVal asEditorAttribute As Boolean, ByVal title As String, ByVal fileDialogTitle As String, ByVal fileDialogFilter As String)

        _Syntax = syntax
        _Io = io
        _AsEditorAttribute = asEditorAttribute

        If Not String.IsNullOrEmpty(title) Then _Title = title
        If Not String.IsNullOrEmpty(fileDialogTitle) Then _FileDialogTitle = fileDialogTitle
        If Not String.IsNullOrEmpty(fileDialogFilter) Then _FileDialogFilter = fileDialogFilter


    End Sub

    Public Sub New(ByVal title As String)

        _Syntax = SyntaxType.Text
        _Io = IoType.Text

        If Not String.IsNullOrEmpty(title) Then _Title = title
        ' Here the dialog strings become empty rather than keeping the "Dateiauswahl" defaults.
        _FileDialogFilter = ""
        _FileDialogTitle = ""

    End Sub

    Public ReadOnly Property Title As String
        Get
            Return _Title
        End Get
    End Property

    Public ReadOnly Property FileDialogTitle As String
        Get
            Return _FileDialogTitle
        End Get
    End Property

    Public ReadOnly Property FileDialogFilter As String
        Get
            Return _FileDialogFilter
        End Get
    End Property

    Public ReadOnly Property Syntax As SyntaxType
        Get
            Return _Syntax
        End Get
    End Property

    Public ReadOnly Property Io As IoType
        Get
            Return _Io
        End Get
    End Property

    Public ReadOnly Property AsEditorAttribute As Boolean
        Get
            Return _AsEditorAttribute
        End Get
    End Property

End Class
