' Stand-in for the Word host program (Word.Application), which is not rebuilt: it keeps its open
' documents in memory (the last one opened is the active one) and whether it was quit.
<Global.System.Runtime.InteropServices.ProgId("Word.Application")>
Public Class Application

    Public ReadOnly Property Documents As New Documents(Me)
    ''' <summary>Set by Quit: the program has ended.</summary>
    Public Property HasQuit As Boolean

    ''' <summary>The document in front, Nothing when none is open.</summary>
    Public ReadOnly Property ActiveDocument As Document
        Get
            Return Documents.Items.LastOrDefault()
        End Get
    End Property

    ''' <summary>Ends the program; SaveChanges True writes each open document first.</summary>
    Public Sub Quit(Optional SaveChanges As Object = Nothing, Optional OriginalFormat As Object = Nothing, Optional RouteDocument As Object = Nothing)
        For Each doc In Documents.Items.ToList()
            doc.Close(SaveChanges)
        Next
        HasQuit = True
    End Sub

End Class

Public Class Documents

    Private ReadOnly _application As Application
    Friend ReadOnly Items As New List(Of Document)

    Friend Sub New(application As Application)
        _application = application
    End Sub

    ''' <summary>Opens a file; its bytes are kept as the document's content.</summary>
    Public Function Open(FileName As Object) As Document
        Dim doc As New Document(_application, IO.Path.GetFullPath(CStr(FileName)), IO.File.ReadAllBytes(CStr(FileName)))
        Items.Add(doc)
        Return doc
    End Function

    Public ReadOnly Property Count As Integer
        Get
            Return Items.Count
        End Get
    End Property

End Class

Public Class Document

    Private ReadOnly _application As Application
    Public ReadOnly Property FullName As String
    Public Property Content As Byte()

    Friend Sub New(application As Application, fullName As String, content As Byte())
        _application = application
        Me.FullName = fullName
        Me.Content = content
    End Sub

    ''' <summary>Closes the document; SaveChanges True writes its content to its file first.</summary>
    Public Sub Close(Optional SaveChanges As Object = Nothing, Optional OriginalFormat As Object = Nothing, Optional RouteDocument As Object = Nothing)
        If TypeOf SaveChanges Is Boolean AndAlso CBool(SaveChanges) Then IO.File.WriteAllBytes(FullName, Content)
        _application.Documents.Items.Remove(Me)
    End Sub

End Class
