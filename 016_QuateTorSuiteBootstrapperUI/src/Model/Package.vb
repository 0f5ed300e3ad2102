' Base model with an Id; its Friend constructor limits creation to this assembly.
Namespace Model
Public Class Package
    Inherits UI.ViewModelBase.ViewModel

    Public Property Id As String

    Friend Sub New()
    End Sub

End Class
End Namespace
