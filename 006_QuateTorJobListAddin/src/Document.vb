' Holds one vault file's data: its file and folder objects, version, path, id, a row of variable
' values and a reference count. Each instance gets its own GUID, and ParentGuid records another
' instance's GUID, linking documents into a parent-child chain.
Imports System.IO

Public Class Document
    Public Property Variables As System.Data.DataRow
    Public Property FilePath As String
    Public Property Version As Integer
    Public Property Id As Long
    Public ReadOnly Property Guid As String = ""
    Public ReadOnly Property ParentGuid As String = ""
    Public ReadOnly EdmFile As EPDM.Interop.epdm.IEdmFile5 = Nothing
    Public ReadOnly EdmFolder As EPDM.Interop.epdm.IEdmFolder7 = Nothing
    Public ReadOnly RefCount As Long = 0

    Public ReadOnly Property Extension As String
        Get
            ' Removes every dot, so "C:\a\part.SLDPRT" gives "SLDPRT", and a path with no
            ' extension gives an empty string.
            Return Path.GetExtension(Me.FilePath).Replace(".", "")
        End Get
    End Property

    Public Property FolderId As Long

    Public Sub New(edmFile As EPDM.Interop.epdm.IEdmFile5, edmFolder As EPDM.Interop.epdm.IEdmFolder5, documentVersion As Integer, filePath As String, variableValues As System.Data.DataRow, folderId As Long, parentGuid As String, refCount As Long)
        MyBase.New()
        ' A fresh GUID per instance, so two Document objects for the same file still have
        ' different Guid values.
        Dim newGuid As System.Guid = System.Guid.NewGuid 'Create internal Guid
        Me._Guid = newGuid.ToString
        Me._ParentGuid = parentGuid
        Me.EdmFile = edmFile
        Me.EdmFolder = edmFolder
        Me.RefCount = refCount
        ' Id is read from the file object, so edmFile must not be Nothing.
        Me.Id = edmFile.ID
        Me.Version = documentVersion
        Me.Variables = variableValues
        Me.FilePath = filePath
        Me.FolderId = folderId
    End Sub
End Class
