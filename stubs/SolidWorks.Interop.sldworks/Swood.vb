' Stand-in for the CAD host's add-in unloading (ISldWorks.UnloadAddIn), called by the SWOOD actions:
' the add-in objects loaded from that file are dropped.
Namespace SolidWorks.Interop.sldworks

    Partial Public Interface ISldWorks
        Function UnloadAddIn(FileName As String) As Integer
    End Interface

    Partial Public Class SldWorksClass

        ''' <summary>0 when add-ins of the file were unloaded, 1 when none of it was loaded.</summary>
        Public Function UnloadAddIn(FileName As String) As Integer Implements ISldWorks.UnloadAddIn
            Dim keys = AddIns.Where(Function(a) String.Equals(a.Value.GetType().Assembly.Location, IO.Path.GetFullPath(FileName), StringComparison.OrdinalIgnoreCase)).Select(Function(a) a.Key).ToList()
            For Each k In keys
                AddIns.Remove(k)
            Next
            Return If(keys.Count > 0, 0, 1)
        End Function

    End Class

End Namespace
