' Holds, for one named output group, the mapping from each configured input format to an output
' format. The constructor keeps the configuration's input and output lists by reference, so the
' mapping has to be brought back in line with them each time it is read. The Assignments getter
' prunes stale entries, adds missing ones and sorts by input name before returning the list.
' PrintPreparations reads these assignments when it chooses an output format for a page.
Imports System.ComponentModel

''' <summary>
''' This Class helps to assign the InputFormats to OutputFormats within a specific Group.
''' </summary>
Public Class OutputGroup
    ''' <summary>
    ''' Backing list that Assignments returns directly, so the getter's pruning and any edits by
    ''' callers act on this same instance.
    ''' </summary>
    Private ReadOnly _assignments As New List(Of InputOutputFormat)

    Private ReadOnly _inputFormats As List(Of InputFormat)
    Private ReadOnly _outputFormats As List(Of OutputFormat)

    ''' <summary>
    ''' Only references to the configuration's lists are stored, so formats added or removed there
    ''' later show up in AllOutputFormats and in the next Assignments read.
    ''' </summary>
    Public Sub New(printConfiguration As PrintConfiguration)
        _inputFormats = printConfiguration.InputFormats
        _outputFormats = printConfiguration.OutputFormats
    End Sub

    ''' <summary>
    ''' Returns all Outputs
    ''' </summary>
    <Browsable(False), IgnoreSave()>
    Public ReadOnly Property AllOutputFormats() As List(Of OutputFormat)
        Get
            Return _outputFormats
        End Get
    End Property

    ''' <summary>
    ''' Each new instance starts with a fresh GUID string wrapped in braces.
    ''' </summary>
    <Browsable(False)> Public Property Guid As String = "{" & System.Guid.NewGuid().ToString & "}"
    <Category("Global_Category_Appearance")>
    <DisplayName("OutputGroup_Name_DisplayName")>
    <Description("OutputGroup_Name_Description")>
    <DefaultValue("")> <Required()> Public Property Name As String = ""
    <Category("Global_Category_Appearance")>
    <DisplayName("OutputGroup_Description_DisplayName")>
    <Description("OutputGroup_Description_Description")>
    <DefaultValue("")> Public Property Description As String = ""
    ''' <summary>
    '''  V1.0.9 If set format convertions are done autmatically
    ''' </summary>
    <Category("Global_Category_Properties")>
    <DisplayName("OutputGroup_AutomaticTypeConversion_DisplayName")>
    <Description("OutputGroup_AutomaticTypeConversion_Description")>
    <DefaultValue(True)>
    Public Property AutomaticTypeConversion As Boolean = True

    ''' <summary>
    ''' Get or Set the Assingments to Usage in PropertyGrid
    ''' </summary>
    <Browsable(False), IgnoreSave()>
    Public ReadOnly Property Assignments() As List(Of InputOutputFormat)
        Get
            '物理的に存在しないものを削除
            _assignments.RemoveAll(
                Function(ifl As InputOutputFormat) _
                    (Not _inputFormats.Contains(ifl.InputFormat)) Or
                    (Not ifl.OutputFormat Is Nothing AndAlso
                            Not _outputFormats.Contains(ifl.OutputFormat))
            )
            ' The pruning above keeps entries whose OutputFormat is Nothing and removes only those
            ' whose input format, or set output format, is no longer in the configuration; this
            ' loop then gives each input format still lacking an entry one with no output
            ' assigned.
            For Each inp In _inputFormats
                ' Existing entries are matched by object reference, not by name.
                If Not _assignments.Exists(Function(inl) inl.InputFormat Is inp) Then
                    Dim nl As New InputOutputFormat With {.InputFormat = inp}
                    _assignments.Add(nl)
                End If
            Next
            ' Ordinal comparison orders by character code, so an input named "B5" sorts before one
            ' named "a4".
            _assignments.Sort(Function(x, y) String.Compare(x.InputFormat.Name, y.InputFormat.Name, StringComparison.Ordinal))
            ' The live list is returned, so a caller's change to an entry's OutputFormat persists,
            ' and every read repeats the prune, fill and sort.
            Return _assignments
        End Get
    End Property
End Class
