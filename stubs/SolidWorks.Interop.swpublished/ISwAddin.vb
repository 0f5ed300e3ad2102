' Stand-in for the CAD host's add-in contract (SolidWorks.Interop.swpublished ISwAddin): the host calls
' ConnectToSW with itself and the add-in's cookie when it loads the add-in, DisconnectFromSW when it unloads it.
Namespace SolidWorks.Interop.swpublished

    Public Interface ISwAddin
        Function ConnectToSW(ThisSW As Object, Cookie As Integer) As Boolean
        Function DisconnectFromSW() As Boolean
    End Interface

End Namespace
