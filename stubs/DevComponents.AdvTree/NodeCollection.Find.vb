' Stand-in for DevComponents.AdvTree (DevComponents.AdvTree): the members the ViewBox admin calls -
' finding nodes by name and the spacing between nodes.
Namespace DevComponents.AdvTree

    Partial Public Class NodeCollection

        ''' <summary>The nodes named name (ignoring case), in this collection and, when asked, below it.</summary>
        Public Function Find(name As String, searchAllChildren As Boolean) As Node()
            Dim found As New List(Of Node)
            For Each n In Me
                If String.Equals(n.Name, name, StringComparison.OrdinalIgnoreCase) Then found.Add(n)
                If searchAllChildren Then found.AddRange(n.Nodes.Find(name, True))
            Next
            Return found.ToArray()
        End Function

    End Class

    Partial Public Class AdvTree

        ''' <summary>Vertical space between nodes in pixels.</summary>
        Public Property NodeSpacing As Integer = 3

    End Class

End Namespace
