' Stand-in for the CAD host's selection manager (SolidWorks.Interop.sldworks SelectionMgr).
' Indexes start at 1, as in the host; mark -1 means any mark.
Namespace SolidWorks.Interop.sldworks

    Partial Public Interface SelectionMgr
        Function GetSelectedObjectCount2(Mark As Integer) As Integer
        Function GetSelectedObjectType3(Index As Integer, Mark As Integer) As Integer
        Function GetSelectedObject6(Index As Integer, Mark As Integer) As Object
    End Interface

    Partial Public Class SelectionMgrClass
        Implements SelectionMgr

        Friend ReadOnly Items As New List(Of (Obj As Object, Type As Integer, Mark As Integer))

        Private Function Marked(mark As Integer) As List(Of (Obj As Object, Type As Integer, Mark As Integer))
            Return Items.Where(Function(i) mark = -1 OrElse i.Mark = mark).ToList()
        End Function

        Public Function GetSelectedObjectCount2(Mark As Integer) As Integer Implements SelectionMgr.GetSelectedObjectCount2
            Return Marked(Mark).Count
        End Function

        Public Function GetSelectedObjectType3(Index As Integer, Mark As Integer) As Integer Implements SelectionMgr.GetSelectedObjectType3
            Dim l = Marked(Mark)
            Return If(Index >= 1 AndAlso Index <= l.Count, l(Index - 1).Type, 0)
        End Function

        Public Function GetSelectedObject6(Index As Integer, Mark As Integer) As Object Implements SelectionMgr.GetSelectedObject6
            Dim l = Marked(Mark)
            Return If(Index >= 1 AndAlso Index <= l.Count, l(Index - 1).Obj, Nothing)
        End Function

    End Class

End Namespace
