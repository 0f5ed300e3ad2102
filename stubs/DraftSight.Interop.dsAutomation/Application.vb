' Stand-in for the DraftSight CAD host (DraftSight.Application), which is not rebuilt. A drawing
' is a text file of command lines: "LINE x1,y1 x2,y2" adds geometry, "SHEET name" a sheet beside
' "Model". The application keeps the open drawings and every command it is told to run; a script
' adds its lines to the active drawing, and printing writes a plain placeholder PDF.
Imports System.IO

<Runtime.InteropServices.ProgId("DraftSight.Application")>
Public Class Application

    Friend ReadOnly Documents As New List(Of Document)
    Private _active As Document
    Public ReadOnly Commands As New List(Of String)
    Public Property Exited As Boolean

    Public Function OpenDocument2(FileName As String, Options As dsDocumentOpenOption_e, Encoding As dsEncoding_e) As Document
        If Not File.Exists(FileName) Then Return Nothing
        Dim doc = Documents.FirstOrDefault(Function(d) d.GetPathName() = FileName)
        If doc Is Nothing Then
            doc = New Document(Me, FileName, File.ReadAllLines(FileName), Options = dsDocumentOpenOption_e.dsDocumentOpenReadOnly)
            Documents.Add(doc)
        End If
        _active = doc
        Return doc
    End Function

    Friend Sub Activate(doc As Document)
        _active = doc
    End Sub

    Public Function GetActiveDocument() As Document
        Return _active
    End Function

    Public Function GetDocuments() As Object
        Return Documents.Cast(Of Object).ToArray()
    End Function

    Public Sub CloseDocument(FileName As String, SaveChanges As Boolean)
        Dim doc = Documents.FirstOrDefault(Function(d) String.Equals(d.GetPathName(), FileName, StringComparison.OrdinalIgnoreCase))
        If doc Is Nothing Then Return
        If SaveChanges Then doc.Save()
        Documents.Remove(doc)
        If _active Is doc Then _active = Documents.LastOrDefault()
    End Sub

    ''' <summary>Runs each line of the script file: it is recorded and added to the active drawing.</summary>
    Public Sub RunScript(ScriptFile As String)
        For Each line In File.ReadAllLines(ScriptFile).Where(Function(l) l.Trim().Length > 0)
            Commands.Add(line)
            If _active IsNot Nothing Then _active.AddLine(line)
        Next
    End Sub

    Public Sub RunCommand(Command As String, EchoCommand As Boolean)
        Commands.Add(Command)
    End Sub

    Public Sub Zoom(Range As dsZoomRange_e, Corner1 As Object, Corner2 As Object)
    End Sub

    Public Function GetPrintManager() As PrintManager
        Return New PrintManager(Me)
    End Function

    Public Sub ExitApplication()
        Documents.Clear()
        _active = Nothing
        Exited = True
    End Sub

End Class

Public Class Document

    Private ReadOnly _app As Application
    Private _path As String
    Private ReadOnly _lines As List(Of String)
    Private ReadOnly _readOnly As Boolean
    Private _dirty As Boolean

    Friend Sub New(app As Application, path As String, lines As IEnumerable(Of String), [readOnly] As Boolean)
        _app = app
        _path = path
        _lines = lines.ToList()
        _readOnly = [readOnly]
    End Sub

    Public Property ScaleUnit As dsScaleUnit_e

    Friend Sub AddLine(line As String)
        _lines.Add(line)
        _dirty = True
    End Sub

    Public Function IsDirty() As Boolean
        Return _dirty
    End Function

    Public Function GetPathName() As String
        Return _path
    End Function

    Public Sub Activate()
        _app.Activate(Me)
    End Sub

    Public Function Save() As dsDocumentSaveError_e
        If _readOnly Then Return dsDocumentSaveError_e.dsDocumentSave_ReadOnly
        File.WriteAllLines(_path, _lines)
        _dirty = False
        Return dsDocumentSaveError_e.dsDocumentSave_Succeeded
    End Function

    ''' <summary>Writes the drawing to FileName, which it then stands under; the format option only names the file kind.</summary>
    Public Sub SaveAs2(FileName As String, SaveAsOption As Integer, UpdateReferences As Boolean, ByRef [Error] As dsDocumentSaveError_e)
        File.WriteAllLines(FileName, _lines)
        _path = FileName
        _dirty = False
        [Error] = dsDocumentSaveError_e.dsDocumentSave_Succeeded
    End Sub

    Public Function GetBlockDefinitions() As Object
        Return New Object() {}
    End Function

    Public Function GetDocumentExporter() As DocumentExporter
        Return New DocumentExporter(Me)
    End Function

    ''' <summary>"Model" and each "SHEET name" line, each with a Name.</summary>
    Public Function GetSheets() As Object
        Return (New String() {"Model"}).Concat(_lines.Where(Function(l) l.StartsWith("SHEET ")).Select(Function(l) l.Substring(6).Trim())).Select(Function(n) CObj(New Sheet With {.Name = n})).ToArray()
    End Function

    Public Function GetModel() As Model
        Return New Model With {.Lines = _lines}
    End Function

    Public Sub GetCommandOptionPoint2D(OptionType As dsCommandOptionPoint2d_e, ByRef X As Double, ByRef Y As Double, ByRef Result As dsGetCommandOptionResult_e)
        Dim x1, y1, z1, x2, y2, z2 As Double
        GetModel().GetSketchManager().GetBoundingBox(x1, y1, z1, x2, y2, z2)
        If OptionType = dsCommandOptionPoint2d_e.dsCmdOptLowerLeft Then X = x1 : Y = y1 Else X = x2 : Y = y2
        Result = dsGetCommandOptionResult_e.dsGetCommandOptionResult_Succeeded
    End Sub

    Friend Function Describe(sheets As IEnumerable(Of String)) As String
        Return "PDF of " & _path & vbLf & "Sheets: " & String.Join(", ", sheets) & vbLf
    End Function

End Class

Public Class Sheet
    Public Property Name As String
End Class

Public Class Model
    Friend Lines As List(Of String)
    Public Function GetSketchManager() As SketchManager
        Return New SketchManager With {.Lines = Lines}
    End Function
End Class

Public Class SketchManager
    Friend Lines As List(Of String)

    ''' <summary>The extent of all LINE points; all zero for a drawing without lines.</summary>
    Public Sub GetBoundingBox(ByRef MinX As Double, ByRef MinY As Double, ByRef MinZ As Double, ByRef MaxX As Double, ByRef MaxY As Double, ByRef MaxZ As Double)
        Dim pts = Lines.Where(Function(l) l.StartsWith("LINE ", StringComparison.OrdinalIgnoreCase)).SelectMany(Function(l) l.Substring(5).Split(" "c).Where(Function(p) p.Contains(","))).Select(Function(p) p.Split(","c).Select(Function(v) Double.Parse(v, Globalization.CultureInfo.InvariantCulture)).ToArray()).ToList()
        MinZ = 0 : MaxZ = 0
        If pts.Count = 0 Then MinX = 0 : MinY = 0 : MaxX = 0 : MaxY = 0 : Return
        MinX = pts.Min(Function(p) p(0)) : MinY = pts.Min(Function(p) p(1))
        MaxX = pts.Max(Function(p) p(0)) : MaxY = pts.Max(Function(p) p(1))
    End Sub
End Class
