Imports QuateTor.Interfaces
Imports SolidWorks.Interop.sldworks

Partial Public Class BomImport

    ''' <summary>
    ''' The name, without folder and extension, of the document active in the SolidWorks that
    ''' GetOpenSwx put into the shared variable; empty when there is none.
    ''' </summary>
    Private Function GetFilename(context As IRunContext) As String
        Dim swApp = TryCast(context.Variable.Get(CSolidWorks), SldWorks)
        Dim doc = TryCast(swApp?.ActiveDoc, ModelDoc2)
        If doc Is Nothing Then Return String.Empty
        Return IO.Path.GetFileNameWithoutExtension(doc.GetPathName())
    End Function

End Class
