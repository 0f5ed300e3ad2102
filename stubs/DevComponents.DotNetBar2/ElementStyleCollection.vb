' Stand-in for DevComponents.DotNetBar.ElementStyleCollection (DevComponents.DotNetBar2): the named
' styles of a control.
Namespace DevComponents.DotNetBar

    Partial Public Class ElementStyleCollection
        Inherits System.Collections.ObjectModel.Collection(Of ElementStyle)

        Default Public Overloads ReadOnly Property Item(name As String) As ElementStyle
            Get
                Return Me.FirstOrDefault(Function(s) s.Name = name)
            End Get
        End Property

    End Class

End Namespace
