' Stand-in for the LogoCAD drawing program behind ProgId Triga.TrigaApplication (not rebuilt):
' it keeps the open drawings, their block attributes and its variables in memory, saves a drawing
' as plain "BLOCK..ATTRIBUTE=value" lines and writes the export files it is asked for as plain
' placeholder files named as asked.
Imports System.IO

<Runtime.InteropServices.ProgId("Triga.TrigaApplication")>
Public Class TrigaApplication

    Public Property Visible As Integer
    Public ReadOnly Property Documents As New Documents(Me)
    Public Property ActiveDocument As Document
    Private ReadOnly _vars As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

    Public Sub VarSet(name As String, value As Object)
        _vars(name) = value
    End Sub

    ''' <summary>Runs a macro line such as DRWMGR("PARAMSET";"name";"BLOCK..ATTR";"value").</summary>
    Public Function EvalText(text As String) As Object
        Dim i = text.IndexOf("("c)
        Dim cmd = text.Substring(0, i).Trim().ToUpper()
        Dim args = text.Substring(i + 1, text.LastIndexOf(")"c) - i - 1).Split(";"c).Select(Function(a) a.Trim().Trim(""""c)).ToArray()
        Select Case cmd
            Case "DRWMGR"
                Dim doc = Documents.FirstOrDefault(Function(d) d.LOGOCADName = args(1))
                Select Case args(0).ToUpper()
                    Case "PARAMSET" : doc.Pending(args(2)) = args(3)
                    Case "PARAMAPPLY"
                        For Each p In doc.Pending : doc.Params(p.Key) = p.Value : Next
                        doc.Pending.Clear() : doc.Saved = 0
                    Case "PARAMGET" : Return If(doc.Params.ContainsKey(args(2)), doc.Params(args(2)), "")
                End Select
            Case "DXFOUT"
                File.WriteAllText(args(0).TrimStart("#"c), If(CInt(_vars("DXFOUT.FILETYP")) = 1, "DXF", "DWG") & " export of " & ActiveDocument.FullName)
            Case "LCEXEC"
            Case Else
                Throw New ArgumentException("Unknown command: " & text)
        End Select
        Return ""
    End Function

    Friend Function PdfOnSave() As Boolean
        Return _vars.ContainsKey("ImageSave.File.PDF") AndAlso CInt(_vars("ImageSave.File.PDF")) = 1
    End Function

    Public Sub Quit()
        Documents.Clear()
        ActiveDocument = Nothing
    End Sub

End Class

Public Class Documents
    Inherits List(Of Document)

    Private ReadOnly _app As TrigaApplication

    Friend Sub New(app As TrigaApplication)
        _app = app
    End Sub

    Public Function Open(path As String, showDrawing As Integer, [readOnly] As Integer) As Document
        Dim doc = Me.FirstOrDefault(Function(d) d.FullName = path)
        If doc Is Nothing Then
            If Not File.Exists(path) Then Throw New FileNotFoundException("File not found", path)
            doc = New Document(_app, path) With {.ReadOnly = [readOnly]}
            For Each line In File.ReadAllLines(path).Where(Function(l) l.Contains("="))
                doc.Params(line.Substring(0, line.IndexOf("="c))) = line.Substring(line.IndexOf("="c) + 1)
            Next
            Add(doc)
        End If
        doc.Activate()
        Return doc
    End Function

End Class

Public Class Document

    Private ReadOnly _app As TrigaApplication
    Friend ReadOnly Params As New Dictionary(Of String, String)
    Friend ReadOnly Pending As New Dictionary(Of String, String)

    Friend Sub New(app As TrigaApplication, path As String)
        _app = app
        FullName = path
    End Sub

    Public Property FullName As String
    Public ReadOnly Property Filename As String
        Get
            Return FullName
        End Get
    End Property
    Public ReadOnly Property LOGOCADName As String
        Get
            Return Path.GetFileNameWithoutExtension(FullName)
        End Get
    End Property
    ''' <summary>0 while changes are unsaved.</summary>
    Public Property Saved As Integer = -1
    Public Property [ReadOnly] As Integer

    Public Sub Activate()
        _app.ActiveDocument = Me
    End Sub

    ''' <summary>Keeps the previous file as .ZB1 backup and writes the drawing; 1 on success.</summary>
    Public Function Save() As Integer
        If [ReadOnly] = 1 Then Return 0
        If File.Exists(FullName) Then File.Copy(FullName, Path.ChangeExtension(FullName, ".ZB1"), True)
        Write(FullName)
        Return 1
    End Function

    ''' <summary>Saves the drawing under a new name, also as PDF while ImageSave.File.PDF is 1.</summary>
    Public Function SaveAs(target As String) As Boolean
        Write(target)
        If _app.PdfOnSave() Then File.WriteAllText(Path.ChangeExtension(target, ".pdf"), "PDF export of " & FullName)
        FullName = target
        Return True
    End Function

    Private Sub Write(target As String)
        File.WriteAllLines(target, Params.Select(Function(p) p.Key & "=" & p.Value))
        Saved = -1
    End Sub

    ''' <summary>Prints to a file: "#path" without extension, the format as extension; 1 on success.</summary>
    Public Function Print(copies As Integer, printer As String, target As String, format As String) As Integer
        File.WriteAllText(target.TrimStart("#"c) & "." & format, format & " print of " & FullName)
        Return 1
    End Function

    Public Sub Close(Optional save As Integer = 0, Optional prompt As Integer = 0)
        _app.Documents.Remove(Me)
        If _app.ActiveDocument Is Me Then _app.ActiveDocument = _app.Documents.LastOrDefault()
    End Sub

End Class
