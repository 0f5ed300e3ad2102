' Stand-in for the Inventor CAD host (Autodesk.Inventor.Interop), which is not rebuilt: the
' application keeps the documents opened in it, a document keeps its file's content in memory and
' writes it back where it is saved.
Imports System.IO

Public Interface Application
    ReadOnly Property ActiveDocument As Document
    Property SilentOperation As Boolean
    ReadOnly Property Documents As Documents
End Interface

Public Interface Document
    ReadOnly Property FullFileName As String
    Sub SaveAs(FileName As String, SaveCopyAs As Boolean)
    Sub Save2(Optional SaveDependents As Boolean = True)
End Interface

<Runtime.InteropServices.ProgId("Inventor.Application")>
Public Class ApplicationClass
    Implements Application

    Public ReadOnly Property Documents As New Documents(Me) Implements Application.Documents
    Public Property ActiveDocument As Document Implements Application.ActiveDocument
    Public Property SilentOperation As Boolean Implements Application.SilentOperation

End Class

Public Class Documents
    Inherits List(Of Document)

    Private ReadOnly _app As ApplicationClass

    Friend Sub New(app As ApplicationClass)
        _app = app
    End Sub

    Public Function Open(FullDocumentName As String) As Document
        Dim doc As New DocumentClass(FullDocumentName, File.ReadAllBytes(FullDocumentName))
        Add(doc)
        _app.ActiveDocument = doc
        Return doc
    End Function

End Class

Public Class DocumentClass
    Implements Document

    Private ReadOnly _content As Byte()

    Friend Sub New(path As String, content As Byte())
        FullFileName = path
        _content = content
    End Sub

    Public Property FullFileName As String Implements Document.FullFileName

    ''' <summary>Writes the document to FileName; unless it is a copy, the document then stands under that name.</summary>
    Public Sub SaveAs(FileName As String, SaveCopyAs As Boolean) Implements Document.SaveAs
        File.WriteAllBytes(FileName, _content)
        If Not SaveCopyAs Then FullFileName = FileName
    End Sub

    Public Sub Save2(Optional SaveDependents As Boolean = True) Implements Document.Save2
        File.WriteAllBytes(FullFileName, _content)
    End Sub

End Class
