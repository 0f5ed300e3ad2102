' Stand-in for the TopsWorks sheet-metal add-in (a host add-in, registered under its class id and loaded
' by the CAD host). It works on the host's active document: a sheet-metal part is one with a feature of
' type "SheetMetal"; the add-in keeps its bend parameters and bend table as custom properties of the
' part; the GEO export writes a plain text file named as asked. Results are the add-in's error codes (0 = done).
Imports System.Runtime.InteropServices
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swpublished

Namespace TopsWorks

    <Guid("5A9D1D67-E100-490E-AEE0-13FF4E1C59FD"), ComVisible(True)>
    Public Class TopsWorksAddIn
        Implements ISwAddin

        Private Const NoModelDoc = &H2, NoSheetMetalFeatures = &H3, NoDocPART = &H15, BendTableNotFound = &H43
        Private Const BendParameterNotAvailable = &H400
        Private _swApp As SldWorks

        Public Function ConnectToSW(ThisSW As Object, Cookie As Integer) As Boolean Implements ISwAddin.ConnectToSW
            _swApp = TryCast(ThisSW, SldWorks)
            Return _swApp IsNot Nothing
        End Function

        Public Function DisconnectFromSW() As Boolean Implements ISwAddin.DisconnectFromSW
            _swApp = Nothing
            Return True
        End Function

        ''' <summary>The active sheet-metal part, or the error code why there is none.</summary>
        Private Function SheetMetalPart(ByRef code As Integer) As ModelDoc2
            Dim doc As ModelDoc2 = _swApp?.ActiveDoc
            code = If(doc Is Nothing, NoModelDoc, If(doc.GetType() <> 1, NoDocPART, 0))
            If code <> 0 Then Return Nothing
            Dim features = CType(If(doc.FeatureManager.GetFeatures(False), New Object() {}), Object())
            If Not features.Any(Function(f) CType(f, Feature).GetTypeName2() = "SheetMetal") Then code = NoSheetMetalFeatures
            Return doc
        End Function

        ''' <summary>Writes the add-in's data (a custom property of the part); mustExist: only an update of it.</summary>
        Private Function SetData(name As String, mustExist As Boolean, missingCode As Integer) As Integer
            Dim code As Integer
            Dim doc = SheetMetalPart(code)
            If code <> 0 Then Return code
            Dim props = doc.Extension.CustomPropertyManager("")
            Dim value As String = "", resolved As String = ""
            If mustExist AndAlso Not props.Get4(name, False, value, resolved) Then Return missingCode
            props.Add3(name, 30, Now.ToString("s"), 1)
            Return 0
        End Function

        Public Function InsertBendParameter() As Integer
            Return SetData("TopsWorks BendParameter", False, 0)
        End Function

        Public Function UpdateBendParameter(ByRef warnings As Integer) As Integer
            warnings = 0
            Dim code = SetData("TopsWorks BendParameter", True, -1)
            If code <> -1 Then Return code
            warnings = BendParameterNotAvailable
            Return 0
        End Function

        Public Function InsertBendTable() As Integer
            Return SetData("TopsWorks BendTable", False, 0)
        End Function

        Public Function UpdateBendTable() As Integer
            Return SetData("TopsWorks BendTable", True, BendTableNotFound)
        End Function

        ''' <summary>Writes the GEO file of the active part to filePath (or beside the part) and gives its path.</summary>
        Public Function ExportToGeo4(ByRef outPath As String, ByRef warnings As Integer, filePath As String) As Integer
            warnings = 0
            Dim code As Integer
            Dim doc = SheetMetalPart(code)
            If code <> 0 Then Return code
            Dim part As String = doc.GetPathName()
            outPath = If(String.IsNullOrEmpty(filePath), IO.Path.ChangeExtension(part, ".geo"), filePath)
            IO.File.WriteAllLines(outPath, {"#~1", IO.Path.GetFileNameWithoutExtension(part), "#~EOF"})
            Return 0
        End Function

    End Class

End Namespace
