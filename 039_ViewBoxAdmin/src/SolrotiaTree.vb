' Copied from 026_QuateTorPrint/src/SolrotiaTree.vb: the tree of the admin and its selection dialogs, an
' AdvTree that tells when it was refreshed.
Imports DevComponents.AdvTree
Class SolrotiaTree : Inherits AdvTree


    Event RefreshCalled()

    Overrides Sub Refresh()
        MyBase.Refresh()
        ' Raised only after the base refresh has finished, so listeners see the refreshed tree.
        RaiseEvent RefreshCalled()
    End Sub

    Overrides Sub RefreshItems()
        MyBase.RefreshItems()
        RaiseEvent RefreshCalled()

    End Sub

    Protected Overrides Sub OnDataSourceChanged(ByVal e As System.EventArgs)
        MyBase.OnDataSourceChanged(e)
        RaiseEvent RefreshCalled()

    End Sub

End Class
