' Defines an IO service contract with two members: license registration, which returns a Boolean,
' and showing an about dialog that receives product details and the license.
Imports System.Windows
Imports SOLROTIA.FrameWork.Common


Namespace IOService
Public Interface IIoService

    Function Register(license As DPS.FrameWork.Common.License) As Boolean

    Sub ShowAbout(title As String, description As String, version As String, copyright As String,
                  productname As String, trademark As String,
                  license As DPS.FrameWork.Common.License)

End Interface
End Namespace
