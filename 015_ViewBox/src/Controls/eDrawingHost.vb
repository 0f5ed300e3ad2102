' Hosts the ActiveX control named by the class id given to the base constructor. It raises
' ControlLoaded with the control's underlying object after creation.
Imports System.Windows.Forms.Integration

Namespace Controls
    Public Class eDrawingHost
        Inherits System.Windows.Forms.AxHost
        Public Event ControlLoaded As Action(Of Object)
        Private m_IsLoaded As Boolean = False
        Public Sub New()
            MyBase.New("22945A69-1191-4DCF-9E6F-409BDE94D101")
        End Sub
        Protected Overrides Sub OnCreateControl()
            MyBase.OnCreateControl()
            ' The flag limits ControlLoaded to one raise even if OnCreateControl runs again.
            If Not m_IsLoaded Then
                m_IsLoaded = True
                Dim _ocx = GetOcx()
                RaiseEvent ControlLoaded(_ocx)

            End If
        End Sub
    End Class
End Namespace
